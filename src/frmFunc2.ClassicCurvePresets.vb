' Fills the parametric-curve form with ready-made classic curves, one popup menu item per curve or
' curve family. Each handler writes the T range, the point count, the X and Y expressions, the
' parameter/loop text and a Japanese explanation into the text boxes, sets the four check boxes,
' passes axis limits to SetUserAxis and then moves focus to cmdOK. Related curves share one
' routine (DoMenuEpiCycloid, DoMenuHypoCycloid, DoMenuFolium, DoMenuRose), and the menu index
' picks only the constants that differ. Two presets first ask the user for numbers and quietly do
' nothing if the input is out of range. cmdCalc copies computed ranges into the limit boxes.
Partial Friend Class frmFunc2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Radial ellipses: n ellipses rotated evenly about the origin. The input is split on commas,
    ''' and each piece is evaluated as an expression, so "2*6" is accepted for n. Any trailing
    ''' fields left out take the defaults 0.4 and 0.3.
    ''' </summary>
    Private Sub PopupMenuRadiationEllipses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuRadiationEllipses.Click
        Const PROMPT1 As String = "放射の数n、中心から楕円の最近点までの距離k（0≦k＜1）、楕円の扁平率h（0＜h＜1）をカンマで区切って入力してください。"
        Const TITLE_TEXT As String = ""
        Const DEF_TEXT As String = "12, 0.4, 0.3"
        Dim Buff As String, Buff2 As String
        Dim NumRadials As Integer, TargetDist As Single, RateH As Single
        Dim CommaPos1 As Integer, CommaPos2 As Integer

        'エレメント数の取得
        Buff2 = ""
        ' The text from GInputBox passes through Narrow before parsing. Eval returns an object
        ' whose Real part is used, and CInt2 turns n into an integer.
        Buff = Narrow(GInputBox(Nothing, PROMPT1, TITLE_TEXT, DEF_TEXT, "", Buff2, False))
        ' Example with the default "12, 0.4, 0.3": CommaPos1 = 3 and n = 12. The remainder " 0.4,
        ' 0.3" has its comma at 5, so k = Eval(" 0.4") = 0.4 and h = 0.3.
        CommaPos1 = InStr(Buff, ",")
        If CommaPos1 > 0 Then
            NumRadials = CInt2(Eval(Strings.Left(Buff, CommaPos1 - 1)).Real)
            Buff = Mid$(Buff, CommaPos1 + 1)
            CommaPos2 = InStr(Buff, ",")
            If CommaPos2 > 0 Then
                TargetDist = CSng(Eval(Strings.Left(Buff, CommaPos2 - 1)).Real)
                RateH = CSng(Eval(Mid$(Buff, CommaPos2 + 1)).Real)
            Else
                TargetDist = CSng(Eval(Buff).Real)
                RateH = 0.3
            End If
        Else
            ' With no comma the whole text is n, as in "8", and both k and h fall back to their
            ' defaults.
            NumRadials = CInt2(Eval(Buff).Real)
            TargetDist = 0.4
            RateH = 0.3
        End If
        ' Invalid input ends the handler before any box is touched, so the form keeps its earlier
        ' contents. Accepted values are n ≥ 1, 0 ≤ k < 1 and 0 < h ≤ 1.
        If NumRadials < 1 Then Exit Sub
        If TargetDist < 0 Or TargetDist >= 1 Then Exit Sub
        If RateH <= 0 Or RateH > 1 Then Exit Sub
        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200"
        ' Each ellipse has semi-axes r and r*h and is centred at (1+k)/2 on the x axis, then
        ' rotated by the angle whose cosine and sine are c and s. Because r = (1-k)/2, the ellipse
        ' reaches from k to 1. For example, k = 0.4 gives centre 0.7 and r = 0.3, so the span is
        ' 0.4 to 1.0, inside the -1..1 axes.
        txtXFunc.Text = "a = (1+k)/2+r*cos(t): b = r*h*sin(t): x = c*a+s*b"
        txtYFunc.Text = "y = -s*a+c*b"
        ' The braces fix n, k and h once, and the range d = 1:1:n gives one ellipse per value with
        ' its own r, c and s. CStr writes the numbers typed by the user into this text.
        txtLoop.Text = "{n = " & CStr(NumRadials) & ": k = " & CStr(TargetDist) & ": " & _
            "h = " & CStr(RateH) & "} " & _
            "d = 1:1:n {r = (1-k)/2: c = cos(2*pi*d/n): s = sin(2*pi*d/n)}"
        txtComment.Text = "【放射楕円】" & _
            "拡張処理のnの値で楕円の数が決まります。" & _
            "kの値（0＜k＜1）は中心から楕円の最近点までの距離です。" & _
            "kの値を小さくするほど楕円の長径は長くなります。" & _
            "hは楕円の扁平率です。h = 1のとき、円になります。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Complete polygon diagonals: every vertex is joined to every other vertex, so each chord
    ''' appears twice. The prompt requires n ≥ 4, and a smaller or non-numeric entry returns without
    ''' changing the form.
    ''' </summary>
    Private Sub PopupMenuPolygonDiagonal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuPolygonDiagonal.Click
        Const PROMPT1 As String = "正多角形の頂点の数（n≧4）を入力してください。"
        Const TITLE_TEXT As String = ""
        Const DEF_TEXT As String = "17"
        Dim NumCorners As Integer, Buff As String

        'エレメント数の取得
        Buff = ""
        NumCorners = CInt2(Eval(Narrow(GInputBox(Nothing, PROMPT1, TITLE_TEXT, DEF_TEXT, "", Buff, False))).Real)
        If NumCorners < 4 Then Exit Sub
        txtMin.Text = "0"
        txtMax.Text = "1"
        ' Two points, t = 0 and t = 1, make each loop pass a single segment from angle a to angle
        ' b on the unit circle.
        txtPoints.Text = "2"
        txtXFunc.Text = "x = if(t==0,cos(a),cos(b))"
        txtYFunc.Text = "y = if(t==0,sin(a),sin(b))"
        ' With m = n-1, int(k/m) picks the start vertex and mod(k,m)+1 picks an offset from 1 to
        ' m. For n = 17, m = 16 and k = 20, the segment runs from vertex 1 to vertex 1+5 = 6.
        txtLoop.Text = "{n = " & CStr(NumCorners) & ": m = n-1} " & _
            "k = 0:1:n*m " & _
            "{d=2*pi/n: a=int(k/m)*d: b=a+(mod(k,m)+1)*d}"
        txtComment.Text = "【正多角形対角線】" & _
            "拡張処理のnの値で多角形の頂点の数が決まります。" & _
            "各辺は2度ずつ描かれます。"
        chkClosed.Checked = False
        ' chkExchange is set only in this preset, and chkClosed stays off so the separate segments
        ' are not joined into a closed shape.
        chkExchange.Checked = True
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuWizard2_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PopupMenuWizard2.Opening
    End Sub

    ''' <summary>
    ''' Cycloid with r = 1. Over 0..4π it traces two arches, each 2π wide and 2r = 2 high, which
    ''' matches the 0..4π and 0..2 axis limits.
    ''' </summary>
    Private Sub PopupMenuCycloid_Cycloid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCycloid_Cycloid.Click
        txtMin.Text = "0"
        txtMax.Text = "4*pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "x = r*(t-sin(t))"
        txtYFunc.Text = "y = r*(1-cos(t))"
        txtLoop.Text = "{r=1}"
        txtComment.Text = "【サイクロイド】" & _
            "半径rの円が直線上を滑らずに転がるとき、" & _
            "円周上の一点が描く軌跡を示します。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "0", "4*pi", False, "0", "2", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuCycloid_EpiCycloid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCycloid_EpiCycloid.Click
        DoMenuEpiCycloid(0)
    End Sub

    Private Sub PopupMenuCycloid_Cardioid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCycloid_Cardioid.Click
        DoMenuEpiCycloid(1)
    End Sub

    Private Sub PopupMenuCycloid_Nephroid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCycloid_Nephroid.Click
        DoMenuEpiCycloid(2)
    End Sub

    ''' <summary>
    ''' Shared body for the epicycloid family: 0 is the general case, 1 the cardioid (a = b), 2 the
    ''' nephroid (a = 2b). Any other index leaves txtLoop and chkClosed as they were.
    ''' </summary>
    Private Sub DoMenuEpiCycloid(ByVal nIndex As Integer)
        txtMin.Text = "0"
        ' For coprime integer radii the curve closes after t = 2πb. The point count grows with b
        ' so that each turn keeps about 200 points; for a = 8, b = 7 that is 1400 points over 14π.
        txtMax.Text = "2*pi*b"
        txtPoints.Text = "200*b"
        ' The farthest point from the origin is a+2b, so dividing by k = a+2b keeps the curve
        ' within the unit axes. For a = 8, b = 7, k = 22.
        txtXFunc.Text = "x = ((a+b)*cos(t)-b*cos((a/b+1)*t))/k"
        txtYFunc.Text = "y = ((a+b)*sin(t)-b*sin((a/b+1)*t))/k"
        ' Only the cardioid and nephroid are marked closed; the 8/7 curve is left open.
        Select Case nIndex
            Case 0
                txtLoop.Text = "{a=8: b=7: k=a+2*b}"
                chkClosed.Checked = False
            Case 1
                txtLoop.Text = "{a=1: b=1: k=a+2*b}"
                chkClosed.Checked = True
            Case 2
                txtLoop.Text = "{a=2: b=1: k=a+2*b}"
                chkClosed.Checked = True
        End Select
        txtComment.Text = "【エピサイクロイド】" & _
            "半径aの円に外接しながら半径bの円が滑らずに転がるとき、" & _
            "半径bの円の円周上の点の軌跡を示します。" & _
            "kは全体を単位円に収めるための補正係数です。" & _
            "aとbが公約数nを持つときは、Tの最大値を 2*pi*b/n にしてください。" & _
            "半径aと半径bが等しいとき、カーディオイド（カージオイド）と呼ばれます。" & _
            "半径aが半径bの2倍のとき、ネフロイドと呼ばれます。"
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuCycloid_HypoCycloid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCycloid_HypoCycloid.Click
        DoMenuHypoCycloid(0)
    End Sub

    Private Sub PopupMenuCycloid_Deltoid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCycloid_Deltoid.Click
        DoMenuHypoCycloid(1)
    End Sub

    Private Sub PopupMenuCycloid_Asteroid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCycloid_Asteroid.Click
        DoMenuHypoCycloid(2)
    End Sub

    ''' <summary>
    ''' Same layout as DoMenuEpiCycloid for the rolling-inside case: 0 is general, 1 the deltoid (a
    ''' = 3b), 2 the astroid (a = 4b).
    ''' </summary>
    Private Sub DoMenuHypoCycloid(ByVal nIndex As Integer)
        txtMin.Text = "0"
        txtMax.Text = "2*pi*b"
        txtPoints.Text = "200*b"
        ' Here k = |a-b|+b is the largest radius, so a = 8, b = 3 gives k = 8, the deltoid gives 3
        ' and the astroid gives 4, each scaled to 1.
        txtXFunc.Text = "x = ((a-b)*cos(t)+b*cos((a/b-1)*t))/k"
        txtYFunc.Text = "y = ((a-b)*sin(t)-b*sin((a/b-1)*t))/k"
        Select Case nIndex
            Case 0
                txtLoop.Text = "{a=8: b=3: k=abs(a-b)+b}"
                chkClosed.Checked = False
            Case 1
                txtLoop.Text = "{a=3: b=1: k=abs(a-b)+b}"
                chkClosed.Checked = True
            Case 2
                txtLoop.Text = "{a=4: b=1: k=abs(a-b)+b}"
                chkClosed.Checked = True
        End Select
        txtComment.Text = "【ハイポサイクロイド】" & _
            "半径aの円に内接しながら半径bの円が滑らずに転がるとき、" & _
            "半径bの円の円周上の点の軌跡を示します。" & _
            "kは全体を単位円に収めるための補正係数です。" & _
            "aとbが公約数nを持つときは、Tの最大値を 2*pi*b/n にしてください。" & _
            "半径aが半径bの3倍のとき、デルトイドまたはトリカスポイドと呼ばれます。" & _
            "半径aが半径bの4倍のとき、アステロイドと呼ばれます。"
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' h = 2 is larger than r = 1, so the traced point lies outside the rolling circle and the
    ''' curve forms loops.
    ''' </summary>
    Private Sub PopupMenuTrochoid_Trochoid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuTrochoid_Trochoid.Click
        txtMin.Text = "0"
        txtMax.Text = "4*pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "x = r*t-h*sin(t)"
        txtYFunc.Text = "y = r-h*cos(t)"
        txtLoop.Text = "{r=1: h=2}"
        txtComment.Text = "【トロコイド】" & _
            "半径rの円が直線上を滑らずに転がるとき、" & _
            "円の中心から距離hにある点が描く軌跡を示します。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "0", "4*pi", False, "0", "2", False)
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Epitrochoid: the traced point sits c from the rolling circle's centre. With k = a+b+c = 16
    ''' for 8, 3, 5, the largest radius maps to 1.
    ''' </summary>
    Private Sub PopupMenuTrochoid_EpiTrochoid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuTrochoid_EpiTrochoid.Click
        txtMin.Text = "0"
        txtMax.Text = "2*pi*b"
        txtPoints.Text = "200*b"
        txtXFunc.Text = "x = ((a+b)*cos(t)-c*cos((a/b+1)*t))/k"
        txtYFunc.Text = "y = ((a+b)*sin(t)-c*sin((a/b+1)*t))/k"
        txtLoop.Text = "{a=8: b=3: c=5: k=a+b+c}"
        txtComment.Text = "【エピトロコイド】" & _
            "半径aの円に外接しながら半径bの円が滑らずに転がるとき、" & _
            "半径bの円の中心からの距離がcの点の軌跡を示します。" & _
            "kは全体を単位円に収めるための補正係数です。" & _
            "aとbが公約数nを持つときは、Tの最大値を 2*pi*b/n にしてください。" & _
            "距離cが半径bと等しいとき、エピサイクロイドになります。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Hypotrochoid: here b = 8 is larger than a = 3, and k = |a-b|+c = 5+5 = 10 bounds the radius.
    ''' </summary>
    Private Sub PopupMenuTrochoid_HypoTrochoid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuTrochoid_HypoTrochoid.Click
        txtMin.Text = "0"
        txtMax.Text = "2*pi*b"
        txtPoints.Text = "200*b"
        txtXFunc.Text = "x = ((a-b)*cos(t)+c*cos((a/b-1)*t))/k"
        txtYFunc.Text = "y = ((a-b)*sin(t)-c*sin((a/b-1)*t))/k"
        txtLoop.Text = "{a=3: b=8: c=5: k=abs(a-b)+c}"
        txtComment.Text = "【ハイポトロコイド】" & _
            "半径aの円に内接しながら半径bの円が滑らずに転がるとき、" & _
            "半径bの円の中心からの距離がcの点の軌跡を示します。" & _
            "kは全体を単位円に収めるための補正係数です。" & _
            "aとbが公約数nを持つときは、Tの最大値を 2*pi*b/n にしてください。" & _
            "距離cが半径bと等しいとき、ハイポサイクロイドになります。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuAsteroid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuAsteroid.Click
        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "x = cos(t)^3"
        txtYFunc.Text = "y = sin(t)^3"
        ' An empty loop text clears any parameters left by an earlier preset, since this curve
        ' needs none.
        txtLoop.Text = ""
        txtComment.Text = "【アステロイド】" & "Asteroid" & vbCrLf & _
            "アステロイドはハイポサイクロイドの一形としても現れます。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuCardioid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCardioid.Click
        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200"
        ' Polar form: with a = 1/4 the largest radius is 2a*2 = 1 at t = 0, so it fits the unit
        ' axes.
        txtXFunc.Text = "r = 2*a*(1+cos(t)): x = r*cos(t)"
        txtYFunc.Text = "y = r*sin(t)"
        txtLoop.Text = "{a=1/4}"
        txtComment.Text = "【カーディオイド】" & "Cardioid" & vbCrLf & _
            "カーディオイドはエピサイクロイドの一形としても現れます。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Conchoid of Nicomedes over -π..π. sec(t) grows without bound near ±π/2, which makes the
    ''' radius very large there.
    ''' </summary>
    Private Sub PopupMenuConchoid_Nicomedes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuConchoid_Nicomedes.Click
        txtMin.Text = "-pi"
        txtMax.Text = "pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "r = a+b*sec(t): x = r*cos(t)"
        txtYFunc.Text = "y = r*sin(t)"
        txtLoop.Text = "{a=0.5: b=a/5}"
        txtComment.Text = "【コンコイド】" & "Conchoid of Nicomedes" & vbCrLf & _
            "conchoidは「貝殻状の」という意味です。" & vbCrLf & _
            "sec(t)=1/cos(t) です。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        ' chkKeepLimitY is switched on only in the two conchoid presets, whose sec terms are
        ' unbounded.
        chkKeepLimitY.Checked = True
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuConchoid_deSluze_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuConchoid_deSluze.Click
        txtMin.Text = "-pi/2"
        txtMax.Text = "pi/2"
        txtPoints.Text = "200"
        txtXFunc.Text = "r = sec(t)+a*cos(t): x = r*cos(t)"
        txtYFunc.Text = "y = r*sin(t)"
        ' No braces here: the range a = -2..4 draws seven curves, one for each integer a, and the
        ' wider ±5 axes are set to hold them.
        txtLoop.Text = "a=-2:1:4"
        txtComment.Text = "【コンコイド】" & "Conchoid of de Sluze" & vbCrLf & _
            "conchoidは「貝殻状の」という意味です。" & vbCrLf & _
            "sec(t)=1/cos(t) です。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = True
        SetUserAxis(True, "-5", "5", False, "-5", "5", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuKepler_SimpleFolium_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuKepler_SimpleFolium.Click
        DoMenuFolium(0)
    End Sub

    Private Sub PopupMenuKepler_BiFolium_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuKepler_BiFolium.Click
        DoMenuFolium(1)
    End Sub

    Private Sub PopupMenuKepler_TriFolium_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuKepler_TriFolium.Click
        DoMenuFolium(2)
    End Sub

    Private Sub PopupMenuKepler_SuperImpose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuKepler_SuperImpose.Click
        DoMenuFolium(3)
    End Sub

    ''' <summary>
    ''' Kepler's folium family: 0 single leaf (b = 4a), 1 two leaves (b = 0), 2 three leaves (0 &lt;
    ''' b &lt; 4a), 3 overlaid curves. Any other index leaves txtLoop unchanged.
    ''' </summary>
    Private Sub DoMenuFolium(ByVal nIndex As Integer)
        txtMin.Text = "0"
        txtMax.Text = "pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "r = cos(t)*(4*a*sin(t)^2-b): x = r*cos(t)"
        txtYFunc.Text = "y = r*sin(t)"
        Select Case nIndex
            Case 0
                txtLoop.Text = "{a=1/4: b=4*a}"
            Case 1
                txtLoop.Text = "{a=3/4: b=0}"
            Case 2
                txtLoop.Text = "{a=1: b=a}"
            Case 3
                ' a = 1/6 and k = 0..6 give b = 0, 1/6, …, 1, crossing 4a = 2/3. The seven
                ' overlaid curves therefore step from two leaves through three to a single leaf.
                txtLoop.Text = "{a=1/6} k=0:1:6 {b=k*a}"
        End Select
        txtComment.Text = "【ケプラーの葉】" & "Kepler's Folium" & vbCrLf & _
            "b≧4aのとき単葉、b＝0のとき二葉、0＜b＜4aのとき三葉を描きます。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuRose_Natural_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuRose_Natural.Click
        DoMenuRose(0)
    End Sub

    Private Sub PopupMenuRose_Fractional_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuRose_Fractional.Click
        DoMenuRose(1)
    End Sub

    ''' <summary>
    ''' Rose curve r = a*sin(n*t). Index 0 uses an integer n; index 1 uses n = p/q. In both cases
    ''' the T range is exactly one full trace.
    ''' </summary>
    Private Sub DoMenuRose(ByVal nIndex As Integer)
        txtMin.Text = "0"
        If nIndex = 0 Then
            ' mod(n,2) turns the range into π for odd n and 2π for even n. The preset n = 2 gives
            ' 2π and four petals.
            txtMax.Text = "pi*(2-mod(n,2))"
        Else
            ' For p = 4 and q = 3, p*q = 12 is even, so the range is 2π*3 = 6π.
            txtMax.Text = "pi*q*(2-mod(p*q,2))"
        End If
        ' The point count scales with n, so more petals still get enough points per petal.
        txtPoints.Text = "200*n"
        txtXFunc.Text = "r = a*sin(n*t): x = r*cos(t)"
        txtYFunc.Text = "y = r*sin(t)"
        If nIndex = 0 Then
            txtLoop.Text = "{n=2: a=1}"
        Else
            txtLoop.Text = "{p=4: q=3: n=p/q: a=1}"
        End If
        txtComment.Text = "【バラ曲線】" & "Rose Curve, Rhodonea Curve" & vbCrLf & _
            "nが偶数のときは2×n個、奇数のときはn個のループができます。" & _
            "n=p/qのときはp*qが奇数ならπq、偶数なら2πqでループが一巡します。" & _
            "aは半径です。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuDescartes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuDescartes.Click
        txtMin.Text = "-3.5"
        txtMax.Text = "3.5"
        txtPoints.Text = "200"
        ' The substitution u = (1+t)/(1-t) sends t = 1 to infinity, and the if returns 0 there
        ' instead of dividing by zero. Because 1+u^3 = 0 would need u = -1, which no finite t
        ' yields, the denominator never vanishes. For t = 0, u = 1 and x = y = 1.5a = 0.75.
        txtXFunc.Text = "x = if(t<>1,u=(1+t)/(1-t):3*a*u/(1+u^3),0)"
        ' This line reads the u assigned by the X expression. The same t = 1 test is still needed
        ' because at t = 1 the X expression never assigned u.
        txtYFunc.Text = "y = if(t<>1,3*a*u^2/(1+u^3),0)"
        txtLoop.Text = "{a=0.5}"
        txtComment.Text = "【デカルトの正葉線】" & "Folium of Descartes" & vbCrLf & _
            "u=(1+t)/(1-t) を入れずに x=3*a*t/(1+t^3)、y=3*a*t^2/(1+t^3) としたのでは" & _
            "点の間隔が偏ってうまく描画できません。" & _
            "関数オブジェクトでは先に X=F(T) を評価してから Y=G(T) を評価するので、" & _
            "Y=G(T) の中でuを再計算する必要はありません。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Lemniscate: the T range ±π/4 keeps cos(2t) ≥ 0, so the square root stays real.
    ''' </summary>
    Private Sub PopupMenuBernoulli_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuBernoulli.Click
        txtMin.Text = "-pi/4"
        txtMax.Text = "pi/4"
        txtPoints.Text = "200"
        ' The term pi*k with k = 0..1 rotates the second pass by π, which draws the other lobe.
        txtXFunc.Text = "r = a*sqr(2*cos(2*t)): x = r*cos(t+pi*k)"
        txtYFunc.Text = "y = r*sin(t+pi*k)"
        ' With a = 1/sqr(2) the largest radius is a*sqr(2) = 1 at t = 0.
        txtLoop.Text = "{a=1/sqr(2)} k=0:1:1"
        txtComment.Text = "【ベルヌーイの連珠形】" & "Lemniscate of Bernoulli" & vbCrLf & _
            "r^2 = 2*a^2*cos(2*t) が本来の形です。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    Private Sub PopupMenuPascal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuPascal.Click
        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "r = 2*a*cos(t)+b: x = r*cos(t)"
        txtYFunc.Text = "y = r*sin(t)"
        ' b = a gives a limaçon with an inner loop, and its largest radius 2a+b = 1 at t = 0 fits
        ' the axes.
        txtLoop.Text = "{a=1/3: b=a}"
        txtComment.Text = "【パスカルの蝸牛形】" & "Lima(c)ons of Pascal" & vbCrLf & _
            "b=2*a とするとカーディオイドになります。"
        chkClosed.Checked = True
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Gerono's figure eight: x stays within ±a and y = a*sin(t)*cos(t) within ±a/2.
    ''' </summary>
    Private Sub PopupMenuEightCurve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuEightCurve.Click
        txtMin.Text = "0"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "x = a*sin(t)"
        txtYFunc.Text = "y = a*sin(t)*cos(t)"
        txtLoop.Text = "{a=1}"
        txtComment.Text = "【8字曲線】" & "Eight Curve, Lemniscate of Gerono"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-1", "1", False, "-1", "1", False)
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Fills the four limit boxes from RangeX1, RangeX2, RangeY1 and RangeY2. This happens only
    ''' when CheckFunction(False) returns True; otherwise the boxes keep their current text.
    ''' </summary>
    Private Sub cmdCalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCalc.Click
        If CheckFunction(False) Then
            txtLimX1.Text = CStr(RangeX1)
            txtLimX2.Text = CStr(RangeX2)
            txtLimY1.Text = CStr(RangeY1)
            txtLimY2.Text = CStr(RangeY2)
        End If
    End Sub

End Class
