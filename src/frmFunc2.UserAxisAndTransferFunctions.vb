' Fills the function dialog's fields with ready-made examples: a normal distribution curve, sine
' and cosine Taylor series, and gain or phase plots of three transfer functions. Each preset calls
' SetUserAxis. SetUserAxis checks the preset's axis limits against the axis object behind the
' function, and the user chooses which set wins. The Taylor and transfer presets first ask whether
' to add an axis object, and keep the answer in bSinTaylor, bCosTaylor or bTransferFunction.
' AddSinTaylor and AddTransferFunction build a grid group, plus a reference curve in the Taylor
' case, and insert it before MfActive. The rest copies the function text or its values to the
' clipboard and keeps Enter in the comment box from pressing OK.
Partial Friend Class frmFunc2
    Inherits System.Windows.Forms.Form
    'ユーザー座標軸

    'サイン波のテイラー展開

    'コサイン波のテイラー展開

    '伝達関数

    'ユーザー座標軸の設定
    Private Sub SetUserAxis(ByVal bCheck As Boolean, ByVal sLimX1 As String, ByVal sLimX2 As String, ByVal bLogX As Boolean, ByVal sLimY1 As String, ByVal sLimY2 As String, ByVal bLogY As Boolean)
        ' Stays False unless an axis object exists and one of its six settings differs, so with no
        ' axis the wizard values are always written straight into the text boxes.
        Dim bChange As Boolean
        If bAxisExist Then
            ' Each limit string is evaluated and its real part is rounded to Single before the
            ' compare. For example, "0" and "1" passed for Y against an axis that runs from -3 to
            ' 3 sets bChange.
            If CSng(Eval(sLimX1).Real) <> vAxisLimX1 Then
                bChange = True
            End If
            If CSng(Eval(sLimX2).Real) <> vAxisLimX2 Then
                bChange = True
            End If
            If CSng(Eval(sLimY1).Real) <> vAxisLimY1 Then
                bChange = True
            End If
            If CSng(Eval(sLimY2).Real) <> vAxisLimY2 Then
                bChange = True
            End If
            If bAxisLogX <> bLogX Then
                bChange = True
            End If
            If bAxisLogY <> bLogY Then
                bChange = True
            End If
        End If
        ' The prompt only appears when the caller asked for a user axis and a real mismatch
        ' exists. Otherwise the wizard values are applied without asking.
        If bChange And bCheck Then
            Select Case ChooseBoxEx(Nothing, "ウィザードが設定する座標軸の値と、関数オブジェクトの背面にある座標軸オブジェクトの座標が一致しません。", "ウィザードの値を使う(&W)|背面の座標軸オブジェクトと関数表示の座標軸は整合しない状態になります。", _
            "座標軸オブジェクトの値を使う(&A)|表示する関数が座標軸の範囲外になる場合があります。", "座標軸の値を設定しない(&N)|関数の設定ダイアログの現在の座標軸の値を保ちます。")
                ' The first choice writes the wizard's limits and log flags into the dialog.
                Case 0
                    txtLimX1.Text = sLimX1
                    txtLimX2.Text = sLimX2
                    chkLogX.Checked = bLogX
                    txtLimY1.Text = sLimY1
                    txtLimY2.Text = sLimY2
                    chkLogY.Checked = bLogY
                ' The second choice copies the existing axis object's limits and log flags
                ' instead. Any other result leaves the text boxes as they are.
                Case 1
                    txtLimX1.Text = CStr(vAxisLimX1)
                    txtLimX2.Text = CStr(vAxisLimX2)
                    chkLogX.Checked = bAxisLogX
                    txtLimY1.Text = CStr(vAxisLimY1)
                    txtLimY2.Text = CStr(vAxisLimY2)
                    chkLogY.Checked = bAxisLogY
            End Select
        Else
            txtLimX1.Text = sLimX1
            txtLimX2.Text = sLimX2
            chkLogX.Checked = bLogX
            txtLimY1.Text = sLimY1
            txtLimY2.Text = sLimY2
            chkLogY.Checked = bLogY
        End If
        ' Set on every path, including when the user keeps the current values.
        chkUserAxis.Checked = bCheck
    End Sub

    '標準化正規分布
    Private Sub PopupMenuNormPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuNormPDF.Click
        ' x runs from -3 to 3 for the standard case m=0, s=1. The peak 1/sqr(2*pi) ≈ 0.399 fits
        ' inside the 0 to 1 Y range set below.
        txtMin.Text = "-3"
        txtMax.Text = "3"
        txtPoints.Text = "200"
        txtXFunc.Text = "y = 1/sqr(2*pi*s^2)*exp(-(x-m)^2/(2*s^2))"
        txtYFunc.Text = ""
        txtLoop.Text = "{m=0:s=1}"
        txtComment.Text = "【正規分布の確率密度関数】平均m、標準偏差sの正規分布の確率密度関数(PDF)を返します。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = False
        SetUserAxis(True, "-3", "3", False, "0", "1", False)
        cmdOK.Focus()
    End Sub

    '-----------------------------------------
    'サイン波のテイラー展開
    '-----------------------------------------
    Private Sub PopupMenuSinTaylor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuSinTaylor.Click
        ' Reset first so a choice from an earlier run does not carry over. The flag becomes True
        ' only when no axis exists and the user answers Yes.
        bSinTaylor = False
        If Not bAxisExist Then
            Select Case GMsgBox("関数オブジェクトの背面に座標軸オブジェクトとサイン波を追加しますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                Case MsgBoxResult.Yes
                    bSinTaylor = True
                Case MsgBoxResult.No
                ' Cancel leaves every field untouched. No fills the preset without adding an axis.
                Case Else : Exit Sub
            End Select
        End If
        txtMin.Text = "-2*pi"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "y = (-1)^(k+1)*x^n/gamma(n+1)"
        txtYFunc.Text = ""
        ' With k = 1..6, n takes the values 1, 3, ..., 11. The sign (-1)^(k+1) gives +x for k=1
        ' and -x^3/3! for k=2, and so on, up to the x^11 term.
        txtLoop.Text = "{PLOTSUM=1} k=1:1:6 {n=2*k-1}"
        txtComment.Text = "【サイン波のテイラー展開】X = 0におけるテイラー展開は" & vbCrLf _
        & "f(X) = f(0) + f'(0)*X + f''(0)*X^2/2 + f'''(0)*X^3/3! + f''''(0)*X^4/4! + ..." & vbCrLf _
        & "= sin(0) + cos(0)*X - sin(0)*X^2/2 - cos(0)*X^3/3! + sin(0)*X^4/4! + ..." & vbCrLf _
        & "= X - X^3/3! + X^5/5! - X^7/7! + ..." & vbCrLf _
        & "ここでは n! = gamma(n+1) を利用して階乗を計算しています。" & vbCrLf _
        & "また、ループ前処理で PLOTSUM = 1 とすることで、k のループで計算された関数の和をプロットします。" & vbCrLf _
        & "PLOTSUM = 0 とすると、テイラー展開の各項を個別にプロットできます。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = True
        ' Both axes are linear. X covers two full periods and Y is fixed at -5 to 5, while
        ' chkKeepLimitY is set above.
        SetUserAxis(True, "-2*pi", "2*pi", False, "-5", "5", False)
        cmdOK.Focus()
    End Sub

    Private Sub txtComment_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtComment.TextChanged

    End Sub

    ''' <summary>
    ''' nMode 1 draws cos(X) and any other value draws sin(X) as the exact curve behind the series.
    ''' The limit fields are read from the dialog, so SetUserAxis must have filled them first.
    ''' </summary>
    Private Sub AddSinTaylor(Optional ByVal nMode As Integer = 0)
        Dim MfGrid As New MfMake
        modMain.CopyStyle(MfGrid, frmMain.MfTemplate)
        modMain.CopyFontStyle(MfGrid, frmMain.MfTemplate)
        With MfGrid
            .FigType = modMain.FigTypeConstants.FIG_GROUP           'グループ枠
            .FundType = "axis"                                      '軸オブジェクト
            .LineColor = 0
            .FillStyle = modMain.FillStyleConstants.FSTransparent   '透過
            .LineStyle = modMain.LineStyleConstants.Dot
            .LinePitch = 0
            .GeometricPen = modMain.GeometricPenConstants.GPEN_RECT
            ' The grid frame's corners go counterclockwise from (axmin, aymin). The curve object
            ' below adds the same rectangle starting from (axmin, aymax).
            .AddData(axmin, aymin)
            .AddData(axmax, aymin)
            .AddData(axmax, aymax)
            .AddData(axmin, aymax)
            .CalcPoints(False)
            .LimX1Str = txtLimX1.Text
            .LimX2Str = txtLimX2.Text
            .LogX = chkLogX.Checked
            .LimY1Str = txtLimY1.Text
            .LimY2Str = txtLimY2.Text
            .LogY = chkLogY.Checked
            .GAXData = "0|pi|10|10|5|1|10|n<pi>"
            .GAYData = "0|1|10|1|5|1|10|"
            .GAGridWidth = "0.5"
            .LineWidth = 1
            .GAStyle = 0    '一般
            .GAGridColor = CStr(&HC0C0C0) '細線：グレー
        End With

        Dim MfObj As New MfMake
        modMain.CopyStyle(MfObj, frmMain.MfTemplate)
        modMain.CopyFontStyle(MfObj, frmMain.MfTemplate)
        With MfObj
            .FigType = modMain.FigTypeConstants.FIG_FUNC1
            .FundType = ""
            ' Takes the template's line colour and switches it to red, or to blue if the template
            ' is already red, so the reference curve's colour never matches the template's.
            If .LineColor = vbRed Then
                .LineColor = vbBlue
            Else
                .LineColor = vbRed
            End If
            .FillStyle = modMain.FillStyleConstants.FSTransparent   '透過
            .LineStyle = modMain.LineStyleConstants.Solid
            .LinePitch = 0
            .AddData(axmin, aymax)
            .AddData(axmax, aymax)
            .AddData(axmax, aymin)
            .AddData(axmin, aymin)
            .MinStr = txtMin.Text
            .MaxStr = txtMax.Text
            .LimX1Str = txtLimX1.Text
            .LimX2Str = txtLimX2.Text
            .LogX = chkLogX.Checked
            .LimY1Str = txtLimY1.Text
            .LimY2Str = txtLimY2.Text
            .LogY = chkLogY.Checked
            If nMode = 1 Then
                .XFuncStr = "cos(X)"
            Else
                .XFuncStr = "sin(X)"
            End If
            .YFuncStr = ""
            ' The range is computed from MinStr, MaxStr and the function strings before the points
            ' are calculated.
            .FuncRange()
            .CalcPoints(False)
        End With

        ' With an active object, both new objects are inserted in front of it in the order grid,
        ' curve, active. Otherwise they are appended in the same order.
        If MfActive Is Nothing Then
            AddMfItem(MfGrid)
            AddMfItem(MfObj)
        Else
            AddMfItemBefore(MfGrid, MfActive)
            AddMfItemBefore(MfObj, MfActive)
        End If
        UpdateGraphAxis(MfGrid, False)
    End Sub

    'クリップボードにコピー
    Private Sub MenuCopyFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyFunc.Click
        Try
            Dim Buffer As String
            Buffer = ""
            ' The X function is required. Its error message names X = F(T) when the Y field is
            ' visible (parametric form) and Y = F(X) otherwise.
            If Len(txtXFunc.Text) > 0 Then
                Buffer = Buffer & txtXFunc.Text
            Else
                If txtYFunc.Visible Then
                    GMsgBox("X = F(T) が設定されていません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Else
                    GMsgBox("Y = F(X) が設定されていません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                End If
                Exit Sub
            End If
            If txtYFunc.Visible Then
                If Len(txtYFunc.Text) > 0 Then
                    Buffer = Buffer & vbCrLf & txtYFunc.Text
                Else
                    GMsgBox("Y = G(T) が設定されていません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            End If
            ' The buffer holds the X line, then the Y line if visible, then the loop text, joined
            ' by CRLF. An empty loop still adds a trailing line break.
            Buffer = Buffer & vbCrLf & txtLoop.Text
            ' The text is only written if clearing the clipboard succeeds. Otherwise nothing is
            ' copied and no message is shown.
            If ClearClipboard(ClipboardConstants.Text) Then
                Clipboard.SetText(Buffer)
            End If
        Catch ex As Exception
            GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
    End Sub

    'パラメータをクリップボードにコピー
    Private Sub MenuCopyParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyParam.Click
        Try
            frmMain.DoCopyParam()
        Catch ex As Exception
            GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
    End Sub

    'コメントをクリップボードにコピー
    Private Sub MenuCopyComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyComment.Click
        Try
            frmMain.DoCopyComment()
        Catch ex As Exception
            GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
    End Sub

    '関数の値をクリップボードにコピー
    Private Sub MenuCopyValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyValues.Click
        Try
            ' AssertFunc decides whether the fields are usable, so nothing is copied when it
            ' fails.
            If Not AssertFunc() Then Exit Sub

            ' A temporary object is built only from the dialog fields and never added to the
            ' document. It is treated as parametric (FIG_FUNC2) whenever the Y field is visible.
            Dim FuncMf As New MfMake
            FuncMf.MinStr = txtMin.Text
            FuncMf.MaxStr = txtMax.Text
            FuncMf.PointStr = txtPoints.Text
            FuncMf.LoopStr = txtLoop.Text
            FuncMf.XFuncStr = txtXFunc.Text
            If txtYFunc.Visible Then
                FuncMf.FigType = modMain.FigTypeConstants.FIG_FUNC2
                FuncMf.YFuncStr = txtYFunc.Text
            Else
                FuncMf.FigType = modMain.FigTypeConstants.FIG_FUNC1
            End If
            If FuncMf.CopyFuncValues() Then
                GMsgBox("関数の値をクリップボードにコピーしました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Else
                GMsgBox("関数の値をクリップボードにコピーできませんでした。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            End If
            FuncMf = Nothing
        Catch ex As Exception
            GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
    End Sub

    '伝達関数
    Public Sub TransferFunction(ByVal Index As Integer)
        ' Works like the Taylor presets. The flag is cleared first and set only on Yes when no
        ' axis exists, and Cancel returns without changing any field.
        bTransferFunction = False
        If Not bAxisExist Then
            Select Case GMsgBox("関数オブジェクトの背面に座標軸オブジェクトを追加しますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                Case MsgBoxResult.Yes
                    bTransferFunction = True
                Case MsgBoxResult.No
                Case Else : Exit Sub
            End Select
        End If
        Dim status As String
        ' Indexes come in pairs, one per filter type: even numbers show the gain plot and odd
        ' numbers the phase plot.
        If (Index Mod 2) = 0 Then
            status = "ゲイン線図を両対数グラフで表示します。"
        Else
            status = "位相線図を片対数グラフで表示します。"
        End If
        Select Case Index
            Case 0, 1   '一次遅れ要素
                ' t runs from log10(0.01) = -2 to log10(1) = 0, and x = 10^t maps it to 0.01 to 1
                ' Hz. The 200 points are therefore evenly spaced on the log frequency axis.
                txtMin.Text = "log10(0.01)"
                txtMax.Text = "log10(1)"
                txtPoints.Text = "200"
                txtXFunc.Text = "x = 10^t"
                txtLoop.Text = "{fc = 0.1}"
                txtComment.Text = "【伝達関数】周波数f = 0.01～1 Hzの範囲で、遮断周波数 fc (Hz)の一次遅れの" & status _
                & vbCrLf & "横軸を角周波数 (rad/s) にするには fc を 2*pi 倍してください。"
                chkClosed.Checked = False
                chkExchange.Checked = False
                chkKeepLimitX.Checked = False
                chkKeepLimitY.Checked = False
                ' At x = fc = 0.1, H = 1/(1+1j), which gives abs(H) ≈ 0.707 and arg(H) = -pi/4.
                If Index = 0 Then   'ゲイン
                    txtYFunc.Text = "H = 1/(1 + x/fc*1j): y = abs(H)"
                    ' Gain uses log axes on both X and Y (0.01 to 10). Phase uses log X with a
                    ' linear Y from -pi to pi.
                    SetUserAxis(True, "0.01", "1", True, "0.01", "10", True)
                Else    '位相
                    txtYFunc.Text = "H = 1/(1 + x/fc*1j): y = arg(H)"
                    SetUserAxis(True, "0.01", "1", True, "-pi", "pi", False)
                End If
            Case 2, 3   '二次遅れ要素
                txtMin.Text = "log10(0.01)"
                txtMax.Text = "log10(1)"
                txtPoints.Text = "200"
                txtXFunc.Text = "x = 10^t"
                txtLoop.Text = "{fn = 0.1: zeta = 0.1}"
                txtComment.Text = "【伝達関数】周波数f = 0.01～1 Hzの範囲で、固有周波数 fn (Hz)、減衰係数 zeta の二次遅れの" & status _
                & vbCrLf & "横軸を角周波数 (rad/s) にするには fn を 2*pi 倍してください。"
                chkClosed.Checked = False
                chkExchange.Checked = False
                chkKeepLimitX.Checked = False
                chkKeepLimitY.Checked = False
                ' At x = fn, xf = 1j and xf^2 = -1, so H = 1/(2*zeta*1j). With zeta = 0.1 this
                ' gives abs(H) = 5 and arg(H) = -pi/2, still inside the 0.01 to 10 gain range.
                If Index = 2 Then   'ゲイン
                    txtYFunc.Text = "xf = x/fn*1j: H = 1/(1 + 2*zeta*xf + xf^2): y = abs(H)"
                    SetUserAxis(True, "0.01", "1", True, "0.01", "10", True)
                Else    '位相
                    txtYFunc.Text = "xf = x/fn*1j: H = 1/(1 + 2*zeta*xf + xf^2): y = arg(H)"
                    SetUserAxis(True, "0.01", "1", True, "-pi", "pi", False)
                End If
            Case 4, 5   'デジタルフィルタ
                txtMin.Text = "log10(0.01)"
                txtMax.Text = "log10(1)"
                txtPoints.Text = "200"
                txtXFunc.Text = "x = 10^t"
                txtLoop.Text = "{deltaT = 0.1: a1 = 1.5: a2 = -2: b0 = 0.2: b1 = 0.001}"
                txtComment.Text = "【伝達関数】サンプリング間隔deltaT = 0.1秒としたとき、周波数f = 0.01～1 Hzの範囲で、H(z) = (b0 + b1*z-1)/(1 + a1*z-1 + a2*z-2) の伝達関数の" & status _
                & "z^-1 = exp(-sT) = exp(-jωT) = exp(-j2πfT)の関係があります。"
                chkClosed.Checked = False
                chkExchange.Checked = False
                chkKeepLimitX.Checked = False
                chkKeepLimitY.Checked = False
                If Index = 4 Then   'ゲイン
                    ' zi plays the role of z^-1 = exp(-j*2*pi*f*deltaT), so the loop constants a1,
                    ' a2, b0 and b1 are the coefficients in the comment's H(z).
                    txtYFunc.Text = "zi = exp(-1j*2*pi*x*deltaT): H = (b0 + b1*zi)/(1 + a1*zi + a2*zi^2): y = abs(H)"
                    SetUserAxis(True, "0.01", "1", True, "0.01", "10", True)
                Else    '位相
                    txtYFunc.Text = "zi = exp(-1j*2*pi*x*deltaT): H = (b0 + b1*zi)/(1 + a1*zi + a2*zi^2): y = arg(H)"
                    SetUserAxis(True, "0.01", "1", True, "-pi", "pi", False)
                End If
        End Select
        cmdOK.Focus()
    End Sub

    '伝達関数
    Private Sub PopupMenuTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuTransfer_0.Click, PopupMenuTransfer_1.Click, _
                    PopupMenuTransfer_2.Click, PopupMenuTransfer_3.Click, PopupMenuTransfer_4.Click, PopupMenuTransfer_5.Click
        ' The index is the last character of the menu item name, so PopupMenuTransfer_3 gives 3.
        ' This works because every item name ends in a single digit from 0 to 5.
        Dim Index As Integer = CInt2(Val(Microsoft.VisualBasic.Right(DirectCast(sender, ToolStripItem).Name, 1)))
        TransferFunction(Index)
    End Sub

    ''' <summary>
    ''' Builds only the grid group, with no reference curve. Its limits come from the dialog fields
    ''' that TransferFunction filled.
    ''' </summary>
    Private Sub AddTransferFunction()
        Dim MfGrid As New MfMake

        modMain.CopyStyle(MfGrid, frmMain.MfTemplate)
        modMain.CopyFontStyle(MfGrid, frmMain.MfTemplate)
        With MfGrid
            .FigType = modMain.FigTypeConstants.FIG_GROUP           'グループ枠
            .FundType = "axis"
            .FillStyle = modMain.FillStyleConstants.FSTransparent   '透過
            .LineStyle = modMain.LineStyleConstants.Dot
            .LinePitch = 0
            .GeometricPen = modMain.GeometricPenConstants.GPEN_RECT
            .AddData(axmin, aymin)
            .AddData(axmax, aymin)
            .AddData(axmax, aymax)
            .AddData(axmin, aymax)
            .CalcPoints(False)
            .LimX1Str = txtLimX1.Text
            .LimX2Str = txtLimX2.Text
            .LogX = chkLogX.Checked
            .GAXData = "0|50|10|10|5|1|10|"
            .LimY1Str = txtLimY1.Text
            .LimY2Str = txtLimY2.Text
            .LogY = chkLogY.Checked
            ' A "pi" in either Y limit string (any case) marks a phase plot and selects the Y grid
            ' string that contains pi. Gain plots get the numeric one.
            If InStr(LCase(.LimY1Str & " " & .LimY2Str), "pi") > 0 Then
                .GAYData = "0|pi|10|pi/2|5|1|10|n<pi>"
            Else
                .GAYData = "0|50|10|10|5|1|10|"
            End If
            .GAGridWidth = "0.5"
            .LineWidth = 2
            .GAStyle = 0    '一般
            .GAGridColor = CStr(&HC0C0C0)   '細線：グレー
        End With

        If MfActive Is Nothing Then
            AddMfItem(MfGrid)
        Else
            AddMfItemBefore(MfGrid, MfActive)
        End If
        ' Runs after the insertion, with the new grid object as its argument.
        UpdateGraphAxis(MfGrid, False)
    End Sub

    'テイラー展開
    Private Sub PopupMenuCosTaylor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCosTaylor.Click
        ' Same flow as the sine preset. The flag is cleared, set only on Yes when no axis exists,
        ' and Cancel leaves the fields untouched.
        bCosTaylor = False
        If Not bAxisExist Then
            Select Case GMsgBox("関数オブジェクトの背面に座標軸オブジェクトとコサイン波を追加しますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                Case MsgBoxResult.Yes
                    bCosTaylor = True
                Case MsgBoxResult.No
                Case Else : Exit Sub
            End Select
        End If
        txtMin.Text = "-2*pi"
        txtMax.Text = "2*pi"
        txtPoints.Text = "200"
        txtXFunc.Text = "y = (-1)^k*x^n/gamma(n+1)"
        txtYFunc.Text = ""
        ' With k = 0..5, n takes the values 0, 2, ..., 10. The k=0 term is (-1)^0*x^0/gamma(1) =
        ' 1, and k=1 gives -x^2/2.
        txtLoop.Text = "{PLOTSUM=1} k=0:1:5 {n=2*k}"
        txtComment.Text = "【コサイン波のテイラー展開】X = 0におけるテイラー展開は" & vbCrLf _
        & "f(X) = f(0) + f'(0)*X + f''(0)*X^2/2 + f'''(0)*X^3/3! + f''''(0)*X^4/4! + ..." & vbCrLf _
        & "= cos(0) - sin(0)*X - cos(0)*X^2/2 + sin(0)*X^3/3! + cos(0)*X^4/4! + ..." & vbCrLf _
        & "= 1 - X^2/2 + X^4/4! - X^6/6! + ..." & vbCrLf _
        & "ここでは n! = gamma(n+1) を利用して階乗を計算しています。" & vbCrLf _
        & "また、ループ前処理で PLOTSUM = 1 とすることで、k のループで計算された関数の和をプロットします。" & vbCrLf _
        & "PLOTSUM = 0 とすると、テイラー展開の各項を個別にプロットできます。"
        chkClosed.Checked = False
        chkExchange.Checked = False
        chkKeepLimitX.Checked = False
        chkKeepLimitY.Checked = True
        SetUserAxis(True, "-2*pi", "2*pi", False, "-5", "5", False)
        cmdOK.Focus()
    End Sub

    'キャンセル
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancel puts the evaluator's error-display and undefined-variable modes back to their
        ' defaults.
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
    End Sub

    Private Sub txtComment_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.GotFocus
        ' While the comment box has focus, Enter is not routed to cmdOK. LostFocus and Activated
        ' restore it.
        AcceptButton = Nothing
    End Sub

    Private Sub txtComment_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.LostFocus
        AcceptButton = cmdOK
    End Sub

    Private Sub txtLimX1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Editing a limit turns on the user axis checkbox, so the typed value is not left unused.
        chkUserAxis.Checked = True
    End Sub

    Private Sub frmFunc2_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Applies the same rule as GotFocus and LostFocus when the form is reactivated with focus
        ' already inside the comment box.
        If Me.ActiveControl Is txtComment Then
            AcceptButton = Nothing
        Else
            AcceptButton = cmdOK
        End If
    End Sub
End Class
