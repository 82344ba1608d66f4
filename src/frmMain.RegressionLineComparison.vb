' These are frmMain handlers for group outlines, vertex editing, scale matching, comparing
' regression lines, comma scanning, range vertex deletion and outlier removal. They act on the
' top-level objects of MfCollection(MfPage) and on MfActive. The regression comparison reads the
' fitted function objects the user selected. From the source points under each one it builds
' per-line, common-slope and single pooled fits, then passes sums of squares and degrees of
' freedom to the expression evaluator (NumSet then Eval) for F and t probabilities. Menu handlers
' swallow exceptions, so a failure just ends the command.
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ' ==================================================================
    Private Sub DoGroupFrameSet()
        ' Without an active object there is nothing to attach the group outline to.
        If MfActive Is Nothing Then Return

        ' Set when any other selected top-level object besides MfActive exists, meaning the
        ' selection must first be merged into one group.
        Dim bUserAones As Boolean
        Dim ma As MfMake
        For Each ma In MfCollection(MfPage)
            With ma
                If .NoParent Then
                    If .Selected Then
                        If ma IsNot MfActive Then
                            bUserAones = True
                            Exit For
                        End If
                    End If
                End If
            End With
        Next

        ' MakeGroup is preceded by its own undo snapshot, so the later SetUndo is skipped when
        ' this branch ran and the whole command undoes as one step.
        If bUserAones Then
            SetUndo(Nothing)
            MakeGroup(0, 0, 0, 0, True)
        End If

        Dim mhead As MfMake = MfActive.MfHead
        ' Proceeds when the head has no drop shadow or already uses the frame form; otherwise the
        ' user must confirm that the drop shadow will be dropped, and Cancel aborts with nothing
        ' changed.
        If mhead.DropShadowMode = 0 OrElse _
            mhead.DropShadowFrame <> 0 OrElse _
            GMsgBox("グループに合成リージョンを設定するとドロップシャドウは解除されます。", VB.MsgBoxStyle.OkCancel, "", Nothing, 0) <> VB.MsgBoxResult.Cancel Then

            Dim bAlert As Boolean

            ' Only a plain group head with an empty FundType qualifies; anything else gets an
            ' OK-only notice and the command stops before any property is changed.
            If mhead.FigType <> FigTypeConstants.FIG_GROUP Then bAlert = True
            If mhead.FundType <> "" Then bAlert = True
            If bAlert Then
                GMsgBox("合成リージョンはグループ化されたオブジェクトの最外周の輪郭をビットマップ処理で描画します。<BR>曲線部分の平滑化は行われません。", VB.MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If

            If Not bUserAones Then SetUndo(Nothing)

            ' Every selected top-level object is updated through GroupApply2, so the settings
            ' reach the whole group.
            For Each ma In MfCollection(MfPage)
                With ma
                    If .NoParent And .Selected Then
                        .GroupApply2("DropShadowMode", 1)
                        .GroupApply2("DropShadowFrame", 1)
                        ' An invisible outline would make the region frame invisible, so it is
                        ' forced to a solid line.
                        If .LineStyle = LineStyleConstants.Invisible Then .GroupApply2("LineStyle", LineStyleConstants.Solid)
                        ' A white line on a white page would not show, so it is switched to black.
                        ' Other color pairs are kept.
                        If MfCollection(MfPage).BackColor = RGBColor.White And .LineColor = RGBColor.White Then .GroupApply2("LineColor", RGBColor.Black)
                    End If
                End With
            Next

            ' Marks the document as modified before repainting.
            bEditFlag = True
            Redraw(False)
        End If

    End Sub

    ' ==================================================================
    Private Sub MenuGroupFrameClear_Click(sender As Object, e As EventArgs) Handles MenuGroupFrameClear.Click
        ' Any exception from DoGroupFrameClear is swallowed and the menu command simply ends.
        Try
            DoGroupFrameClear()

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Forwards KeyStr through SendKeys only once the user has agreed to let digit keys stand in
    ''' for function keys.
    ''' </summary>
    Private Sub Sendkey(ByVal KeyStr As String)
        ' The question is repeated on every call until the user answers Yes, because a No leaves
        ' the flag False.
        If Not bNum2FuncKey Then
            bNum2FuncKey = (GMsgBox("メインウィンドウ上で数字キー（1～9, 0）でファンクションキー（F1～F9, F10）の機能を代用するようにしますか。", VB.MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes)
        End If
        If bNum2FuncKey Then
            My.Computer.Keyboard.SendKeys(KeyStr)
        End If

    End Sub


    ' ==================================================================
    Private Function UseNumpadGuide() As Boolean
        ' Like Sendkey, the prompt returns on each call until the user accepts. Once accepted, the
        ' setting stays True for later calls.
        If bNumpadGuide = False Then
            bNumpadGuide = GMsgBox("テンキーでガイド線を移動するようにしますか。", VB.MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes
        End If

        Return bNumpadGuide

    End Function

    ''' <summary>
    ''' Moves vertex Index of child nline (1-based) of the active group to (vx, vy), then recomputes
    ''' that child's points and repaints.
    ''' </summary>
    Sub UpdateVertex(nline As Integer, Index As Integer, vx As Single, vy As Single)
        Try
            ' One undo snapshot is taken and the flag then suppresses further snapshots while it
            ' stays True, so a run of vertex edits undoes together. The snapshot is taken even
            ' when the checks below reject the edit.
            If Not pubSetUndoConvertData Then
                SetUndo(Nothing)
                pubSetUndoConvertData = True
            End If

            ' Only a group whose nline-th child exists and is a line or curve is edited. Other
            ' cases return silently.
            If MfActive.FigType <> FigTypeConstants.FIG_GROUP Then Return
            If MfActive.ChildrenCount() = 0 Then Return
            If MfActive.ChildrenCount() < nline Then Return

            Dim ma As MfMake = MfActive.Children(nline)
            If ma.FigType <> FigTypeConstants.FIG_LINE And ma.FigType <> FigTypeConstants.FIG_CURVE Then Return

            ' The default indexer holds the X coordinate of a vertex and DataY the Y, matching how
            ' the regression code reads points.
            ma(Index) = vx
            ma.DataY(Index) = vy
            ma.CalcPoints(False)
            Redraw(False)

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Places the guide at vertex Index of child nline of the active group. It does nothing while
    ''' the guide is hidden or when the child is not a line or curve.
    ''' </summary>
    Sub MoveGuideToIndex(nline As Integer, Index As Integer)
        Try
            If Not pubGuideShow Then Exit Sub
            If MfActive.FigType <> FigTypeConstants.FIG_GROUP Then Exit Sub
            If MfActive.ChildrenCount() = 0 Then Exit Sub
            If MfActive.ChildrenCount() < nline Then Exit Sub

            Dim ma As MfMake = MfActive.Children(nline)
            If ma.FigType <> FigTypeConstants.FIG_LINE And ma.FigType <> FigTypeConstants.FIG_CURVE Then Exit Sub

            pubGuideX = ma(Index)
            pubGuideY = ma.DataY(Index)
            Redraw(False)

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Collects the objects whose extent fits the given axis frame so they can be rescaled with it.
    ''' Top-level groups of type sFundType are tested directly. For groups containing that type, the
    ''' children are tested, and they count only when every child matches. bAlert is only ever set
    ''' to True, so the caller must initialise it.
    ''' </summary>
    Function ScaleTargets(sFundType As String, ByRef mAxis As MfMake, _
                    axmin As Single, aymin As Single, axmax As Single, aymax As Single, _
                    limx1 As String, limy1 As String, limx2 As String, limy2 As String, _
                    ByRef bAlert As Boolean) As MfPageObj

        Dim ma, md As MfMake
        Dim ms As MfPageObj

        ' The result starts empty, so an empty collection means nothing matched.
        ScaleTargets = New MfPageObj

        For Each ma In MfCollection(MfPage)
            ' The axis object itself is never a target.
            If ma IsNot mAxis Then
                With ma
                    If .NoParent And .FigType = FigTypeConstants.FIG_GROUP Then
                        If .FundType = sFundType Then
                            ' With ExchangeXY the roles swap. The object's Y range must lie inside
                            ' aymin..aymax while its X range equals axmin..axmax within 0.0001,
                            ' and its BGMin/BGMax strings must equal the X limits. Otherwise X
                            ' must lie inside and Y must match, against the Y limit strings.
                            If .ExchangeXY Then
                                If (aymin <= .MinY _
                                        And .MaxY <= aymax) _
                                        AndAlso (Abs(axmin - .MinX) <= 0.0001 _
                                        And Abs(axmax - .MaxX) <= 0.0001) _
                                        AndAlso (.BGMin = limx1 _
                                        And .BGMax = limx2) Then ScaleTargets.Add(ma, Nothing, Nothing, Nothing)
                            Else
                                If (axmin <= .MinX _
                                        And .MaxX <= axmax) _
                                        AndAlso (Abs(aymin - .MinY) <= 0.0001 _
                                        And Abs(aymax - .MaxY) <= 0.0001) _
                                        AndAlso (.BGMin = limy1 _
                                        And .BGMax = limy2) Then ScaleTargets.Add(ma, Nothing, Nothing, Nothing)
                            End If

                        Else
                            ' Mixed groups are handled per child, using the same frame test as
                            ' above.
                            If .IsGroupOf(sFundType) Then
                                ms = New MfPageObj
                                For Each md In .Children
                                    With md
                                        If .ExchangeXY Then
                                            If (aymin <= .MinY _
                                                    And .MaxY <= aymax) _
                                                    AndAlso (Abs(axmin - .MinX) <= 0.0001 _
                                                    And Abs(axmax - .MaxX) <= 0.0001) _
                                                    AndAlso (.BGMin = limx1 _
                                                    And .BGMax = limx2) Then ms.Add(md, Nothing, Nothing, Nothing)
                                        Else
                                            If (axmin <= .MinX _
                                                    And .MaxX <= axmax) _
                                                    AndAlso (Abs(aymin - .MinY) <= 0.0001 _
                                                    And Abs(aymax - .MaxY) <= 0.0001) _
                                                    AndAlso (.BGMin = limy1 _
                                                    And .BGMax = limy2) Then ms.Add(md, Nothing, Nothing, Nothing)
                                        End If
                                    End With
                                Next
                                ' All or nothing: if, say, 3 of 4 children fit, none are added and
                                ' bAlert tells the caller that the group was only partly
                                ' compatible.
                                If .ChildrenCount() = ms.Count() Then
                                    For Each md In ms
                                        ScaleTargets.Add(md, Nothing, Nothing, Nothing)
                                    Next

                                ElseIf ms.Count() > 0 Then
                                    bAlert = True
                                End If
                            End If
                        End If
                    End If

                End With
            End If
        Next

    End Function

#Region "回帰直線の比較"
    ''' <summary>
    ''' Errors inside CheckParallel are swallowed so a failed comparison leaves the form usable.
    ''' </summary>
    Private Sub MenuConfInt_4_Click(sender As System.Object, e As System.EventArgs) Handles MenuConfInt_4.Click
        Try
            CheckParallel()
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Compares two or more least-squares lines by ANCOVA. It tests slope equality, then intercept
    ''' equality when slopes agree. With exactly two lines of at least three points it adds an
    ''' overall F test and t tests on the slope and intercept differences. Results are written to
    ''' frmInfoText, which is shown as a dialog.
    ''' </summary>
    Private Sub CheckParallel()
        ' Static, so the result dialog's last normal-state position and size persist between
        ' calls.
        Static sfic_left, sfic_top, sfic_width, sfic_height As Integer
        Dim ma As MfMake
        Dim mo As New MfPageObj

        ' Only selected top-level FIG_FUNC1 objects whose comment carries the Japanese or English
        ' least-squares marker are compared.
        For Each ma In MfCollection(MfPage)
            With ma
                If .NoParent AndAlso .Selected AndAlso .FigType = FigTypeConstants.FIG_FUNC1 Then
                    If InStr(.CommentStr, "【最小二乗】") > 0 OrElse InStr(.CommentStr, "[Least squares fitting]") > 0 Then mo.Add(ma, Nothing, Nothing, Nothing)
                End If
            End With
        Next

        Dim nRows As Integer = mo.Count()
        If nRows < 2 Then
            GMsgBox("このコマンドは直線近似で作成した関数オブジェクトを元に、回帰直線の差を検定します。<BR>2つ以上の関数オブジェクトを選択してから実行してください。", VB.MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        ' Arrays are sized nRows and indexed from 1 like the collection, so element 0 is unused.
        Dim i, n, j, nDf As Integer
        Dim xi(nRows) As Double
        Dim yi(nRows) As Double
        Dim intSS(nRows) As Double
        Dim xnSS(nRows) As Double
        Dim slope(nRows) As Double
        Dim intercept(nRows) As Double
        Dim xxSum(nRows) As Double
        Dim ncount(nRows) As Integer

        Dim sum_x, sum_y, slope_timespx, slope_all As Double
        Dim syx, syy, sum_xx As Double
        Dim SSres, SSA As Double
        Dim sres_total As Double
        Dim Ssum_xy, sSxy, fSxy As Double
        Dim ma_dof_sum As Integer

        Dim strDiffer As String = "有意差あり"
        Dim strNoDiffer As String = "有意差なし"

        ' First pass, one independent fit per line: means, Sxx, Sxy and Σx². It also builds the
        ' pooled Sxx/Sxy and the total residual SS (ssInd).
        For i = 1 To nRows
            If mo(i).ChildrenCount() = 0 Then
                GMsgBox("回帰直線の差の検定には、近似元データが必要です。<BR>再度、直線近似を実行してから、このコマンドを実行してください。", VB.MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            ' The first child is taken as the original data the line was fitted to. A line without
            ' children aborts the whole command with a message.
            Dim mn As MfMake = mo(i).Children(1)

            n = mn.DataCount
            ncount(i) = n
            ma_dof_sum += n
            sum_x = 0 : sum_y = 0
            ' A child with DataCount 0 divides by zero in Double arithmetic, which yields NaN
            ' rather than an exception, so the results become NaN.
            For j = 0 To n - 1
                sum_x += mn(j)
                sum_y += mn.DataY(j)
            Next
            sum_x /= n : sum_y /= n
            xi(i) = sum_x : yi(i) = sum_y
            syx = 0 : syy = 0 : sum_xx = 0
            For j = 0 To n - 1
                syx += (mn(j) - sum_x) * (mn(j) - sum_x)
                syy += (mn(j) - sum_x) * (mn.DataY(j) - sum_y)
                sum_xx += mn(j) * mn(j)
            Next

            Ssum_xy += syx
            sSxy += syy
            ' slope = Sxy/Sxx and intercept = ȳ − x̄·slope. Sxx is 0 when all X values are equal,
            ' and the slope is then not finite.
            slope_timespx = syy / syx
            slope_all = sum_y - sum_x * slope_timespx
            SSres = 0
            For j = 0 To n - 1
                SSres += (mn.DataY(j) - (slope_all + slope_timespx * mn(j))) ^ 2.0#
            Next

            slope(i) = slope_timespx
            intercept(i) = slope_all
            xnSS(i) = syx
            intSS(i) = SSres
            xxSum(i) = sum_xx
            sres_total += SSres
            mn = Nothing
        Next

        ' Common slope = ΣSxy/ΣSxx over all lines. For example Sxx 10 and 30 with Sxy 20 and 30
        ' give 50/40 = 1.25.
        fSxy = sSxy / Ssum_xy

        ' Second pass: each line keeps its own means but uses the common slope. The summed
        ' residual is ssCom for the parallel-lines model.
        For i = 1 To nRows
            Dim mn As MfMake = mo(i).Children(1)
            n = mn.DataCount
            slope_all = yi(i) - xi(i) * fSxy
            SSres = 0
            For j = 0 To n - 1
                SSres += (mn.DataY(j) - (slope_all + fSxy * mn(j))) ^ 2.0#
            Next
            SSA += SSres
            mn = Nothing
        Next

        ' For N points in k lines, the common-slope model uses N−k−1 df and the separate fits
        ' N−2k. With 2 lines of 5 points: dfCom 7, dfInd 6.
        Dim sdf As Integer = ma_dof_sum - nRows - 1
        Dim SPdf As Integer = ma_dof_sum - 2 * nRows

        NumSet("ssInd", sres_total)
        NumSet("dfInd", SPdf)
        NumSet("ssCom", SSA)
        NumSet("dfCom", sdf)
        ' Evaluator variables set by NumSet feed the F ratio. msInd defined here is reused by a
        ' later Eval, so this call must come first.
        Dim Fval As Double = Eval("msDiff=(ssCom-ssInd)/(dfCom-dfInd): msInd=ssInd/dfInd: F=msDiff/msInd").Real
        ' The F distribution has dfCom−dfInd = k−1 numerator df and dfInd denominator df.
        Dim Pval As Double = Eval("p_f(F,dfCom-dfInd,dfInd)").Real

        With frmInfoText
            CenterAlign(frmInfoText, DLG_VERTPOS.DVP_Center)
            .Text = "回帰直線の差の検定"
            .Clear()

            .Add("========== ANCOVA(共分散分析) ==========")
            .Add("Xの違いを考慮したときにYの値に群間の差があるか？")
            .Add("個別の回帰式")
            .Add(" 残差 ssInd: " & CSng(sres_total))
            .Add(" 自由度 dfInd: " & SPdf)

            .Add("共通の傾きを用いた回帰式")
            .Add(" 残差 ssCom: " & CSng(SSA))
            .Add(" 自由度 dfCom: " & sdf)
            .Add("F検定")
            .Add(" 差の平均平方 msDiff = (ssCom-ssInd)/(dfCom-dfInd) = " & CSng((SSA - sres_total) / (sdf - SPdf)))
            .Add(" 個別推定の平均平方 msInd = ssInd/dfInd = " & CSng(sres_total / SPdf))
            .Add(" F値: " & CSng(Fval))
            .Add(" P値: " & Format(Pval, "0.0000"))

            ' A slope difference at the 5% level decides whether the intercept comparison is
            ' reported.
            Dim bTigai As Boolean = Pval < 0.05

            Dim b1, b0, SSall As Double
            ' Single regression over all points pooled, with grand means divided by the total
            ' count N.
            sum_x = 0 : sum_y = 0
            For i = 1 To nRows
                Dim mn As MfMake = mo(i).Children(1)
                n = mn.DataCount
                For j = 0 To n - 1
                    sum_x += mn(j)
                    sum_y += mn.DataY(j)
                Next
                mn = Nothing
            Next
            sum_x /= ma_dof_sum : sum_y /= ma_dof_sum

            syx = 0 : syy = 0
            For i = 1 To nRows
                Dim mn As MfMake = mo(i).Children(1)
                n = mn.DataCount
                For j = 0 To n - 1
                    syx += (mn(j) - sum_x) * (mn(j) - sum_x)
                    syy += (mn(j) - sum_x) * (mn.DataY(j) - sum_y)
                Next
                mn = Nothing
            Next

            b1 = syy / syx
            b0 = sum_y - sum_x * b1

            ' y切片が等しいか
            For i = 1 To nRows
                Dim mn As MfMake = mo(i).Children(1)
                n = mn.DataCount
                For j = 0 To n - 1
                    SSall += (mn.DataY(j) - (b0 + b1 * mn(j))) ^ 2.0#
                Next
                mn = Nothing
            Next
            ' The single line uses N−2 df. Its extra residual over ssCom, tested on k−1 df,
            ' measures intercept differences once slopes are taken as equal.
            nDf = ma_dof_sum - 2
            NumSet("ssAll", SSall)
            NumSet("dfAll", nDf)
            ' Computed even when slopes differ, but printed only when they do not.
            Fval = Eval("msDiff=(ssAll-ssCom)/(dfAll-dfCom): msCom=ssCom/dfCom: F=msDiff/msCom").Real
            Pval = Eval("p_f(F,dfAll-dfCom,dfCom)").Real

            With frmInfoText
                If bTigai Then
                    .Add("傾きの" & strDiffer)
                    .Add("傾きの差があるとき、ANCOVAではy切片を比較しません")
                Else
                    .Add("傾きの" & strNoDiffer)
                    .Add("")
                    .Add("y切片の差の検定")
                    .Add("全データで1つの回帰式")
                    .Add(" 残差 ssAll: " & CSng(SSall))
                    .Add(" 自由度 dfAll: " & nDf)
                    .Add("F検定")
                    .Add(" 差の平均平方 msDiff = (ssAll-ssCom)/(dfAll-dfCom) = " & CSng((SSall - SSA) / (nDf - sdf)))
                    .Add(" 共通の傾きによる平均平方 msCom = ssCom/dfCom = " & CSng(SSA / sdf))
                    .Add(" F値: " & CSng(Fval))
                    .Add(" P値: " & Format(Pval, "0.0000"))
                    If Pval < 0.05 Then .Add("y切片の" & strDiffer) Else .Add("y切片の" & strNoDiffer)
                End If
            End With

            ' The extra two-line tests need exactly two lines of at least three points each, since
            ' their t df is n1+n2−4. Otherwise the dialog is shown now and the method ends.
            If nRows <> 2 Or ncount(1) < 3 Or ncount(2) < 3 Then
                With frmInfoText
                    .Add("")
                    .Add("回帰係数の検定は2直線(3点以上)で行ってください")
                    .ShowDialog()
                    ' Bounds are recorded only for a normal window, so minimized or maximized
                    ' sizes are not kept.
                    If .WindowState = FormWindowState.Normal Then
                        sfic_left = .Left
                        sfic_top = .Top
                        sfic_width = .Width
                        sfic_height = .Height
                    End If
                End With
                Exit Sub
            End If

            ' 各直線と共通回帰直線(一次回帰)の残差の差に有意差があるかどうか
            NumSet("msImp", (SSall - sres_total) / (nDf - SPdf))
            ' Overall F: the residual improvement from one line to two, on dfAll−dfInd = 2 df,
            ' against msInd from the first Eval.
            Fval = Eval("F=msImp/msInd").Real
            Pval = Eval("p_f(F,dfAll-dfInd,dfInd)").Real

            With frmInfoText
                .Add("")
                .Add("========== 2直線の回帰係数の差の検定 ==========")
                .Add("全体的な検定（2つの回帰直線を使うことで回帰残差は有意に減少するか？）")
                If bTigai Then
                    .Add("全データで1つの回帰式")
                    .Add(" 残差 ssAll: " & CSng(SSall))
                    .Add(" 自由度 dfAll: " & nDf)
                End If
                ' With two lines dfAll−dfInd equals 2, so dividing by 2 matches msImp.
                .Add(" 残差の改善の平均平方 msImp = (ssAll-ssInd)/(dfAll-dfInd) = " & CSng(SSall - sres_total) / 2)
                .Add(" 個別推定の平均平方 msInd = ssInd/dfInd = " & CSng(Eval("ssInd/dfInd").Real))
                .Add(" F値: " & CSng(Fval))
                .Add(" P値: " & Format(Pval, "0.0000"))
                If Pval < 0.05 Then .Add("2直線に" & strDiffer) Else .Add("2直線に" & strNoDiffer)
            End With

            ' Pooled residual SD from both separate fits, with n1+n2−4 df.
            Dim s As Double = Sqrt((intSS(1) + intSS(2)) / (ncount(1) + ncount(2) - 4))
            ' Standard error of the slope difference: s·√(1/Sxx1 + 1/Sxx2).
            Dim sb As Double = s * Sqrt(1.0# / xnSS(1) + 1.0# / xnSS(2))

            Dim t As Double = Abs(slope(1) - slope(2)) / sb
            NumSet("tval", t)
            n = ncount(1) + ncount(2) - 4
            NumSet("ndf", n)
            ' p_t is doubled for a two-sided p.
            Pval = 2.0# * Eval("p_t(tval,ndf)").Real

            With frmInfoText
                .Add("")
                .Add("傾きの差の検定")
                .Add(" 傾きの差: " & CSng(Abs(slope(1) - slope(2))))
                .Add(" 傾きの差の標準誤差: " & CSng(sb))
                .Add(" t値: " & CSng(t))
                .Add(" 自由度: " & ncount(1) & "+" & ncount(2) & "-4 = " & n)
                .Add(" P値: " & Format(Pval, "0.0000"))
                If Pval < 0.05 Then .Add("傾きの" & strDiffer) Else .Add("傾きの" & strNoDiffer)
            End With

            ' Standard error of the intercept difference: s·√(Σx1²/(n1·Sxx1) + Σx2²/(n2·Sxx2)). It
            ' is tested like the slope on n1+n2−4 df.
            Dim sa As Double = s * Sqrt(xxSum(1) / ncount(1) / xnSS(1) + xxSum(2) / ncount(2) / xnSS(2))

            ' y切片が等しいか
            t = Abs(intercept(1) - intercept(2)) / sa
            NumSet("tval", t)
            n = ncount(1) + ncount(2) - 4
            NumSet("ndf", n)
            Pval = 2.0# * Eval("p_t(tval,ndf)").Real

            With frmInfoText
                .Add("")
                .Add("y切片の差の検定")
                .Add(" y切片の差: " & CSng(Abs(intercept(1) - intercept(2))))
                .Add(" y切片の差の標準誤差: " & CSng(sa))
                .Add(" t値: " & CSng(t))
                .Add(" 自由度: " & ncount(1) & "+" & ncount(2) & "-4 = " & n)
                .Add(" P値: " & Format(Pval, "0.0000"))
                If Pval < 0.05 Then .Add("y切片の" & strDiffer) Else .Add("y切片の" & strNoDiffer)
                .ShowDialog()
                If .WindowState = FormWindowState.Normal Then
                    sfic_left = .Left
                    sfic_top = .Top
                    sfic_width = .Width
                    sfic_height = .Height
                End If
            End With

        End With

    End Sub
#End Region

    ''' <summary>
    ''' Returns the 1-based position of the first comma at parenthesis depth 0 from nStart, or 0
    ''' when none exists. For "f(a,b),c" from 1 it returns 7.
    ''' </summary>
    Private Function SmartComma(nStart As Integer, sTarget As String) As Integer
        Dim kakko As Integer
        Dim nPos As Integer
        Dim sc As String
        For nPos = nStart To Len(sTarget)
            sc = Mid(sTarget, nPos, 1)
            ' A stray ")" drives the depth negative, and commas are then ignored until the depth
            ' returns to 0.
            If sc = "(" Then kakko += 1
            If sc = ")" Then kakko -= 1
            If kakko = 0 AndAlso sc = "," Then
                SmartComma = nPos
                Exit For
            End If
        Next

    End Function

    Private Sub MenuDeleteByRange_Click(sender As Object, e As EventArgs) Handles MenuDeleteByRange.Click
        Try
            DoDeleteByRange()

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Requires exactly one selected object, which must be MfActive and a line, curve or group of
    ''' them. It then switches the canvas into drag mode for vertex deletion by range.
    ''' </summary>
    Private Sub DoDeleteByRange()
        Dim sMessage As String = "頂点を削除する対象オブジェクトを1つだけ選択してから実行してください。"
        If MfActive Is Nothing Then
            frmMsgBox.SetHtmlHelp("vertexdelrange") : GMsgBox(sMessage, VB.MsgBoxStyle.OkOnly, "", Nothing, 0) : Exit Sub
        End If

        Dim ma As MfMake
        For Each ma In MfCollection(MfPage)
            With ma
                ' Any other selected top-level object means the selection is ambiguous, so the
                ' help-linked message is shown.
                If .NoParent And .Selected Then
                    If ma IsNot MfActive Then
                        frmMsgBox.SetHtmlHelp("vertexdelrange") : GMsgBox(sMessage, VB.MsgBoxStyle.OkOnly, "", Nothing, 0) : Exit Sub
                    End If
                End If
            End With
        Next

        ' mmExtract names the object whose vertices the range drag will delete.
        If MfActive.FigType = FigTypeConstants.FIG_LINE OrElse _
            MfActive.FigType = FigTypeConstants.FIG_CURVE Then
            mmExtract = MfActive

        ElseIf MfActive.IsGroupLineOrCurve() Then
            mmExtract = MfActive

        End If

        If mmExtract Is Nothing Then
            frmMsgBox.SetHtmlHelp("vertexdelrange") : GMsgBox(sMessage, VB.MsgBoxStyle.OkOnly, "", Nothing, 0) : Exit Sub
        End If

        StatusBarHelp("左ボタンでドラッグして削除範囲を指定")

        ' These two values together make the coming drag delete vertices instead of drawing a
        ' figure.
        CurrentFigType = FigTypeConstants.FIG_FUNDAMENTAL
        FundExtra = FundExtraConstants.FUND_EX_DELVERTEX

        StartSetRange()              ' ドラッグによる描画範囲の指定
        Clip2Home()

    End Sub

    Private Sub PMenuObjectName_Click(sender As Object, e As EventArgs) Handles PMenuObjectName.Click
        Try
            DoMenuSetObjectName()
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' EndMenu runs only when DoRemoveOutlier returns normally. An exception leaves right after the
    ''' catch.
    ''' </summary>
    Private Sub MenuOutlier_Click(sender As Object, e As EventArgs) Handles MenuOutlier.Click
        StartMenuF2(sender, "")
        Try
            frmSmoothing.DoRemoveOutlier()
        Catch ex As Exception
            Exit Sub
        End Try
        EndMenu()
    End Sub

End Class
