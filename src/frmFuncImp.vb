''' <summary>
''' Collects the settings for plotting an implicit curve F(x,y): the search range for x and y, the
''' number of divisions, the equation, an optional loop clause, and optional axis limits with log
''' scaling. Preset menu handlers fill every field with a sample curve. cmdLoop edits the loop
''' clause in frmLoop by splitting it into three parts and joining them back. cmdOK checks each
''' entry in turn under a strict evaluator mode and closes the dialog with OK only when all checks
''' pass. Every exit path that cmdOK and cmdCancel control puts the evaluator back into its default
''' error-display and undefined-variable modes.
''' </summary>
Public Class frmFuncImp
    Public AxisCopied As Boolean
    Public Centered As Boolean

    ''' <summary>
    ''' Fills every field with a circle preset. The radius goes in the braced part of the loop
    ''' clause, and the axis limits match the search range with user axes on, so cmdOK also checks
    ''' them. Focus moves to OK so that pressing Enter accepts the preset.
    ''' </summary>
    Private Sub MenuCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCircle.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "x^2+y^2=r^2"
        txtLoop.Text = "{r=1}"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【円】x^2+y^2=r^2 を満たす(x,y)の組を探索します。"
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' The loop clause has the shape "{outer} loop {inner}". For "{r=1}n=2:1:5", the closing brace
    ''' is at position 5, so Mid$(Lp, 2, 3) gives the outer part "r=1". The rest, "n=2:1:5", has no
    ''' "{", so it becomes the loop part and the inner part is blank.
    ''' </summary>
    Private Sub cmdLoop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoop.Click
        Dim Lp As String
        Dim LeftL As String
        Dim Index As Integer

        With frmLoop

            Lp = Trim(txtLoop.Text)
            ' If the closing brace is missing, everything after "{" is taken as the outer part and
            ' nothing is left for the loop or inner parts.
            If Strings.Left(Lp, 1) = "{" Then
                Index = InStr(Lp, "}")
                If Index = 0 Then
                    .txtOuter.Text = Mid$(Lp, 2)
                    Lp = ""
                Else
                    .txtOuter.Text = Mid$(Lp, 2, Index - 2)
                    Lp = Trim(Mid$(Lp, Index + 1))
                End If
            Else
                .txtOuter.Text = ""
            End If

            ' The first remaining "{" starts the inner block; the text before it is the loop part.
            ' A trailing "}" is stripped, but a missing one is tolerated.
            Index = InStr(Lp, "{")
            If Index > 0 Then
                .txtLoop.Text = Strings.Left(Lp, Index - 1)
                Lp = Trim(Mid$(Lp, Index + 1))
                If Strings.Right(Lp, 1) = "}" Then
                    .txtInner.Text = Trim$(Strings.Left(Lp, Len(Lp) - 1))
                Else
                    .txtInner.Text = Lp
                End If
            Else
                .txtLoop.Text = Trim$(Lp)
                .txtInner.Text = ""
            End If

            ' On Cancel, txtLoop keeps its old text. Otherwise the clause is rebuilt. Braces the
            ' user typed around the outer or inner text are trimmed first, so "{a=1}" and "a=1"
            ' both become "{a=1}".
            If .ShowDialog(Me) <> DialogResult.Cancel Then
                Lp = Trim(.txtOuter.Text)
                If Strings.Left(Lp, 1) = "{" Then Lp = Trim(Mid$(Lp, 2))
                If Strings.Right(Lp, 1) = "}" Then Lp = Trim(Strings.Left(Lp, Len(Lp) - 1))
                ' LeftL starts out as Nothing, which Len counts as 0. If every part is blank,
                ' txtLoop ends up empty.
                If Len(Lp) > 0 Then LeftL = "{" & Lp & "}"
                Lp = Trim(.txtLoop.Text)
                If Len(Lp) > 0 Then
                    If Len(LeftL) > 0 Then
                        LeftL = LeftL & " " & Lp
                    Else
                        LeftL = Lp
                    End If
                    ' The inner block is appended only when the loop part is non-blank. Inner text
                    ' entered without a loop part is dropped from the rebuilt clause.
                    Lp = Trim(.txtInner.Text)
                    If Strings.Left(Lp, 1) = "{" Then Lp = Trim(Mid$(Lp, 2))
                    If Strings.Right(Lp, 1) = "}" Then Lp = Trim(Strings.Left(Lp, Len(Lp) - 1))
                    If Len(Lp) > 0 Then
                        LeftL = LeftL & " " & "{" & Lp & "}"
                    End If
                End If
                txtLoop.Text = LeftL
            End If

        End With

    End Sub

    ''' <summary>
    ''' Validates each field in a fixed order and reports the first problem. LimitName and Lp always
    ''' hold the field currently being checked, so any runtime error that jumps to ErrorDone can
    ''' name that field and show its text.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Const SourceName As String = "frmFuncImp.cmdOK_Click"
        Dim Lp As String
        Dim Func As Complex
        Dim Value As Double
        Dim LimitName As String

        On Error GoTo ErrorDone

        ' Variables are cleared first, and undefined names now raise errors instead of being
        ' allowed. This way a limit or equation that refers to a name not defined by the loop
        ' clause is caught here. Evaluator messages are suppressed so that ShowError can report
        ' them with the field name.
        VarClear()
        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
        SetAllowUndefined(AllowUndefinedMode.AUD_RaiseError)

        Lp = Trim(txtLoop.Text)
        If Len(Lp) > 0 Then
            ' When the loop check fails, the evaluator modes are restored before returning,
            ' because this early exit skips the restore at the end.
            If CheckLoop(Lp, False) = False Then
                SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
                Exit Sub
            End If
        End If

        LimitName = "Xの最小値"
        If CheckBlank(txtMinX, LimitName) Then Exit Sub
        Lp = txtMinX.Text
        Func = Eval(Lp)
        If ShowError(EvalError, LimitName) Then Exit Sub
        Value = Func.Real

        LimitName = "Xの最大値"
        If CheckBlank(txtMaxX, LimitName) Then Exit Sub
        Lp = txtMaxX.Text
        Func = Eval(Lp)
        If ShowError(EvalError, LimitName) Then Exit Sub
        Value = Func.Real

        LimitName = "Yの最小値"
        If CheckBlank(txtMinY, LimitName) Then Exit Sub
        Lp = txtMinY.Text
        Func = Eval(Lp)
        If ShowError(EvalError, LimitName) Then Exit Sub
        Value = Func.Real

        LimitName = "Yの最大値"
        If CheckBlank(txtMaxY, LimitName) Then Exit Sub
        Lp = txtMaxY.Text
        Func = Eval(Lp)
        If ShowError(EvalError, LimitName) Then Exit Sub
        Value = Func.Real

        LimitName = "分割数"
        If CheckBlank(txtPoints, LimitName) Then Exit Sub
        Lp = txtPoints.Text
        Func = Eval(Lp)
        If ShowError(EvalError, LimitName) Then Exit Sub
        Value = Func.Real
        ' A division count below 5 is rejected. For example, "4.9" fails, while "5" and "100"
        ' pass.
        If Value < 5 Then
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
            SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
            GMsgBox("分割数は5以上で指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        ' X and Y are set to the lower corner of the search range. This lets the equation be
        ' evaluated once, at that single point, without undefined-name errors; the result only
        ' shows whether the expression is valid.
        NumSet("X", Eval(txtMinX.Text).Real)
        NumSet("Y", Eval(txtMinY.Text).Real)

        LimitName = "関数F(X,Y)"
        If CheckBlank(txtFuncXY, LimitName) Then Exit Sub
        ' The text typed as "lhs=rhs" goes through ConvImplicitFunc before Eval, and its result is
        ' what gets evaluated and checked.
        Lp = ConvImplicitFunc(txtFuncXY.Text)
        Func = Eval(Lp)
        If ShowError(EvalError, LimitName) Then Exit Sub
        Value = Func.Real

        ' From here on, a jump to ErrorDone shows only the error description, without a field
        ' name.
        LimitName = vbNullString

        ' The comparison uses the evaluated values, not the raw text. So "-1" and "-2/2" count as
        ' equal and are rejected.
        If Eval(txtMinX.Text).Real = Eval(txtMaxX.Text).Real Then
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
            SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
            GMsgBox("Xの最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        If Eval(txtMinY.Text).Real = Eval(txtMaxY.Text).Real Then
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
            SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
            GMsgBox("Yの最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        ' Axis limits are checked only when user axes are selected. Otherwise their contents are
        ' ignored, even if they are blank or invalid.
        If chkUserAxis.Checked = True Then
            LimitName = "X座標軸の最小値"
            If CheckBlank(txtLimX1, LimitName) Then Exit Sub
            Lp = txtLimX1.Text
            Func = Eval(Lp)
            If ShowError(EvalError, LimitName) Then Exit Sub
            Value = Func.Real
            ' For a log-scaled axis the limit must have a finite logarithm. A value of 0 gives
            ' negative infinity and a negative value gives NaN, and either one raises error 5 so
            ' that control jumps to ErrorDone. The log-scale suffix added to Lp makes that message
            ' show both the value and the fact that the log scale caused the rejection.
            If chkLogX.Checked Then
                Lp = Lp & " 対数目盛り"
                Value = Math.Log(Value)
                If Double.IsNaN(Value) OrElse Double.IsInfinity(Value) Then Err.Raise(5)
            End If

            LimitName = "X座標軸の最大値"
            If CheckBlank(txtLimX2, LimitName) Then Exit Sub
            Lp = txtLimX2.Text
            Func = Eval(Lp)
            If ShowError(EvalError, LimitName) Then Exit Sub
            Value = Func.Real
            If chkLogX.Checked Then
                Lp = Lp & " 対数目盛り"
                Value = Math.Log(Value)
                If Double.IsNaN(Value) OrElse Double.IsInfinity(Value) Then Err.Raise(5)
            End If
            ' This equality check re-evaluates the raw limit texts, not their logarithms.
            If Eval(txtLimX1.Text).Real = Eval(txtLimX2.Text).Real Then
                SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
                GMsgBox("X座標軸の最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If

            LimitName = "Y座標軸の最小値"
            If CheckBlank(txtLimY1, LimitName) Then Exit Sub
            Lp = txtLimY1.Text
            Func = Eval(Lp)
            If ShowError(EvalError, LimitName) Then Exit Sub
            Value = Func.Real
            If chkLogY.Checked Then
                Lp = Lp & " 対数目盛り"
                Value = Math.Log(Value)
                If Double.IsNaN(Value) OrElse Double.IsInfinity(Value) Then Err.Raise(5)
            End If

            LimitName = "Y座標軸の最大値"
            If CheckBlank(txtLimY2, LimitName) Then Exit Sub
            Lp = txtLimY2.Text
            Func = Eval(Lp)
            If ShowError(EvalError, LimitName) Then Exit Sub
            Value = Func.Real
            If chkLogY.Checked Then
                Lp = Lp & " 対数目盛り"
                Value = Math.Log(Value)
                If Double.IsNaN(Value) OrElse Double.IsInfinity(Value) Then Err.Raise(5)
            End If
            If Eval(txtLimY1.Text).Real = Eval(txtLimY2.Text).Real Then
                SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
                GMsgBox("Y座標軸の最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
        End If

        ' Reached only after every check has passed. The default modes are restored, the four
        ' axis-limit boxes run AddList, and setting DialogResult closes the modal dialog with OK.
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
        txtLimX1.AddList()
        txtLimY1.AddList()
        txtLimX2.AddList()
        txtLimY2.AddList()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Exit Sub

' Handles runtime errors raised anywhere above, including the explicit Err.Raise(5) for log
' scales. The modes are restored first, because the strict modes set at the start would otherwise
' remain in effect after the dialog.
ErrorDone:
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
        If Len(LimitName) > 0 Then
            GMsgBox(LimitName & ": " & Lp & "<BR 2>" & Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        Else
            GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End If

    End Sub

    ''' <summary>
    ''' Restores the evaluator modes to their defaults when the dialog is cancelled.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
    End Sub

    ''' <summary>
    ''' Copies the search range into the axis limits and turns on user axes, so the plot is framed
    ''' to exactly the searched region.
    ''' </summary>
    Private Sub cmdRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRange.Click
        txtLimX1.Text = txtMinX.Text
        txtLimX2.Text = txtMaxX.Text
        txtLimY1.Text = txtMinY.Text
        txtLimY2.Text = txtMaxY.Text
        chkUserAxis.Checked = True
    End Sub

    ''' <summary>
    ''' Recomputes the OK button state whenever the form becomes active, since the fields may have
    ''' been filled before it was shown.
    ''' </summary>
    Private Sub frmFuncImp_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        EnableOK()
    End Sub

    ''' <summary>
    ''' OK is enabled only when all six required fields (both X limits, both Y limits, the division
    ''' count and the equation) are filled. The loop clause and axis limits are not required here;
    ''' cmdOK checks the axis limits only when user axes are on.
    ''' </summary>
    Private Sub EnableOK()
        Dim WorkBool As Boolean

        WorkBool = True
        WorkBool = WorkBool And txtMaxX.IsFilled
        WorkBool = WorkBool And txtMinX.IsFilled
        WorkBool = WorkBool And txtMaxY.IsFilled
        WorkBool = WorkBool And txtMinY.IsFilled
        WorkBool = WorkBool And txtPoints.IsFilled
        WorkBool = WorkBool And txtFuncXY.IsFilled
        cmdOK.Enabled = WorkBool
    End Sub

    Private Sub frmFuncImp_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        frmMain.AlphaHide()
    End Sub

    ''' <summary>
    ''' F1 opens the help topic and marks the key as handled. Shift+F5 calls frmMain.AlphaHide, the
    ''' same action as double-clicking the form.
    ''' </summary>
    Private Sub frmFuncImp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "toolimplicit", "")
            e.Handled = True
            Exit Sub
        End If
        If e.KeyCode = Keys.F5 AndAlso e.Shift Then
            frmMain.AlphaHide()
            Exit Sub
        End If
    End Sub

    Private Sub frmFuncImp_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        DrawSeparator(Me, cmdRange.Top - 8)
    End Sub

    ''' <summary>
    ''' This preset has no parameters, so the loop clause is cleared rather than left over from an
    ''' earlier preset.
    ''' </summary>
    Private Sub MenuAsteroid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAsteroid.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "abs(x)^(2/3)+abs(y)^(2/3)=1"
        txtLoop.Text = ""
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【アステロイド】Asteroid"
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' In this loop clause b is defined from a, so inside the braces a must be assigned before b.
    ''' </summary>
    Private Sub MenuConchoids_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuConchoids_0.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "(x-b)^2*(x^2+y^2)=a^2*x^2"
        txtLoop.Text = "{a=0.5: b=a/5}"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【コンコイド】Conchoid of Nicomedes" & vbCrLf & _
                          "conchoidは「貝殻状の」という意味です。"
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Uses a wider range, from -5 to 5, on both axes and on the axis limits.
    ''' </summary>
    Private Sub MenuConchoids_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuConchoids_1.Click
        txtMinX.Text = "-5"
        txtMaxX.Text = "5"
        txtMinY.Text = "-5"
        txtMaxY.Text = "5"
        txtPoints.Text = "100"
        txtFuncXY.Text = "(x-1)*(x^2+y^2)=a*x^2"
        txtLoop.Text = "{a=4}"
        txtLimX1.Text = "-5"
        txtLimX2.Text = "5"
        txtLimY1.Text = "-5"
        txtLimY2.Text = "5"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【コンコイド】Conchoid of de Sluze" & vbCrLf & _
                          "conchoidは「貝殻状の」という意味です。" & vbCrLf & _
                          "aの値が-1よりも小さいとき(a=-2など)、xの負の領域にループを描きます。"
        cmdOK.Focus()
    End Sub

    Private Sub MenuEightCurve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEightCurve.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "x^4=a^2*(x^2-y^2)"
        txtLoop.Text = "{a=1}"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【8字曲線】Eight Curve, Lemniscate of Gerono"
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Uses 200 divisions instead of 100.
    ''' </summary>
    Private Sub MenuCardioid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCardioid.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "200"
        txtFuncXY.Text = "(x^2+y^2-2*a*x)^2=4*a^2*(x^2+y^2)"
        txtLoop.Text = "{a=1/4}"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【カーディオイド】Cardioid"
        cmdOK.Focus()
    End Sub

    Private Sub MenuFoliumDescartes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFoliumDescartes.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "x^3+y^3=3*a*x*y"
        txtLoop.Text = "{a=0.5}"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【デカルトの正葉線】Folium of Descartes"
        cmdOK.Focus()
    End Sub

    Private Sub MenuFoliums_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFoliums_0.Click
        DoMenuFoliums(0)
    End Sub

    Private Sub MenuFoliums_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFoliums_1.Click
        DoMenuFoliums(1)
    End Sub

    Private Sub MenuFoliums_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFoliums_2.Click
        DoMenuFoliums(2)
    End Sub

    ''' <summary>
    ''' All three menu entries share one equation and differ only in the a and b values placed in
    ''' the loop clause. An Index outside 0 to 2 leaves txtLoop as it was.
    ''' </summary>
    Private Sub DoMenuFoliums(ByVal Index As Integer)
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "(x^2+y^2)*(y^2+x*(x+b))=4*a*x*y^2"
        Select Case Index
            Case 0
                txtLoop.Text = "{a=1/4: b=4*a}"
            Case 1
                txtLoop.Text = "{a=3/4: b=0}"
            Case 2
                txtLoop.Text = "{a=1: b=a}"
        End Select
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【ケプラーの葉】Kepler's Folium"
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Uses a range of ±5/4 written as expressions; cmdOK evaluates them, so fractions are accepted
    ''' wherever a number is. This preset uses 200 divisions and no parameters.
    ''' </summary>
    Private Sub MenuHeart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHeart.Click
        txtMinX.Text = "-5/4"
        txtMaxX.Text = "5/4"
        txtMinY.Text = "-5/4"
        txtMaxY.Text = "5/4"
        txtPoints.Text = "200"
        txtFuncXY.Text = "(x^2+y^2-1)^3=x^2*y^3"
        txtLoop.Text = ""
        txtLimX1.Text = "-5/4"
        txtLimX2.Text = "5/4"
        txtLimY1.Text = "-5/4"
        txtLimY2.Text = "5/4"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【ハート】Heart Curve"
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Uses a ±5 range for both axes, wider than most presets.
    ''' </summary>
    Private Sub MenuHyperbola_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHyperbola.Click
        txtMinX.Text = "-5"
        txtMaxX.Text = "5"
        txtMinY.Text = "-5"
        txtMaxY.Text = "5"
        txtPoints.Text = "100"
        txtFuncXY.Text = "x^2-y^2=r^2"
        txtLoop.Text = "{r=1}"
        txtLimX1.Text = "-5"
        txtLimX2.Text = "5"
        txtLimY1.Text = "-5"
        txtLimY2.Text = "5"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【双曲線】x^2-y^2=r^2 を満たす(x,y)の組を探索します。"
        cmdOK.Focus()
    End Sub

    Private Sub MenuLemniscate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLemniscate.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "(x^2+y^2)^2=2*a^2*(x^2-y^2)"
        ' The parameter is an expression (1/sqr(2)), not a literal, and is worked out when the
        ' clause is evaluated.
        txtLoop.Text = "{a=1/sqr(2)}"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【ベルヌーイの連珠形】Lemniscate of Bernoulli"
        cmdOK.Focus()
    End Sub

    Private Sub MenuLimacon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLimacon.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "(x^2+y^2-2*a*x)^2=b^2*(x^2+y^2)"
        txtLoop.Text = "{a=1/3: b=a}"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【パスカルの蝸牛形】Lima(c)ons of Pascal" & vbCrLf & _
                          "b=2*a とするとカーディオイドになります。"
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' The loop clause holds a fixed a in braces followed by a loop part for b. cmdLoop would split
    ''' it into the outer text "a=0.6" and the loop text "b=0.4:0.1:0.8".
    ''' </summary>
    Private Sub MenuOval_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOval.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "(x^2+y^2)^2-2*a^2*(x^2-y^2)+a^4-b^4=0"
        txtLoop.Text = "{a=0.6} b=0.4:0.1:0.8"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【カッシーニの卵形】Cassinian Ovals" & vbCrLf & _
                          "b=a のときベルヌーイの連珠形に一致します。"
        cmdOK.Focus()
    End Sub

    Private Sub MenuRoseCurve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuRoseCurve.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "(x^2+y^2)^3=4*(a*x*y)^2"
        txtLoop.Text = "{a=1}"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【バラ曲線（四葉）】Rose Curve"
        cmdOK.Focus()
    End Sub

    ''' <summary>
    ''' Opens the preset menu anchored at the horizontal centre of the top edge of the Wizard
    ''' button.
    ''' </summary>
    Private Sub cmdWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWizard.Click
        PopupMenuWizard.Show(cmdWizard, New Point(cmdWizard.Width \ 2, 0))
    End Sub

    ''' <summary>
    ''' Each required field re-runs EnableOK on every edit, so OK turns off as soon as any of them
    ''' is emptied.
    ''' </summary>
    Private Sub txtMaxX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxX.TextChanged
        EnableOK()
    End Sub

    Private Sub txtMaxY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxY.TextChanged
        EnableOK()
    End Sub

    Private Sub txtMinX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinX.TextChanged
        EnableOK()
    End Sub

    Private Sub txtMinY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinY.TextChanged
        EnableOK()
    End Sub

    Private Sub txtPoints_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPoints.TextChanged
        EnableOK()
    End Sub

    Private Sub txtFuncXY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFuncXY.TextChanged
        EnableOK()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "toolimplicit", "")
    End Sub

    ''' <summary>
    ''' With AcceptButton cleared, pressing Enter inside the comment box no longer triggers OK. It
    ''' is restored to cmdOK when the box loses focus.
    ''' </summary>
    Private Sub txtComment_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.GotFocus
        AcceptButton = Nothing
    End Sub

    Private Sub txtComment_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.LostFocus
        AcceptButton = cmdOK
    End Sub

    ''' <summary>
    ''' The exponent n comes from the loop part after the braced r. This is the same shape of clause
    ''' that cmdLoop splits into its outer and loop fields.
    ''' </summary>
    Private Sub MenuLame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLame.Click
        txtMinX.Text = "-1"
        txtMaxX.Text = "1"
        txtMinY.Text = "-1"
        txtMaxY.Text = "1"
        txtPoints.Text = "100"
        txtFuncXY.Text = "abs(x)^n+abs(y)^n=r^2"
        txtLoop.Text = "{r=1}n=2:1:5"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        chkLogX.Checked = False
        chkLogY.Checked = False
        chkExchange.Checked = False
        chkUserAxis.Checked = True
        txtComment.Text = "【ラメ曲線】|x|^n+|y|^n=r^2 を満たす(x,y)の組を探索します。"
        cmdOK.Focus()
    End Sub


End Class
