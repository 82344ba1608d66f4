' Module helpers for a figure-drawing program: bar statistics parsed from a comma list, conversion
' of a line figure's page coordinates into axis data values, Student t and F tail probabilities,
' clipboard colour transfer, tag escaping and stripping, grid transposition, simulated keystrokes
' and comment lookup. GetLineDataX and GetLineDataY use the same child selection and rotation
' steps and differ only in the axis they map. p_t and p_f both rest on p_beta, which calls
' loggamma. ClipboardSetRGB writes tab-separated text that ClipboardGetRGB turns into commas
' before DecodeRGB. ToTaglessText and FromTaglessText use the same <LT>, <GT> and <TAB> tag names.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Module modMain

    ''' <summary>
    ''' Parses "flag,mode,v1,v2,..." and, when flag is non-zero, sets vm to the mean of the values
    ''' from index 2 on and vs to a spread chosen by mode. Returns True only when a value fails to
    ''' evaluate. Otherwise it returns False, and vm and vs are left unchanged if no value was
    ''' found. Example "1,0,2,4": mean 3, squared deviations sum 2, so mode 0 gives sqrt(2/1)=1.414,
    ''' mode 1 gives sqrt(2/2)=1, and mode 2 gives 1.414/sqrt(2)=1.
    ''' </summary>
    Private Function CalcBarValues(ByVal sLoopStr As String, ByRef vm As Single, ByRef vs As Single) As Boolean
        Dim BarVals As String()
        Dim i, iv As Integer
        Dim nSum, nSumSqr As Double
        Dim dTemp As Double
        Dim bErr As Boolean
        If InStr(sLoopStr, ",") Then
            BarVals = Split(sLoopStr, ",")
            If Val(BarVals(0)) Then
                Dim LastIndex As Integer = UBound(BarVals)
                ' The array has room for every entry, so it is never overrun even though the first
                ' two entries are not values; iv counts only the values actually stored.
                Dim DVals(LastIndex) As Double
                StartCheckNumeric()
                For i = 2 To LastIndex
                    ' Empty entries are skipped, so "1,0,2,,4" still gives two values.
                    If Len(BarVals(i)) Then
                        DVals(iv) = Eval(BarVals(i)).Real
                        If EvalError() Then
                            bErr = True
                            ' Leaving the loop still reaches EndCheckNumeric below, so the numeric
                            ' check is always closed.
                            Exit For
                        Else
                            iv = iv + 1
                        End If
                    End If
                Next i
                EndCheckNumeric()
                If bErr Then
                    CalcBarValues = True
                ElseIf iv Then
                    For i = 0 To iv - 1
                        nSum += DVals(i)
                    Next i
                    nSum /= iv
                    For i = 0 To iv - 1
                        dTemp = (DVals(i) - nSum)
                        nSumSqr += dTemp * dTemp
                    Next
                    vm = nSum
                    ' A single value has no spread, so vs is 0 whatever the mode.
                    If iv = 1 Then
                        vs = 0
                    Else
                        ' Modes are sample deviation (0), population deviation (1), sample
                        ' deviation divided by sqrt(n) (2), and mode 2 times the Eval result of
                        ' inv_t(0.025, n-1) (3). Any other mode leaves vs unchanged.
                        Select Case Val(BarVals(1))
                            Case 0 : vs = System.Math.Sqrt(nSumSqr / (iv - 1))
                            Case 1 : vs = System.Math.Sqrt(nSumSqr / iv)
                            Case 2 : vs = (System.Math.Sqrt(nSumSqr / (iv - 1)) / System.Math.Sqrt(iv))
                            Case 3 : vs = (System.Math.Sqrt(nSumSqr / (iv - 1)) / System.Math.Sqrt(iv) * Eval("inv_t(0.025," & iv - 1 & ")").Real)
                        End Select
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Gives a checked, enabled radio button the highlight colour. An unchecked enabled button goes
    ''' back to the visual-style background, and a disabled one gets the plain control colour
    ''' whatever its checked state.
    ''' </summary>
    Public Sub HandleCheckButton(ByVal sender As Object)
        Dim bt As RadioButton = CType(sender, RadioButton)
        If bt.Enabled And bt.Checked Then
            bt.BackColor = ProfessionalColors.CheckBackground
        ElseIf bt.Enabled Then
            bt.BackColor = SystemColors.Control
            bt.UseVisualStyleBackColor = True
        Else
            bt.BackColor = SystemColors.Control
        End If
    End Sub
    ''' <summary>
    ''' Converts the X coordinates of a line inside a group into values on the group's axis and
    ''' returns the point count. It returns 0, leaving xdata untouched, when mg is not a group, the
    ''' chosen child is missing or not a line, or no axis is found. Linear example: limits 0..10,
    ''' MinX 100, MaxX 300, DataX 200 gives 0 + (10/200)*100 = 5.
    ''' </summary>
    Public Function GetLineDataX(ByVal mg As MfMake, ByRef xdata() As Single, Optional ByVal bUseIndex As Boolean = False, Optional ByVal nIndex As Integer = 1) As Integer
        Dim mgc As MfMake
        Dim mgix As MfMake
        If mg.FigType = modMain.FigTypeConstants.FIG_GROUP Then
            ' nIndex is 1-based. Without bUseIndex the group must hold exactly one child.
            If bUseIndex Then
                If mg.ChildrenCount < nIndex Then
                    Exit Function
                Else
                    mgix = mg.Children(nIndex)
                End If
            Else
                If mg.ChildrenCount <> 1 Then Exit Function
                mgix = mg.Children(1)
            End If
            If mgix.FigType = FigTypeConstants.FIG_LINE Then
                mgc = FindAxis(mg)
                If Not mgc Is Nothing Then
                    Dim MyMinX As Single = mg.MinX
                    Dim MyMinY As Single = mg.MinY
                    Dim MyMaxX As Single = mg.MaxX
                    Dim MyMaxY As Single = mg.MaxY
                    Dim fa As Single = LimitAngle(mgc.FontEscapement)
                    Dim RotateAxis, RotateLine As MfMake
                    ' For a rotated axis, copies of the axis and the line are rotated back so the
                    ' mapping below works in an unrotated frame. The group bounds serve as the
                    ' pivot, and the originals are not changed.
                    If fa = 90 Then
                        RotateAxis = New MfMake()
                        RotateLine = New MfMake()
                        mgc.CopyObject(RotateAxis, False, False)
                        mgix.CopyObject(RotateLine, False, False)
                        RotateAxis.RotateRight(MyMinX, MyMinY, MyMaxY)
                        RotateLine.RotateRight(MyMinX, MyMinY, MyMaxY)
                        MyMinX = RotateAxis.MinX
                        MyMinY = RotateAxis.MinY
                        MyMaxX = RotateAxis.MaxX
                        MyMaxY = RotateAxis.MaxY
                    ElseIf fa = 270 Then
                        RotateAxis = New MfMake()
                        RotateLine = New MfMake()
                        mgc.CopyObject(RotateAxis, False, False)
                        mgix.CopyObject(RotateLine, False, False)
                        RotateAxis.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        RotateLine.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        MyMinX = RotateAxis.MinX
                        MyMinY = RotateAxis.MinY
                        MyMaxX = RotateAxis.MaxX
                        MyMaxY = RotateAxis.MaxY
                    ElseIf fa = 180 Then
                        RotateAxis = New MfMake()
                        RotateLine = New MfMake()
                        mgc.CopyObject(RotateAxis, False, False)
                        mgix.CopyObject(RotateLine, False, False)
                        RotateAxis.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        RotateLine.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        MyMinX = RotateAxis.MinX
                        MyMinY = RotateAxis.MinY
                        MyMaxX = RotateAxis.MaxX
                        MyMaxY = RotateAxis.MaxY
                        RotateAxis.GroupApply("Operated", True)
                        RotateLine.GroupApply("Operated", True)
                        RotateAxis.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        RotateLine.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        MyMinX = RotateAxis.MinX
                        MyMinY = RotateAxis.MinY
                        MyMaxX = RotateAxis.MaxX
                        MyMaxY = RotateAxis.MaxY
                    Else
                        RotateAxis = mgc
                        RotateLine = mgix
                    End If
                    Dim nPoints As Integer = RotateLine.DataCount
                    Dim iPt As Integer
                    ReDim xdata(nPoints - 1)
                    ' Log axes map linearly in log10 space and then raise 10 to the result.
                    ' Example: limits 1..100, MinX 100, MaxX 300, DataX 200 gives 10^(0 +
                    ' 0.01*100) = 10.
                    If RotateAxis.LogX Then
                        Dim dx1, dx2, dOrg, dDelta As Double
                        dx1 = System.Math.Log10(Eval(RotateAxis.LimX1Str).Real)
                        dx2 = System.Math.Log10(Eval(RotateAxis.LimX2Str).Real)
                        dOrg = dx1
                        ' Division by zero follows if the bounds have zero width.
                        dDelta = (dx2 - dOrg) / (MyMaxX - MyMinX)
                        With RotateLine
                            For iPt = 0 To nPoints - 1
                                xdata(iPt) = System.Math.Pow(10, dOrg + dDelta * (.DataX(iPt) - MyMinX))
                            Next
                        End With
                    Else
                        Dim dx1, dx2, dOrg, dDelta As Double
                        dx1 = Eval(RotateAxis.LimX1Str).Real
                        dx2 = Eval(RotateAxis.LimX2Str).Real
                        dOrg = dx1
                        dDelta = (dx2 - dOrg) / (MyMaxX - MyMinX)
                        With RotateLine
                            For iPt = 0 To nPoints - 1
                                xdata(iPt) = dOrg + dDelta * (.DataX(iPt) - MyMinX)
                            Next
                        End With
                    End If
                    GetLineDataX = nPoints
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Same selection, rotation and return rules as GetLineDataX, applied to Y. Here MinY maps to
    ''' LimY2 and MaxY maps to LimY1. Example: LimY1 0, LimY2 10, MinY 100, MaxY 300, DataY 150
    ''' gives 10 + (-10/200)*50 = 7.5.
    ''' </summary>
    Public Function GetLineDataY(ByVal mg As MfMake, ByRef ydata() As Single, Optional ByVal bUseIndex As Boolean = False, Optional ByVal nIndex As Integer = 1) As Integer
        Dim mgc As MfMake
        Dim mgix As MfMake
        If mg.FigType = modMain.FigTypeConstants.FIG_GROUP Then
            If bUseIndex Then
                If mg.ChildrenCount < nIndex Then
                    Exit Function
                Else
                    mgix = mg.Children(nIndex)
                End If
            Else
                If mg.ChildrenCount <> 1 Then Exit Function
                mgix = mg.Children(1)
            End If
            If mgix.FigType = FigTypeConstants.FIG_LINE Then
                mgc = FindAxis(mg)
                If Not mgc Is Nothing Then
                    Dim MyMinX As Single = mg.MinX
                    Dim MyMinY As Single = mg.MinY
                    Dim MyMaxX As Single = mg.MaxX
                    Dim MyMaxY As Single = mg.MaxY
                    Dim fa As Single = LimitAngle(mgc.FontEscapement)
                    Dim RotateAxis, RotateLine As MfMake
                    If fa = 90 Then
                        RotateAxis = New MfMake()
                        RotateLine = New MfMake()
                        mgc.CopyObject(RotateAxis, False, False)
                        mgix.CopyObject(RotateLine, False, False)
                        RotateAxis.RotateRight(MyMinX, MyMinY, MyMaxY)
                        RotateLine.RotateRight(MyMinX, MyMinY, MyMaxY)
                        MyMinX = RotateAxis.MinX
                        MyMinY = RotateAxis.MinY
                        MyMaxX = RotateAxis.MaxX
                        MyMaxY = RotateAxis.MaxY
                    ElseIf fa = 270 Then
                        RotateAxis = New MfMake()
                        RotateLine = New MfMake()
                        mgc.CopyObject(RotateAxis, False, False)
                        mgix.CopyObject(RotateLine, False, False)
                        RotateAxis.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        RotateLine.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        MyMinX = RotateAxis.MinX
                        MyMinY = RotateAxis.MinY
                        MyMaxX = RotateAxis.MaxX
                        MyMaxY = RotateAxis.MaxY
                    ElseIf fa = 180 Then
                        RotateAxis = New MfMake()
                        RotateLine = New MfMake()
                        mgc.CopyObject(RotateAxis, False, False)
                        mgix.CopyObject(RotateLine, False, False)
                        RotateAxis.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        RotateLine.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        MyMinX = RotateAxis.MinX
                        MyMinY = RotateAxis.MinY
                        MyMaxX = RotateAxis.MaxX
                        MyMaxY = RotateAxis.MaxY
                        RotateAxis.GroupApply("Operated", True)
                        RotateLine.GroupApply("Operated", True)
                        RotateAxis.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        RotateLine.RotateLeft(MyMinX, MyMinY, MyMaxX)
                        MyMinX = RotateAxis.MinX
                        MyMinY = RotateAxis.MinY
                        MyMaxX = RotateAxis.MaxX
                        MyMaxY = RotateAxis.MaxY
                    Else
                        RotateAxis = mgc
                        RotateLine = mgix
                    End If
                    Dim nPoints As Integer = RotateLine.DataCount
                    Dim iPt As Integer
                    ReDim ydata(nPoints - 1)
                    If RotateAxis.LogY Then
                        Dim dy1, dy2, dOrg, dDelta As Double
                        dy1 = System.Math.Log10(Eval(RotateAxis.LimY1Str).Real)
                        dy2 = System.Math.Log10(Eval(RotateAxis.LimY2Str).Real)
                        ' The origin is the second limit, so values run from LimY2 at the top
                        ' bound towards LimY1 at the bottom bound.
                        dOrg = dy2
                        dDelta = (dy1 - dOrg) / (MyMaxY - MyMinY)
                        With RotateLine
                            For iPt = 0 To nPoints - 1
                                ydata(iPt) = System.Math.Pow(10, dOrg + dDelta * (.DataY(iPt) - MyMinY))
                            Next
                        End With
                    Else
                        Dim dy1, dy2, dOrg, dDelta As Double
                        dy1 = Eval(RotateAxis.LimY1Str).Real
                        dy2 = Eval(RotateAxis.LimY2Str).Real
                        dOrg = dy2
                        dDelta = (dy1 - dOrg) / (MyMaxY - MyMinY)
                        With RotateLine
                            For iPt = 0 To nPoints - 1
                                ydata(iPt) = dOrg + dDelta * (.DataY(iPt) - MyMinY)
                            Next
                        End With
                    End If
                    GetLineDataY = nPoints
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Natural log of the gamma function. It raises x to at least 8 by collecting the factors x,
    ''' x+1, ... into z (using Gamma(x+1) = x*Gamma(x)), evaluates a series in 1/x^2 at the shifted
    ''' x, then subtracts log(z) to undo the shift.
    ''' </summary>
    Private Function loggamma(ByVal x As Double) As Double
        Dim z As Double = 1.0
        While x < 8.0
            z *= x
            x += 1.0
        End While
        Dim r As Double = 1.0 / (x * x)
        Return (((((((((-0.02955065359477124 * r + 0.006410256410256411) * r + -0.0019175269175269174) * r + 0.0008417508417508418) * r + -0.0005952380952380952) * r + 0.0007936507936507937) * r + -0.002777777777777778) * r + 0.08333333333333333) / x + 0.9189385332046728) - Math.Log(z)) - x + ((x - 0.5) * Math.Log(x))
    End Function

    ''' <summary>
    ''' Regularized incomplete beta I_x(a,b), evaluated by a continued fraction. Non-positive a, or
    ''' non-positive b with x above 1, returns the constant 309.7976931348623.
    ''' </summary>
    Private Function p_beta(ByVal x As Double, ByVal a As Double, ByVal b As Double) As Double
        If a <= 0.0 Then Return 309.7976931348623
        If b <= 0.0 Then
            If x < 1.0 Then Return 0.0
            If x = 1.0 Then Return 1.0
            Return 309.7976931348623
        End If
        ' Uses I_x(a,b) = 1 - I_(1-x)(b,a) so the fraction is always evaluated on the side where x
        ' is below (a+1)/(a+b+2). Example: x=1 flips to 1 - I_0 = 1.
        If x > (a + 1.0) / (a + b + 2.0) Then Return 1.0 - p_beta(1.0 - x, b, a)
        If x <= 0.0 Then Return 0.0
        Dim p As Double = 0.0
        Dim q As Double = 1.0
        Dim qm1 As Double = 1.0
        ' Leading factor x^a (1-x)^b / (a B(a,b)), with the beta function built from the three
        ' loggamma calls.
        Dim pp As Double = Math.Exp(a * Math.Log(x) + b * Math.Log(1.0 - x) + loggamma(a + b) - loggamma(a) - loggamma(b)) / a
        Dim i As Integer = 0
        ' Each pass adds two terms of the fraction, with at most 200 passes. It stops early when
        ' the convergent pp no longer changes.
        Do While i < 200
            Dim p1 As Double = pp
            Dim a1 As Double = -(a + i) * (a + b + i) * x / ((a + 2 * i) * (a + 2 * i + 1.0))
            p = p * a1 + pp
            q = q * a1 + qm1
            i += 1
            Dim a2 As Double = i * (b - i) * x / ((a + 2 * i - 1.0) * (a + 2 * i))
            pp = pp * a2 + p
            qm1 = qm1 * a2 + q
            ' A zero denominator sets pp to the sentinel value and skips the early-exit test for
            ' that pass.
            If qm1 = 0 Then
                pp = 309.7976931348623
            Else
                ' Dividing through by qm1 keeps the numerators and denominators from growing
                ' without bound. qm1 is then reset to 1.
                p /= qm1
                q /= qm1
                pp /= qm1
                qm1 = 1.0
                If pp = p1 Then Return pp
            End If
        Loop
        Return pp
    End Function

    Public Function p_t(ByVal t As Double, ByVal df As Double) As Double
        Dim ib As Double = p_beta(df / (df + t * t), 0.5 * df, 0.5)
        If t >= 0.0 Then Return 0.5 * ib
        Return 1.0 - 0.5 * ib
    End Function

    Public Function p_f(ByVal f As Double, ByVal df1 As Double, ByVal df2 As Double) As Double
        Return p_beta(df2 / (df2 + df1 * f), 0.5 * df2, 0.5 * df1)
    End Function
    ''' <summary>
    ''' Writes colour c as three tab-separated decimals: low byte, middle byte, then c \
    ''' &amp;H10000. Example &amp;H0A1428 gives "40&lt;tab&gt;20&lt;tab&gt;10". Nothing is written
    ''' if ClearClipboard fails, and any exception is swallowed.
    ''' </summary>
    Public Sub ClipboardSetRGB(ByVal c As Integer)
        Try
            If ClearClipboard(ClipboardConstants.Text) Then
                System.Windows.Forms.Clipboard.SetText(CStr(c And &HFF&) & vbTab & CStr((c And &HFF00&) \ &H100&) & vbTab & CStr(c \ &H10000))
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns -1 for an empty clipboard. Otherwise it hands the upper-cased text to DecodeRGB,
    ''' after turning tabs into commas so ClipboardSetRGB's format can be read back.
    ''' </summary>
    Public Function ClipboardGetRGB() As Integer
        Dim t As String = UCase(Trim(System.Windows.Forms.Clipboard.GetText))
        If Len(t) = 0 Then
            ClipboardGetRGB = -1
        Else
            If InStr(t, vbTab) > 0 Then t = Replace(t, vbTab, ",")
            ClipboardGetRGB = DecodeRGB(t)
        End If
    End Function
    ''' <summary>
    ''' Picks a contrasting colour from the weighted brightness of c's three bytes. Black (gray 0)
    ''' gets light yellow, and white (gray about 255) gets dark gray. The threshold is 128.
    ''' </summary>
    Public Function ColorVisible(ByVal c As Integer) As Integer
        Dim RR As Integer = c And &HFF
        Dim GG As Integer = (c And &HFF00&) >> 8
        Dim BB As Integer = (c And &HFF0000) >> 16
        Dim gray As Double = 0.29891 * RR + 0.58661 * GG + 0.11448 * BB
        If gray < 128 Then
            Return RGB(255, 255, 192) '//light yellow
        Else
            Return RGB(64, 64, 64)
        End If
    End Function
    Public Function CCheck(ByVal bCheck As Boolean) As System.Windows.Forms.CheckState
        If bCheck Then
            Return Windows.Forms.CheckState.Checked
        Else
            Return Windows.Forms.CheckState.Unchecked
        End If
    End Function
    ''' <summary>
    ''' Supplies the PX and PY functions to the expression evaluator by scaling the first argument's
    ''' real part by drawPX or drawPY. Any other name leaves the result at its default value.
    ''' </summary>
    Public Function DrawplotCallback(ByRef FuncName As String, ByRef nPara As Int16, ByRef x1 As Complex, ByRef X2 As Complex, ByRef x3 As Complex) As Complex
        Select Case FuncName
            Case "PX"
                DrawplotCallback.Real = x1.Real * drawPX
                DrawplotCallback.Imag = 0
            Case "PY"
                DrawplotCallback.Real = x1.Real * drawPY
                DrawplotCallback.Imag = 0
        End Select
    End Function
    ''' <summary>
    ''' Strips markup while keeping escaped characters. Escape tags are first turned into
    ''' placeholders, everything between &lt; and &gt; is dropped, and the placeholders then become
    ''' literal angle brackets. Example "a&lt;B&gt;b&lt;LT&gt;c" gives "ab&lt;c". Text without
    ''' "&lt;" is returned as is.
    ''' </summary>
    Public Function ToTaglessText(ByVal t As String) As String
        Dim ip, iq As Integer
        Dim st As String
        If InStr(t, "<") > 0 Then
            ip = 0
            ' The tag searches run on an upper-cased copy, so tag names match in any case. After
            ' each replacement the search restarts just past the insertion point.
            Do
                ip = InStr(ip + 1, UCase(t), "<LT>")
                If ip Then t = Left(t, ip - 1) & "\_a\" & Mid(t, ip + 4) Else Exit Do
            Loop
            ip = 0
            Do
                ip = InStr(ip + 1, UCase(t), "<LFT>")
                If ip Then t = Left(t, ip - 1) & "\_a\" & Mid(t, ip + 5) Else Exit Do
            Loop
            ip = 0
            Do
                ip = InStr(ip + 1, UCase(t), "<GT>")
                If ip Then t = Left(t, ip - 1) & "\_b\" & Mid(t, ip + 4) Else Exit Do
            Loop
            ip = 0
            Do
                ip = InStr(ip + 1, UCase(t), "<RGT>")
                If ip Then t = Left(t, ip - 1) & "\_b\" & Mid(t, ip + 5) Else Exit Do
            Loop
            ip = 0
            Do
                ip = InStr(ip + 1, UCase(t), "<TAB>")
                If ip Then t = Left(t, ip - 1) & vbTab & Mid(t, ip + 5) Else Exit Do
            Loop
            ip = 0
            Do
                ip = InStr(ip + 1, UCase(t), "<BR>")
                If ip Then t = Left(t, ip - 1) & vbNewLine & Mid(t, ip + 4) Else Exit Do
            Loop
            Dim len1 As Integer = Len(t)
            Dim buff As MfStringBuilder = New MfStringBuilder()
            buff.InitBuffer(len1, 1000)
            For ip = 1 To len1
                st = Mid(t, ip, 1)
                Select Case st
                    ' iq counts nesting depth. Characters are kept only at depth 0, so a stray ">"
                    ' drives the depth negative and hides the text after it until a later "<"
                    ' brings it back to 0.
                    Case "<" : iq += 1
                    Case ">" : iq -= 1
                    Case Else : If iq = 0 Then buff.AddString(st)
                End Select
            Next
            ToTaglessText = buff.Value
            buff = Nothing
            ip = 0
            Do
                ip = InStr(ip + 1, ToTaglessText, "\_a\")
                If ip Then ToTaglessText = Left(ToTaglessText, ip - 1) & "<" & Mid(ToTaglessText, ip + 4) Else Exit Do
            Loop
            ip = 0
            Do
                ip = InStr(ip + 1, ToTaglessText, "\_b\")
                If ip Then ToTaglessText = Left(ToTaglessText, ip - 1) & ">" & Mid(ToTaglessText, ip + 4) Else Exit Do
            Loop
        Else
            ToTaglessText = t
        End If
    End Function
    ''' <summary>
    ''' Escapes &lt;, &gt; and tab as &lt;LT&gt;, &lt;GT&gt; and &lt;TAB&gt;, the tags ToTaglessText
    ''' turns back. Newlines are not escaped. Text without any of the three characters is returned
    ''' unchanged.
    ''' </summary>
    Public Function FromTaglessText(ByVal t As String) As String
        Dim k, ch As Integer
        Dim sch As String
        If InStr(t, "<") > 0 Or InStr(t, ">") > 0 Or InStr(t, vbTab) > 0 Then
            k = Len(t)
            If k = 0 Then
                FromTaglessText = ""
            Else
                Dim buff As MfStringBuilder = New MfStringBuilder()
                buff.InitBuffer(k, 1000)
                For ch = 1 To k
                    sch = Mid(t, ch, 1)
                    Select Case sch
                        Case "<" : buff.AddString("<LT>")
                        Case ">" : buff.AddString("<GT>")
                        Case vbTab : buff.AddString("<TAB>")
                        Case Else : buff.AddString(sch)
                    End Select
                Next
                FromTaglessText = buff.Value
            End If
        Else
            FromTaglessText = t
        End If
    End Function
    ''' <summary>
    ''' Transposes tab- and newline-separated text. The column count comes from the first row.
    ''' Example "a&lt;tab&gt;b&lt;newline&gt;c&lt;tab&gt;d" gives
    ''' "a&lt;tab&gt;c&lt;newline&gt;b&lt;tab&gt;d". Cells missing in shorter rows are output as
    ''' empty.
    ''' </summary>
    Public Function SwapRowColText(ByVal t As String) As String
        Dim InSr() As String
        Dim row1, cp As Integer
        InSr = Split(t, vbNewLine)
        row1 = UBound(InSr) + 1
        Dim i1 As String() = Split(InSr(0), vbTab)
        cp = UBound(i1) + 1
        Dim InSc(row1 - 1, cp - 1) As String
        For j = 0 To row1 - 1
            i1 = Split(InSr(j), vbTab)
            For i = 0 To UBound(i1)
                InSc(j, i) = i1(i)
            Next i
        Next j
        Dim sb As StringBuilder = New StringBuilder()
        For i = 0 To cp - 1
            If i > 0 Then sb.Append(vbNewLine)
            For j = 0 To row1 - 1
                If j < row1 - 1 Then sb.Append(InSc(j, i) & vbTab) Else sb.Append(InSc(j, i))
            Next j
        Next
        SwapRowColText = sb.ToString
    End Function
    ''' <summary>
    ''' Sends each character of t as a key press and release, using the ASCII code of its
    ''' upper-cased form. A "%" or "^" prefix makes the next character be sent while key code
    ''' &amp;H12 or &amp;H11 is held down. A prefix at the end of t is dropped. DoEvents first lets
    ''' pending UI work finish before any keys are sent.
    ''' </summary>
    Public Sub KeyboardCommand(t As String)
        Application.DoEvents()
        Dim ch As String
        Dim i As Integer = 1
        Do While i <= Len(t)
            ch = UCase(Mid(t, i, 1))
            If ch = "%" Then
                i += 1 : If i > Len(t) Then Exit Do
                ch = UCase(Mid(t, i, 1))
                ' The modifier goes down before the character and comes up before it. Each key is
                ' sent first with flag 0 and then with flag &H2.
                keybd_event(&H12, &H0, 0, 0)
                keybd_event(Asc(ch), &H0, 0, 0)
                Sleep(50)
                keybd_event(&H12, &H0, &H2, 0)
                keybd_event(Asc(ch), &H0, &H2, 0)
            ElseIf ch = "^" Then
                i += 1 : If i > Len(t) Then Exit Do
                ch = UCase(Mid(t, i, 1))
                keybd_event(&H11, &H0, 0, 0)
                keybd_event(Asc(ch), &H0, 0, 0)
                Sleep(50)
                keybd_event(&H11, &H0, &H2, 0)
                keybd_event(Asc(ch), &H0, &H2, 0)
            Else
                keybd_event(Asc(ch), &H0, 0, 0)
                Sleep(50)
                keybd_event(Asc(ch), &H0, &H2, 0)
            End If
            ' A 50 ms pause between characters paces the input.
            i += 1 : Sleep(50)
        Loop
    End Sub
    ''' <summary>
    ''' Looks up the comment of a function figure named in s as "name" or "page\name", optionally
    ''' followed by ",key". Without a key the whole comment comes back, with newlines as &lt;BR&gt;.
    ''' With a key, the value of the first "key=value" line comes back. It returns "N/A" when
    ''' nothing matches, or when the key part itself contains a comma.
    ''' </summary>
    Public Function GetFunctionCmt(ByVal who As MfMake, ByVal s As String) As String
        Dim sObj, sx As String
        GetFunctionCmt = "N/A"
        Dim ip As Integer = InStr(s, ",")
        If ip = 0 Then
            sObj = UCase(Trim(s))
        Else
            sObj = UCase(Trim(Left(s, ip - 1)))
            sx = UCase(Trim(Mid(s, ip + 1)))
        End If
        If InStr(sx, ",") = 0 Then
            Dim px, py, dd, tmpd As Single
            Dim iPage As Integer
            Dim tPage As MfPageObj = Nothing
            ' Distances are measured from the copy source's centre when one exists.
            If Not who.MfCopySource Is Nothing Then who = who.MfCopySource
            px = who.CenterX
            py = who.CenterY
            dd = 1.0E+33
            ip = InStr(sObj, "\")
            If ip > 0 Then
                iPage = FindPage(Left(sObj, ip - 1))
                ' An unknown page name returns "Page N/A" at once. Without a page prefix, the page
                ' of who is searched.
                If iPage < 0 Then
                    GetFunctionCmt = "Page N/A"
                    Exit Function
                Else
                    sObj = Mid(sObj, ip + 1)
                    tPage = MfCollection(iPage)
                End If
            End If
            If tPage Is Nothing Then tPage = who.PageObject
            For Each fp As MfMake In tPage
                If fp.FigType = modMain.FigTypeConstants.FIG_FUNC1 OrElse fp.FigType = modMain.FigTypeConstants.FIG_FUNC2 Then
                    Dim fn, cms As String
                    fn = fp.ObjectName
                    If Len(fn) = 0 Then
                        ' An unnamed function takes its parent's name only when it is that
                        ' parent's single child.
                        If fp.HasParent AndAlso fp.MfParent.ChildrenCount = 1 Then fn = fp.MfParent.ObjectName
                    End If
                    If UCase(fn) = sObj Then
                        cms = fp.CommentStr
                        If Len(cms) > 0 Then
                            If InStr(cms, vbNewLine) > 0 Then cms = Replace(cms, vbNewLine, "<BR>")
                            tmpd = Math.Sqrt((fp.CenterX - px) ^ 2 + (fp.CenterY - py) ^ 2)
                            If Len(sx) = 0 Then
                                ' When several figures match, the one nearest to who wins. The
                                ' "<=" means a later figure at an equal distance replaces an
                                ' earlier one.
                                If tmpd <= dd Then
                                    dd = tmpd
                                    GetFunctionCmt = cms
                                End If
                            Else
                                Dim CmtLines() As String = Split(cms, "<BR>")
                                For ip = 0 To UBound(CmtLines)
                                    ' iPage is reused here as the position of "=" in the comment
                                    ' line.
                                    iPage = InStr(CmtLines(ip), "=")
                                    If iPage > 0 Then
                                        If UCase(Trim(Left(CmtLines(ip), iPage - 1))) = sx Then
                                            If tmpd <= dd Then
                                                dd = tmpd
                                                GetFunctionCmt = Trim(Mid(CmtLines(ip), iPage + 1))
                                            End If
                                            ' Only the first line with a matching key in each
                                            ' comment is considered.
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Function

End Module
