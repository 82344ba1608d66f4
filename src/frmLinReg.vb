''' <summary>
''' Fits a least-squares curve to a set of (x, y) points, where the model is picked with sixteen
''' option buttons, and previews the result. SetData copies the points, records their x range and
''' whether each coordinate has a single sign, and disables the models that would need a logarithm
''' of mixed-sign data. DoFit reads the chosen model and transforms the data. It then runs a
''' straight-line fit or hands off to the polynomial, major-axis or orthogonal routines, and writes
''' the equation, a parameter block, the x range and a statistics text into frmFunc2. cmdSample
''' calls DoFit and then evaluates those equation strings back through Eval across the axis range.
''' It draws the curve and the points into a cached bitmap, which picSample paints. Option changes,
''' the order spinner and the log-axis boxes all rerun cmdSample, and cmdScan cycles through the
''' models and keeps the one with the highest r2.
''' </summary>
Public Class frmLinReg
    Public Centered As Boolean
    ''' <summary>
    ''' Set by the loop at the start of DoFit to the index of the checked option, 0 to 15, and read
    ''' by the Select blocks that follow it.
    ''' </summary>
    Public EquationIndex As Integer
    ''' <summary>
    ''' Read from txtConstant on every fit. It is the fixed intercept C for options 1, 3 and 11, the
    ''' fixed factor for options 5, 7 and 13, and the fixed constant term for option 9.
    ''' </summary>
    Public EquationConst As Double
    Public PolynomialOrder As Integer
    ''' <summary>
    ''' Raised by SetData and consumed by the Activated handler, which clears it and draws the first
    ''' preview for the new data.
    ''' </summary>
    Public Init As Boolean
    ''' <summary>
    ''' Element-by-element copies of the caller's arrays made by SetData. Only indices 0 to cn - 1
    ''' are valid, and ClearData erases both.
    ''' </summary>
    Dim cx() As Double
    Dim cy() As Double
    ''' <summary>
    ''' Extremes of the data's x values. Every fit routine writes them into frmFunc2 as the range
    ''' over which the fitted function is plotted.
    ''' </summary>
    Dim cxmin As Double, cxmax As Double
    Dim cn As Integer
    ''' <summary>
    ''' When True, validation message boxes are suppressed. cmdScan and the Activated handler raise
    ''' it around runs that may fail and lower it afterwards.
    ''' </summary>
    Dim bSkipError As Boolean
    ''' <summary>
    ''' Set True by any failed validation or failed preview. Callers clear it before a run and read
    ''' it afterwards to learn whether that run worked.
    ''' </summary>
    Dim bErrorOccurred As Boolean
    ''' <summary>
    ''' Coefficient of determination of the most recent successful fit. cmdScan compares it across
    ''' models.
    ''' </summary>
    Dim rSq As Double
    ''' <summary>
    ''' Preview image, sized to picSample's client area when it is created. It is disposed and set
    ''' to Nothing whenever the data or the axis ranges change, so that the next cmdSample builds a
    ''' new one.
    ''' </summary>
    Dim bmpSample As Bitmap = Nothing
    ''' <summary>
    ''' Set in Load. UpdateSample ignores option events until it is set, because they can fire while
    ''' the form is still being built.
    ''' </summary>
    Dim bLoaded As Boolean
    ''' <summary>
    ''' Help sentence drawn by PictureBox1_Paint. When it is empty the box is only cleared.
    ''' </summary>
    Dim HelpText As String
    ''' <summary>
    ''' Each is +1 or -1 when every value of that coordinate has that sign, and 0 when signs mix or
    ''' any value is zero. Multiplying a value by its sign before taking a logarithm lets
    ''' all-negative data be fitted in log space.
    ''' </summary>
    Dim x_sign As Integer, y_sign As Integer

    ''' <summary>
    ''' Needs n &gt;= 1, because element 0 of each array seeds the extremes and signs, and both
    ''' arrays need at least n elements.
    ''' </summary>
    Public Sub SetData(n As Integer, XData() As Double, YData() As Double)
        Dim i As Integer
        cn = n
        ReDim cx(n - 1)
        ReDim cy(n - 1)
        cxmin = XData(0)
        cxmax = XData(0)
        ' The signs start from the first point and fall to 0 at the first element that differs.
        ' Example: XData {2, 5, -1} gives 1, 1 and then 0. Math.Sign(0) is 0, so a zero anywhere
        ' also leaves 0.
        x_sign = Math.Sign(XData(0))
        y_sign = Math.Sign(YData(0))
        For i = 0 To n - 1
            cx(i) = XData(i)
            cy(i) = YData(i)
            If cx(i) < cxmin Then cxmin = cx(i)
            If cx(i) > cxmax Then cxmax = cx(i)
            If Math.Sign(cx(i)) <> x_sign Then x_sign = 0
            If Math.Sign(cy(i)) <> y_sign Then y_sign = 0
        Next i

        ' Options 2, 3, 10 and 11 take the log of x, options 4, 5, 12 and 13 take the log of y,
        ' and options 6 and 7 take both. Each is enabled only when the coordinate it logs has a
        ' uniform sign. Options 0, 1, 8, 9, 14 and 15 are left as they are.
        Me(2).Enabled = (x_sign <> 0)
        Me(3).Enabled = (x_sign <> 0)
        Me(4).Enabled = (y_sign <> 0)
        Me(5).Enabled = (y_sign <> 0)
        Me(6).Enabled = (x_sign <> 0 And y_sign <> 0)
        Me(7).Enabled = (x_sign <> 0 And y_sign <> 0)
        Me(10).Enabled = (x_sign <> 0)
        Me(11).Enabled = (x_sign <> 0)
        Me(12).Enabled = (y_sign <> 0)
        Me(13).Enabled = (y_sign <> 0)

        ' If the option that is checked has just been disabled, option 0 is checked instead, so
        ' that the next fit uses a model the data can support.
        For i = 0 To 15
            If Me(i).Checked And Not Me(i).Enabled Then
                Me(0).Checked = True
                Exit For
            End If
        Next i
        ' The old preview is thrown away so that cmdSample creates a fresh bitmap, and Init makes
        ' the next activation draw it.
        If Not (bmpSample Is Nothing) Then bmpSample.Dispose()
        bmpSample = Nothing
        Me.picSample.Refresh()
        Init = True
    End Sub

    Public Sub ClearData()
        ' Does nothing when there is no data. Afterwards every loop bounded by cn - 1 runs zero
        ' times.
        If cn > 0 Then
            cn = 0
            Erase cx
            Erase cy
        End If
    End Sub

    '-------------------------------------------------------------------------
    '最小二乗法実行
    '-------------------------------------------------------------------------
    Private Function DoFit() As Boolean
        ' Returns False on success and True when validation fails or an exception is raised.
        ' Validation failures also set bErrorOccurred. cmdSample treats True as a signal to draw
        ' only the data points.
        On Error GoTo ErrHandler

        Dim i As Integer
        Dim a0 As Double, a1 As Double
        Dim apostr As String, abstr As String
        Dim r As Double, rsquare As Double
        Dim a As Double, d As Double			 'パラメータ関連
        Dim dx As Double, dy As Double
        Dim sxx As Double, syy As Double, sxy As Double, see As Double        '平方和など
        Dim sd_b0 As Double, sd_b1 As Double
        Dim t_a As Double, t_d As Double
        Dim tr As Double
        Dim eqstr As String, ploopstr As String, pointstr As String, flag180 As String
        Dim x_coord() As Double, y_coord() As Double

        EquationConst = Me.txtConstant.Value()
        PolynomialOrder = CInt2(Me.txtOrder.Value())
        ' The loop exits with EquationIndex at the checked option.
        For EquationIndex = 0 To 15
            If Me(EquationIndex).Checked Then Exit For
        Next

        Select Case EquationIndex
            Case 8
                ' A polynomial of order m has m + 1 coefficients, so the order must be below the
                ' number of points. Three points allow order 2 at most. The message says the order
                ' must be smaller than the data count.
                If PolynomialOrder >= cn Then
                    If Not bSkipError Then GMsgBox("次数はデータ数よりも小さくなければなりません。", MsgBoxStyle.Information, "", Nothing, 0)
                    bErrorOccurred = True
                    Return True
                End If
                Call Polynomial(PolynomialOrder)
                Return False
            Case 9
                ' Same bound as option 8, checked before PolynomialC builds its m-by-m system.
                If PolynomialOrder >= cn Then
                    If Not bSkipError Then GMsgBox("次数は(データ数－1)よりも小さくなければなりません。", MsgBoxStyle.Information, "", Nothing, 0)
                    bErrorOccurred = True
                    Return True
                End If
                Call PolynomialC(PolynomialOrder, EquationConst)
                Return False
            Case 14
                ' Major-axis and orthogonal fits use the raw data and write their own output, so
                ' they skip the transformation and formatting below.
                Call MajorAxis()
                Return False
            Case 15
                Call TotalLeastSquares()
                Return False
        End Select
        ' Transformed copies of the data are built so that every remaining model becomes a
        ' straight-line fit. With all x negative, x_sign is -1, so x = -4 becomes log(4).
        ReDim x_coord(cn - 1)
        ReDim y_coord(cn - 1)
        Select Case EquationIndex
            Case 2, 3
                For i = 0 To cn - 1
                    x_coord(i) = Math.Log(x_sign * cx(i))
                    y_coord(i) = cy(i)
                Next i
            Case 4, 5
                For i = 0 To cn - 1
                    x_coord(i) = cx(i)
                    y_coord(i) = Math.Log(y_sign * cy(i))
                Next i
            Case 6, 7
                For i = 0 To cn - 1
                    x_coord(i) = Math.Log(x_sign * cx(i))
                    y_coord(i) = Math.Log(y_sign * cy(i))
                Next i
            Case 10, 11
                For i = 0 To cn - 1
                    x_coord(i) = Math.Log10(x_sign * cx(i))
                    y_coord(i) = cy(i)
                Next i
            Case 12, 13
                For i = 0 To cn - 1
                    x_coord(i) = cx(i)
                    y_coord(i) = Math.Log10(y_sign * cy(i))
                Next i
            Case Else '0,1
                For i = 0 To cn - 1
                    x_coord(i) = cx(i)
                    y_coord(i) = cy(i)
                Next i
        End Select

        ' Hex turns 1, 3, 5, 7, 11 and 13 into the single characters 1, 3, 5, 7, B and D, so this
        ' branch handles the fixed-constant models. Options 8, 9, 14 and 15 have already returned
        ' before this point.
        If InStr("1357BD", Hex(EquationIndex)) > 0 Then
            Dim R2First As Double
            Dim y_logconst As Double
            ' Options 5, 7 and 13 fit log(y), so C must be moved into the same log space: log10
            ' for 13 and the natural log for 5 and 7. Options 1, 3 and 11 use C unchanged.
            If InStr("57D", Hex(EquationIndex)) > 0 Then
                ' The log of y_sign * C needs C to have the same sign as the data. A zero C has
                ' sign 0 and is rejected too. The message asks for C to be positive or negative to
                ' match.
                If Math.Sign(EquationConst) <> y_sign Then
                    If Not bSkipError Then GMsgBox("現在のデータに対してこの関数を近似するには、定数Cが" & IIf(y_sign > 0, "正", "負") & "でなければなりません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    bErrorOccurred = True
                    Return True
                End If
                If Hex(EquationIndex) = "D" Then
                    y_logconst = Math.Log10(y_sign * EquationConst)
                Else
                    y_logconst = Math.Log(y_sign * EquationConst)
                End If
            Else
                y_logconst = EquationConst
            End If
            ' The first pass gathers the raw sums Σxy and Σx², which the fixed-intercept slope
            ' needs, together with Σy and Σx.
            For i = 0 To cn - 1
                sxy = sxy + x_coord(i) * y_coord(i)
                sxx = sxx + x_coord(i) * x_coord(i)
                a0 = a0 + y_coord(i)
                a1 = a1 + x_coord(i)
            Next i
            ' Minimising Σ(y - a x - C)² gives a = (Σxy - C Σx) / Σx². Example: points (1,3) and
            ' (2,5) with C = 1 give (13 - 1·3) / 5 = 2, so y = 2x + 1.
            a = (sxy - y_logconst * a1) / sxx
            a1 = a1 / cn
            a0 = a0 / cn
            ' From here a1 and a0 hold the means, and the sums are rebuilt as centred sums for the
            ' standard errors and the statistics.
            R2First = 0 : see = 0 : sxx = 0 : syy = 0 : sxy = 0
            For i = 0 To cn - 1
                dx = x_coord(i) - a1
                dy = y_coord(i) - a0
                sxx = sxx + dx * dx
                syy = syy + dy * dy
                sxy = sxy + dx * dy
                ' R2First is the total sum of squares of the transformed y about its mean, and see
                ' is the residual sum against the forced line. The result 1 - see / R2First falls
                ' below 0 when the forced line fits worse than the mean.
                R2First = R2First + (y_coord(i) - a0) ^ 2
                see = see + (y_coord(i) - (a * x_coord(i) + y_logconst)) ^ 2
            Next i
            rsquare = 1 - see / R2First
        Else
            ' Free-intercept models use ordinary regression on the transformed data: means first,
            ' then centred sums.
            For i = 0 To cn - 1
                a1 = a1 + x_coord(i) : a0 = a0 + y_coord(i)
            Next i
            a1 = a1 / cn : a0 = a0 / cn
            For i = 0 To cn - 1
                dx = x_coord(i) - a1
                dy = y_coord(i) - a0
                sxx = sxx + dx * dx
                syy = syy + dy * dy
                sxy = sxy + dx * dy
            Next i
            ' Example: points (0,1), (1,3) and (2,5) have means 1 and 3, sxx = 2 and sxy = 4. That
            ' gives slope 2 and intercept 1, and r = 4 / (√2·√8) = 1.
            a = sxy / sxx	   '傾き a
            d = a0 - a * a1   ' y 切片 d
            r = sxy / Math.Sqrt(sxx) / Math.Sqrt(syy)
            see = 0
            For i = 0 To cn - 1
                see = see + (y_coord(i) - (a * x_coord(i) + d)) ^ 2
            Next i
        End If

        ' The standard errors use n - 2 degrees of freedom, so with two or fewer points they, and
        ' the t values, stay 0. A zero error leaves its t at 0 rather than dividing.
        If cn > 2 Then
            sd_b1 = Math.Sqrt(see / (cn - 2) / sxx)	'傾きの標準誤差 sd_b1
            sd_b0 = Math.Sqrt(see / (cn - 2) * (1 / cn + a1 * a1 / sxx))	'切片の標準誤差 sd_b0
            If sd_b1 <> 0 Then
                t_a = a / sd_b1
            End If
            If sd_b0 <> 0 Then
                t_d = d / sd_b0
            End If
        End If

        ' flag180 is "-" when every x is negative, so the shown formulas read log(-x), which
        ' matches the fit on log(x_sign·x). Otherwise it adds nothing to the text.
        If x_sign < 0 Then flag180 = "-"
        '近似グラフ関数・パラメータ作成
        Select Case EquationIndex
            Case 0 '直線 y = a x + d
                If pubSepEquParam Then
                    eqstr = "y = a*x + b"
                    ploopstr = "{a=" & CStr(CSng(a)) & ": b=" & CStr(CSng(d)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(a)) & "*x " & plusminus(d)
                End If
                apostr = "y = a x + b"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "b = " & CStr(CSng(d))
                pointstr = "2"
            Case 1 '直線 y = a x + c: 定数固定
                If pubSepEquParam Then
                    eqstr = "y = a*x + C"
                    ploopstr = "{a=" & CStr(CSng(a)) & ": C=" & CStr(CSng(EquationConst)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(a)) & "*x " & plusminus(EquationConst)
                End If
                apostr = "y = a x + C"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "C = " & CStr(CSng(EquationConst))
                pointstr = "2"
            Case 2 '対数 y = a log(flag180x) + d
                If pubSepEquParam Then
                    eqstr = "y = a*log(" & flag180 & "x) + b"
                    ploopstr = "{a=" & CStr(CSng(a)) & ": b=" & CStr(CSng(d)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(a)) & "*log(" & flag180 & "x) " & plusminus(d)
                End If
                apostr = "y = a log(" & flag180 & "x) + b"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "b = " & CStr(CSng(d))
                pointstr = "200"
            Case 3 '対数 y = a log(flag180x) + c: 定数固定
                If pubSepEquParam Then
                    eqstr = "y = a*log(" & flag180 & "x) + C"
                    ploopstr = "{a=" & CStr(CSng(a)) & ": C=" & CStr(CSng(EquationConst)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(a)) & "*log(" & flag180 & "x) " & plusminus(EquationConst)
                End If
                apostr = "y = a log(" & flag180 & "x) + C"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "C = " & CStr(CSng(EquationConst))
                pointstr = "200"
            Case 4 '指数 y = b exp(a x)
                If pubSepEquParam Then
                    eqstr = "y = b*exp(a*x)"
                    ' The fit was log(y_sign·y) = a x + d, so b = y_sign·e^d restores the sign.
                    ' Example: all y negative with d = 0 gives b = -1.
                    ploopstr = "{a=" & CStr(CSng(a)) & ": b=" & CStr(CSng(y_sign * Math.Exp(d))) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(y_sign * Math.Exp(d))) & "*exp(" & CStr(CSng(a)) & "*x)"
                End If
                apostr = "y = b exp(a x)" & vbCrLf & "log(y) = a x + log(b)"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "b = " & CStr(CSng(y_sign * Math.Exp(d)))
                pointstr = "200"
            Case 5 '指数 y = c exp(a x): 定数固定
                If pubSepEquParam Then
                    eqstr = "y = C*exp(a*x)"
                    ploopstr = "{a=" & CStr(CSng(a)) & ": C=" & CStr(CSng(EquationConst)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(EquationConst)) & "*exp(" & CStr(CSng(a)) & "*x)"
                End If
                apostr = "y = C exp(a x)" & vbCrLf & "log(y) = a x + log(C)"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "C = " & CStr(CSng(EquationConst))
                pointstr = "200"
            Case 6 '累乗 y = b x^a
                If x_sign > 0 Then
                    If pubSepEquParam Then
                        eqstr = "y = b*x^a"
                        ploopstr = "{a=" & CStr(CSng(a)) & ": b=" & CStr(CSng(y_sign * Math.Exp(d))) & "}"
                    Else
                        ' par_negative puts parentheses around a negative exponent, so the text
                        ' reads x^(-1.5) rather than x^-1.5.
                        eqstr = "y = " & CStr(CSng(y_sign * Math.Exp(d))) & "*x^" & par_negative(a)
                    End If
                    apostr = "y = b x^a" & vbCrLf & "log(y) = a log(x) + log(b)" & vbCrLf & "log10(y) = a log10(x) + log10(b)"
                    abstr = "a = " & CStr(CSng(a)) & vbCrLf & "b = " & CStr(CSng(y_sign * Math.Exp(d)))
                Else
                    ' With every x negative the power law is written in terms of (-x), the
                    ' quantity whose log was actually fitted.
                    If pubSepEquParam Then
                        eqstr = "y = b*(-x)^a"
                        ploopstr = "{a=" & CStr(CSng(a)) & ": b=" & CStr(CSng(y_sign * Math.Exp(d))) & "}"
                    Else
                        eqstr = "y = " & CStr(CSng(y_sign * Math.Exp(d))) & "*(-x)^" & par_negative(a)
                    End If
                    apostr = "y = b (-x)^a" & vbCrLf & "log(y) = a log(-x) + log(b)" & vbCrLf & "log10(y) = a log10(-x) + log10(b)"
                    abstr = "a = " & CStr(CSng(a)) & vbCrLf & "b = " & CStr(CSng(y_sign * Math.Exp(d)))
                End If
                pointstr = "200"
            Case 7 '累乗 y = c x^a: 定数固定
                If x_sign > 0 Then
                    If pubSepEquParam Then
                        eqstr = "y = C*x^a"
                        ploopstr = "{a=" & CStr(CSng(a)) & ": C=" & CStr(CSng(EquationConst)) & "}"
                    Else
                        eqstr = "y = " & CStr(CSng(EquationConst)) & "*x^" & par_negative(a)
                    End If
                    apostr = "y = C x^a" & vbCrLf & "log(y) = a log(x) + log(C)" & vbCrLf & "log10(y) = a log10(x) + log10(C)"
                    abstr = "a = " & CStr(CSng(a)) & vbCrLf & "C = " & CStr(CSng(EquationConst))
                Else
                    If pubSepEquParam Then
                        eqstr = "y = C*(-x)^a"
                        ploopstr = "{a=" & CStr(CSng(a)) & ": C=" & CStr(CSng(EquationConst)) & "}"
                    Else
                        eqstr = "y = " & CStr(CSng(EquationConst)) & "*(-x)^" & par_negative(a)
                    End If
                    apostr = "y = C (-x)^a" & vbCrLf & "log(y) = a log(-x) + log(C)" & vbCrLf & "log10(y) = a log10(-x) + log10(C)"
                    abstr = "a = " & CStr(CSng(a)) & vbCrLf & "C = " & CStr(CSng(EquationConst))
                End If
                pointstr = "200"
            Case 10 '対数 y = a log10(flag180x) + d
                If pubSepEquParam Then
                    eqstr = "y = a*log10(" & flag180 & "x) + b"
                    ploopstr = "{a=" & CStr(CSng(a)) & ": b=" & CStr(CSng(d)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(a)) & "*log10(" & flag180 & "x) " & plusminus(d)
                End If
                apostr = "y = a log10(" & flag180 & "x) + b"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "b = " & CStr(CSng(d))
                pointstr = "200"
            Case 11 '対数 y = a log10(flag180x) + c: 定数固定
                If pubSepEquParam Then
                    eqstr = "y = a*log10(" & flag180 & "x) + C"
                    ploopstr = "{a=" & CStr(CSng(a)) & ": C=" & CStr(CSng(EquationConst)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(a)) & "*log10(" & flag180 & "x) " & plusminus(EquationConst)
                End If
                apostr = "y = a log10(" & flag180 & "x) + C"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "C = " & CStr(CSng(EquationConst))
                pointstr = "200"
            Case 12 '指数 y = b 10^(a x)
                If pubSepEquParam Then
                    eqstr = "y = b*10^(a*x)"
                    ' The base-10 exponential undoes log10 in the same way: b = y_sign·10^d.
                    ' Example: d = 1 with positive data gives b = 10.
                    ploopstr = "{a=" & CStr(CSng(a)) & ": b=" & CStr(CSng(y_sign * 10 ^ d)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(y_sign * 10 ^ d)) & "*10^(" & CStr(CSng(a)) & "*x)"
                End If
                apostr = "y = b 10^(a x)" & vbCrLf & "log10(y) = a x + log10(b)"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "b = " & CStr(CSng(y_sign * 10 ^ d))
                pointstr = "200"
            Case 13 '指数 y = c 10^(a x): 定数固定
                If pubSepEquParam Then
                    eqstr = "y = C*10^(a*x)"
                    ploopstr = "{a=" & CStr(CSng(a)) & ": C=" & CStr(CSng(EquationConst)) & "}"
                Else
                    eqstr = "y = " & CStr(CSng(EquationConst)) & "*10^(" & CStr(CSng(a)) & "*x)"
                End If
                apostr = "y = C 10^(a x)" & vbCrLf & "log10(y) = a x + log10(C)"
                abstr = "a = " & CStr(CSng(a)) & vbCrLf & "C = " & CStr(CSng(EquationConst))
                pointstr = "200"
        End Select

        ' The free-intercept models 0, 2, 4, 6, 10 and 12 report r and r², and the full statistics
        ' block when n > 2 and |r| < 1. The fixed-constant models report only their rsquare,
        ' followed by frmFunc2's RSquareHelp text.
        If InStr("0246AC", Hex(EquationIndex)) > 0 Then
            abstr = abstr & vbCrLf & "r = " & CStr(CSng(r)) & vbCrLf & "r2 = " & CStr(CSng(r * r))
            If (cn > 2) Then
                ' At |r| = 1 the term 1 - r² is zero and tr would be infinite, so perfect fits
                ' skip the test block. Example: r = 0.5 with n = 6 gives tr = 0.5 / √(0.75/4) ≈
                ' 1.155.
                If Math.Abs(r) < 1 Then
                    'r-test
                    tr = r / Math.Sqrt((1 - r * r) / (cn - 2))
                    ' Each p value is an evaluated expression that doubles p_t for |t|
                    ' with cn−2 degrees of freedom.
                    abstr = abstr & vbCrLf & "p = " & CStr(CSng(Eval("tr=" & CStr(Math.Abs(tr)) & ":2*p_t(tr," & cn - 2 & ")").Real)) & vbCrLf & vbCrLf & "n = " & CStr(CSng(cn)) & vbCrLf & "s2 = " & CStr(CSng(see / (cn - 2))) & vbCrLf & "slope = " & CStr(CSng(a)) & vbCrLf & "error of slope = " & CStr(CSng(sd_b1)) & vbCrLf & "p of slope = " & CStr(CSng(Eval("tr=" & CStr(Math.Abs(t_a)) & ":2*p_t(tr," & cn - 2 & ")").Real)) & vbCrLf & "intercept = " & CStr(CSng(d)) & vbCrLf & "error of intercept = " & CStr(CSng(sd_b0)) & vbCrLf & "p of intercept = " & CStr(CSng(Eval("tr=" & CStr(Math.Abs(t_d)) & ":2*p_t(tr," & cn - 2 & ")").Real)) & vbCrLf & "mean(x) = " & CStr(CSng(a1)) & vbCrLf & "mean(y) = " & CStr(CSng(a0)) & vbCrLf & "Sxx = " & CStr(CSng(sxx)) & vbCrLf & "Syy = " & CStr(CSng(syy)) & vbCrLf & "Sxy = " & CStr(CSng(sxy))
                End If
            End If
            ' rSq is kept so that cmdScan can rank this model against the others.
            rSq = r * r
        Else
            abstr = abstr & vbCrLf & "r2 = " & CStr(CSng(rsquare)) & vbCrLf & My.Forms.frmFunc2.RSquareHelp()
            rSq = rsquare
        End If

        ' The same text goes to both forms. The frmFunc2 equation and loop fields are what
        ' cmdSample reads back to draw the curve.
        txtComment.Text = apostr & vbCrLf & abstr
        With My.Forms.frmFunc2
            .txtXFunc.Text = eqstr
            .txtPoints.Text = pointstr
            .txtLoop.Text = ploopstr
            .txtMin.Text = CStr(cxmin)
            .txtMax.Text = CStr(cxmax)
            .txtComment.Text = "【最小二乗】" & vbCrLf & apostr & vbCrLf & abstr
        End With
        ' Leaving before the handler keeps DoFit at its default return value of False.
        Exit Function
ErrHandler:
        ' A failed fit clears the equation and comments, so cmdSample cannot draw an equation left
        ' over from an earlier fit. The function returns True only when an error number is set.
        With My.Forms.frmFunc2
            .txtXFunc.Text = ""
            .txtLoop.Text = ""
            .txtComment.Text = ""
        End With
        txtComment.Text = ""
        DoFit = (Err.Number <> 0)
        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Function

    ''' <summary>
    ''' Builds the help sentence for the checked option, stores it in HelpText and repaints
    ''' PictureBox1. The SUB and SUP tags inside the sentences are part of the text handed to the
    ''' renderer.
    ''' </summary>
    Private Sub UpdateHelp()
        Dim i As Integer
        Dim s As String
        For i = 0 To 15
            If Me(i).Checked Then Exit For
        Next
        Select Case i
            Case 0 '1次関数
                s = "y = a*x + b"
            Case 1 '1次関数-定数固定
                s = "y = a*x + C"
            Case 2 'log 片対数
                s = "log(x) = X として、y = a*X + b"
            Case 3 'log 片対数-定数固定
                s = "log(x) = X として、y = a*X + C"
            Case 4 '指数
                s = "log(y) = a*x + log(b) になるので、log(y) = Y、log(b) = B として、Y = a*x + B"
            Case 5 '指数-定数固定
                s = "log(y) = a*x + log(C) になるので、log(y) = Y として、Y = a*x + log(C)"
            Case 6 '累乗 y = b*x^a
                s = "log(y) = a*log(x) + log(b) になるので、log(y) = Y、log(x) = X、log(b) = B として、Y = a*X + B"
            Case 7 '累乗 y = c*x^a
                s = "log(y) = a*log(x) + log(C) になるので、log(y) = Y、log(x) = X として、Y = a*X + log(C)"
            Case 8 '多項式近似
                s = "y = a<SUB>0</SUB> + a<SUB>1</SUB>*x + a<SUB>2</SUB>*x<SUP>2</SUP> + ... + a<SUB>N</SUB>*x<SUP>N</SUP> の最小二乗近似を行います。"
            Case 9 '定数付き多項式近似
                s = "y = C + a<SUB>1</SUB>*x + a<SUB>2</SUB>*x<SUP>2</SUP> + ... + a<SUB>N</SUB>*x<SUP>N</SUP> + ..."
            Case 10 '常用対数
                s = "log<SUB>10</SUB>(x) = X として、y = a*X + b"
            Case 11 '常用対数-定数固定
                s = "log<SUB>10</SUB>(x) = X として、y = a*X + C"
            Case 12 '指数-底10
                s = "log<SUB>10</SUB>(y) = a*x + log<SUB>10</SUB>(b) になるので、log<SUB>10</SUB>(y) = Y、log<SUB>10</SUB>(b) = B として、Y = a*x + B"
            Case 13 '指数-底10-定数固定
                s = "log<SUB>10</SUB>(y) = a*x + log<SUB>10</SUB>(C) になるので、log<SUB>10</SUB>(y) = Y として、Y = a*x + log<SUB>10</SUB>(C)"
            Case 14 '主軸回帰
                ' Options 14 and 15 have complete sentences of their own, so they return before
                ' the shared suffix is added.
                HelpText = "XとYの標準偏差の比から傾きを求め、次にXとYの平均を通るようにy切片を求めます。"
                Me.PictureBox1.Refresh()
                Exit Sub
            Case 15 '全最小二乗回帰
                HelpText = "各データ点から近似直線に下した垂線の長さの二乗和が最小になるように直線を求めます。"
                Me.PictureBox1.Refresh()
                Exit Sub
        End Select
        ' Odd options, including 9, get the "least-squares fit with C constant" suffix, and even
        ' options other than 8 get "linear regression". The sentence for option 8 is already
        ' complete.
        If i <> 8 Then
            If (i And 1) > 0 Then
                s = s & " の最小二乗近似を行います（Cは定数）。 "
            Else
                s = s & " の直線回帰を行います。 "
            End If
        End If
        HelpText = s
        Me.PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Builds the normal equations RMat(i,j) = Σx^(i+j) and YMat(i) = Σy·x^i for i and j from 0 to
    ''' m. It solves them by Gaussian elimination with partial pivoting and back substitution,
    ''' leaving coefficient a_i in YMat(i).
    ''' </summary>
    Private Sub Polynomial(m As Integer)
        Dim RMat(m, m), YMat(m) As Double
        Dim s As String, nt As String, rpta As String
        Dim i As Integer, j As Integer, k As Integer, i0 As Integer
        Dim ymax As Double

        For i = 0 To m
            For j = 0 To m
                k = i + j
                For i0 = 0 To cn - 1
                    ' In VB, 0 ^ 0 is 1, so a point at x = 0 still counts in Σx^0 = n.
                    RMat(i, j) = RMat(i, j) + cx(i0) ^ k
                Next i0
            Next j
            For i0 = 0 To cn - 1
                YMat(i) = YMat(i) + cy(i0) * cx(i0) ^ i
            Next i0
        Next i

        'Gauss
        For i = 0 To m
            ' The pivot is the row from i downward with the largest |RMat(k,i)|. Swapping it into
            ' row i, in both the matrix and the right-hand side, limits round-off.
            ymax = 0
            j = i
            For k = i To m
                If Math.Abs(RMat(k, i)) > ymax Then
                    ymax = Math.Abs(RMat(k, i))
                    j = k
                End If
            Next k
            If j <> i Then
                For k = 0 To m
                    Call DSwap(RMat(i, k), RMat(j, k))
                Next k
                Call DSwap(YMat(i), YMat(j))
            End If
            ' Row i is divided by its pivot. The diagonal cell itself is left as it is, because
            ' only cells to its right are read afterwards. The rows below then have column i
            ' eliminated.
            For k = i + 1 To m
                RMat(i, k) = RMat(i, k) / RMat(i, i)
            Next k
            YMat(i) = YMat(i) / RMat(i, i)
            For i0 = i + 1 To m
                For j = i + 1 To m
                    RMat(i0, j) = RMat(i0, j) - RMat(i, j) * RMat(i0, i)
                Next j
                YMat(i0) = YMat(i0) - YMat(i) * RMat(i0, i)
            Next i0
        Next i
        ' Back substitution. Example with m = 1 and points (0,1), (1,3) and (2,5): RMat
        ' [[3,3],[3,5]] and YMat [9,13] reduce to a0 + a1 = 3 and 2·a1 = 4, so a1 = 2 and a0 = 1.
        For i = m To 0 Step -1
            For j = i + 1 To m
                YMat(i) = YMat(i) - RMat(i, j) * YMat(j)
            Next j
        Next i
        ' Builds either symbolic text with a braced parameter list, or text with the values
        ' written inline through plusminus.
        If pubSepEquParam Then
            s = "y = a0"
            nt = "{a0=" & CStr(CSng(YMat(0)))
            For i = 1 To m
                If i = 1 Then
                    s = s & " + a1*x"
                Else
                    s = s & " + a" & CStr(i) & "*x^" & CStr(i)
                End If
                nt = nt & ": a" & CStr(i) & "=" & CStr(CSng(YMat(i)))
            Next i
            nt = nt & "}"
        Else
            s = "y = " & CStr(CSng(YMat(0)))
            For i = 1 To m
                If i = 1 Then
                    s = s & " " & plusminus(YMat(i)) & "*x"
                Else
                    s = s & " " & plusminus(YMat(i)) & "*x^" & CStr(i)
                End If
            Next i
        End If
        rpta = "【最小二乗】" & vbCrLf & "y = a0 + a1 x + a2 x^2 + a3 x^3 + ..." & vbCrLf & "a0 = " & CStr(CSng(YMat(0)))
        For i = 1 To m
            rpta = rpta & vbCrLf & "a" & CStr(i) & " = " & CStr(CSng(YMat(i)))
        Next i

        ' The equation, loop and range fields are filled before RSquare is called on frmFunc2.
        With frmFunc2
            .txtMin.Text = CStr(cxmin)
            .txtMax.Text = CStr(cxmax)
            .txtPoints.Text = "200"
            .txtXFunc.Text = s
            .txtLoop.Text = nt
            rSq = .RSquare()
            .txtComment.Text = rpta & vbCrLf & "r2 = " & CStr(CSng(rSq)) & vbCrLf & .RSquareHelp()
            txtComment.Text = .txtComment.Text
        End With
    End Sub

    ''' <summary>
    ''' Fits with a fixed constant C and solves only for a1 to am: RMat(i-1,j-1) = Σx^(i+j) and
    ''' YMat(i-1) = Σ(y - C)·x^i. The slots are zero-based, so coefficient a_k ends up in YMat(k -
    ''' 1).
    ''' </summary>
    Private Sub PolynomialC(ByVal m As Integer, ByVal constC As Double)
        Dim RMat(m - 1, m - 1), YMat(m - 1) As Double
        Dim s As String, nt As String, rpta As String
        Dim i As Integer, j As Integer, k As Integer, i0 As Integer
        Dim ymax As Double

        For i = 1 To m
            For j = 1 To m
                k = i + j
                For i0 = 0 To cn - 1
                    RMat(i - 1, j - 1) = RMat(i - 1, j - 1) + cx(i0) ^ k
                Next i0
            Next j
            For i0 = 0 To cn - 1
                YMat(i - 1) = YMat(i - 1) + (cy(i0) - constC) * cx(i0) ^ i
            Next i0
        Next i

        'Gauss
        m = m - 1
        ' m has just been lowered by one so that it is the last array index. The elimination then
        ' matches Polynomial's.
        For i = 0 To m
            ymax = 0
            j = i
            For k = i To m
                If Math.Abs(RMat(k, i)) > ymax Then
                    ymax = Math.Abs(RMat(k, i))
                    j = k
                End If
            Next k
            If j <> i Then
                For k = 0 To m
                    Call DSwap(RMat(i, k), RMat(j, k))
                Next k
                Call DSwap(YMat(i), YMat(j))
            End If
            For k = i + 1 To m
                RMat(i, k) = RMat(i, k) / RMat(i, i)
            Next k
            YMat(i) = YMat(i) / RMat(i, i)
            For i0 = i + 1 To m
                For j = i + 1 To m
                    RMat(i0, j) = RMat(i0, j) - RMat(i, j) * RMat(i0, i)
                Next j
                YMat(i0) = YMat(i0) - YMat(i) * RMat(i0, i)
            Next i0
        Next i
        For i = m To 0 Step -1
            For j = i + 1 To m
                YMat(i) = YMat(i) - RMat(i, j) * YMat(j)
            Next j
        Next i
        If pubSepEquParam Then
            s = "y = C"
            nt = "{C=" & CStr(CSng(constC))
            ' Array index i holds coefficient a(i+1), so both the labels and the powers are
            ' shifted up by one.
            For i = 0 To m
                If i = 0 Then
                    s = s & " + a1*x"
                Else
                    s = s & " + a" & CStr(i + 1) & "*x^" & CStr(i + 1)
                End If
                nt = nt & ": a" & CStr(i + 1) & "=" & CStr(CSng(YMat(i)))
            Next i
            nt = nt & "}"
        Else
            s = "y = " & CStr(CSng(constC))
            For i = 0 To m
                If i = 0 Then
                    s = s & " " & plusminus(YMat(i)) & "*x"
                Else
                    s = s & " " & plusminus(YMat(i)) & "*x^" & CStr(i + 1)
                End If
            Next i
        End If
        rpta = "【最小二乗】" & vbCrLf & "y = C + a1 x + a2 x^2 + a3 x^3 + ..." & vbCrLf & "C = " & CStr(CSng(constC))
        For i = 0 To m
            rpta = rpta & vbCrLf & "a" & CStr(i + 1) & " = " & CStr(CSng(YMat(i)))
        Next i

        With frmFunc2
            .txtMin.Text = CStr(CSng(cxmin))
            .txtMax.Text = CStr(CSng(cxmax))
            .txtPoints.Text = "200"
            .txtXFunc.Text = s
            .txtLoop.Text = nt
            rSq = .RSquare()
            .txtComment.Text = rpta & vbCrLf & "r2 = " & CStr(CSng(rSq)) & vbCrLf & .RSquareHelp()
            txtComment.Text = .txtComment.Text
        End With
    End Sub

    ''' <summary>
    ''' Formats a term with its sign separated. For example, -2.5 becomes "- 2.5" and 0 becomes "+
    ''' 0".
    ''' </summary>
    Private Function plusminus(ByVal v As Double) As String
        If v >= 0 Then
            plusminus = "+ " & CStr(CSng(v))
        Else
            plusminus = "- " & CStr(CSng(-v))
        End If
    End Function

    ''' <summary>
    ''' For example, -1.5 becomes "(-1.5)", while 2 stays "2".
    ''' </summary>
    Private Function par_negative(ByVal v As Double) As String
        If v >= 0 Then
            par_negative = CStr(CSng(v))
        Else
            par_negative = "(" & CStr(CSng(v)) & ")"
        End If
    End Function

    '-------------------------------------------------------------------------
    '関数選択コントロールアレイ
    '-------------------------------------------------------------------------
    Default Public ReadOnly Property optEquation(ByVal Index As Integer) As RadioButton
        Get
            ' As the default property, Me(i) looks up the control named optEquation_ followed by
            ' the index inside GroupBox1.
            Return CType(Me.GroupBox1.Controls("optEquation_" & CStr(Index)), RadioButton)
        End Get
    End Property

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "leastsquare", "")
    End Sub

    '-------------------------------------------------------------------------
    ' データの最大・最小取得
    '-------------------------------------------------------------------------
    Private Sub cmdMinMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMinMax.Click
        Dim i As Integer
        ' The sentinels are replaced by the first point. With no data, the boxes receive the
        ' sentinel values themselves.
        Dim xmin As Single = 1.0E+33F, xmax As Single = -1.0E+33F
        Dim ymity As Single = 1.0E+33F, ymxty As Single = -1.0E+33F
        Dim str As String, bChange As Boolean

        For i = 0 To cn - 1
            If cx(i) < xmin Then xmin = CSng(cx(i))
            If cx(i) > xmax Then xmax = CSng(cx(i))
            If cy(i) < ymity Then ymity = CSng(cy(i))
            If cy(i) > ymxty Then ymxty = CSng(cy(i))
        Next i

        ' The new values are compared with the current text, and the cached preview is thrown away
        ' only when a range actually changes.
        str = CStr(xmin)
        If txtMinX.Text <> str Then bChange = True
        str = CStr(xmax)
        If txtMaxX.Text <> str Then bChange = True
        str = CStr(ymity)
        If txtMinY.Text <> str Then bChange = True
        str = CStr(ymxty)
        If txtMaxY.Text <> str Then bChange = True
        If bChange Then
            If Not (bmpSample Is Nothing) Then bmpSample.Dispose()
            bmpSample = Nothing
            Me.picSample.Refresh()
        End If
        txtMinX.Text = CStr(xmin)
        txtMaxX.Text = CStr(xmax)
        txtMinY.Text = CStr(ymity)
        txtMaxY.Text = CStr(ymxty)
    End Sub

    Private Sub cmdSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSample.Click
        ' Checks the axis ranges, runs DoFit, and draws either the data points alone (when the fit
        ' fails) or the fitted curve plus the points into bmpSample.
        On Error GoTo ErrorHandler
        Dim xmin As Double, xmax As Double, ymity As Double, ymxty As Double
        Dim xstr As String, ystr As String
        Dim x As Double, y As Double, dx As Double
        Dim XLog As Boolean, YLog As Boolean
        Dim EquationType As Integer
        Dim mVx As Integer, mVy As Integer, m9V As Integer
        Dim xpoint As Double, ypoint As Double
        Dim bFirstTime As Boolean
        Dim newx As Double, newy As Double
        Dim g2 As Graphics = Nothing

        txtComment.Text = ""
        For EquationType = 0 To 15
            If Me(EquationType).Checked Then Exit For
        Next
        mVx = InStr("2367AB", Hex(EquationType))
        mVy = InStr("4567CD", Hex(EquationType))
        m9V = InStr("89", Hex(EquationType))
        ' The axis bounds are taken from the text boxes through Eval.
        xmin = Eval(txtMinX.Text).Real
        xmax = Eval(txtMaxX.Text).Real
        ymity = Eval(txtMinY.Text).Real
        ymxty = Eval(txtMaxY.Text).Real
        XLog = chkLogX.Checked : YLog = chkLogY.Checked
        ' Equal bounds would divide by zero in the pixel mapping.
        If xmin = xmax Or ymity = ymxty Then
            If Not bSkipError Then GMsgBox("グラフの軸の設定が正しくありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            bErrorOccurred = True
            Exit Sub
        End If
        ' A log axis needs both bounds positive, because the mapping takes their logarithms.
        If XLog AndAlso (xmin <= 0 Or xmax <= 0) Then
            GMsgBox("X軸を対数にしたときは、X軸の範囲に0以下の値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            bErrorOccurred = True
            Exit Sub
        End If
        If YLog AndAlso (ymity <= 0 Or ymxty <= 0) Then
            GMsgBox("Y軸を対数にしたときは、Y軸の範囲に0以下の値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            bErrorOccurred = True
            Exit Sub
        End If

        Dim xx As Integer, yy As Integer, i As Integer
        xx = Me.picSample.ClientSize.Width : yy = Me.picSample.ClientSize.Height
        ' The bitmap is reused until something discards it, so its size is fixed when it is
        ' created.
        If bmpSample Is Nothing Then bmpSample = New Bitmap(xx, yy)
        Dim Result As Boolean
        ' Result True means the fit failed. The preview then shows only the data on white, and the
        ' run is marked as an error.
        Result = DoFit()
        If Result Then
            g2 = Graphics.FromImage(bmpSample)
            g2.Clear(Color.White)
            For i = 0 To cn - 1
                ' x maps to xx·(x - xmin)/(xmax - xmin), and y is flipped so that the maximum is
                ' at the top. Example: xx = 200 with x from 0 to 10 puts x = 5 at 100, and yy =
                ' 100 with y from 0 to 10 puts y = 8 at 20. The -3 centres a 6-pixel circle.
                g2.FillEllipse(System.Drawing.Brushes.Black, CInt2(xx * (cx(i) - xmin) / (xmax - xmin)) - 3, CInt2(yy * (cy(i) - ymxty) / (ymity - ymxty)) - 3, 6, 6)
                g2.DrawEllipse(System.Drawing.Pens.Black, CInt2(xx * (cx(i) - xmin) / (xmax - xmin)) - 3, CInt2(yy * (cy(i) - ymxty) / (ymity - ymxty)) - 3, 6, 6)
            Next i
            g2.Dispose()
            g2 = Nothing
            Me.picSample.Refresh()
            bErrorOccurred = True
            Exit Sub
        End If
        ' These are the strings DoFit just wrote: the equation, and the braced parameter list when
        ' parameters are kept separate.
        xstr = My.Forms.frmFunc2.txtXFunc.Text
        ystr = My.Forms.frmFunc2.txtLoop.Text

        Dim g As Graphics = Graphics.FromImage(bmpSample)
        g.Clear(Color.White)
        Dim LogPen As Pen = Pens.Red
        ' The curve pen is red unless chkAOColor is checked and MfActive exists. In that case a
        ' new pen is built from its OLE colour and released in the handler below.
        If Me.chkAOColor.Checked AndAlso MfActive IsNot Nothing Then LogPen = New Pen(ColorTranslator.FromOle(MfActive.LineColor))
        VarClear()
        ' The braces are stripped from "{a=..: b=..}" and the rest is evaluated to define the
        ' parameter variables before the equation is evaluated. The list is empty when the values
        ' are written inline.
        If Len(ystr) > 0 Then Call Eval(Mid(ystr, 2, Len(ystr) - 2))
        ' 100 steps across the axis range give about 101 samples, depending on floating-point
        ' accumulation.
        dx = (xmax - xmin) / 100
        If XLog And YLog Then
            ' For each sample, X is set, the equation is evaluated and Y is read back. bFirstTime
            ' turns True after the first stored point, so the first point draws no segment. A
            ' skipped non-positive sample is bridged from the previous stored point.
            For x = xmin To xmax Step dx
                If x > 0 Then
                    NumSet("X", x)
                    Call Eval(xstr)
                    y = NumGet("Y")
                    If y > 0 Then
                        newx = xx * (Math.Log(x) - Math.Log(xmin)) / (Math.Log(xmax) - Math.Log(xmin))
                        newy = yy * (Math.Log(y) - Math.Log(ymxty)) / (Math.Log(ymity) - Math.Log(ymxty))
                        If bFirstTime Then g.DrawLine(LogPen, CSng(xpoint), CSng(ypoint), CSng(newx), CSng(newy))
                        xpoint = newx
                        ypoint = newy
                        bFirstTime = True
                    End If
                End If
            Next x
            ' Points with a non-positive coordinate cannot be placed on log axes, so they are left
            ' out.
            For i = 0 To cn - 1
                If cx(i) > 0 And cy(i) > 0 Then
                    g.FillEllipse(System.Drawing.Brushes.Black, CInt2(xx * (Math.Log(cx(i)) - Math.Log(xmin)) / (Math.Log(xmax) - Math.Log(xmin))) - 3, CInt2(yy * (Math.Log(cy(i)) - Math.Log(ymxty)) / (Math.Log(ymity) - Math.Log(ymxty))) - 3, 6, 6)
                    g.DrawEllipse(System.Drawing.Pens.Black, CInt2(xx * (Math.Log(cx(i)) - Math.Log(xmin)) / (Math.Log(xmax) - Math.Log(xmin))) - 3, CInt2(yy * (Math.Log(cy(i)) - Math.Log(ymxty)) / (Math.Log(ymity) - Math.Log(ymxty))) - 3, 6, 6)
                End If
            Next i
        ElseIf XLog Then
            For x = xmin To xmax Step dx
                If x > 0 Then
                    NumSet("X", x)
                    Call Eval(xstr)
                    y = NumGet("Y")
                    newx = xx * (Math.Log(x) - Math.Log(xmin)) / (Math.Log(xmax) - Math.Log(xmin))
                    newy = yy * (y - ymxty) / (ymity - ymxty)
                    If bFirstTime Then g.DrawLine(LogPen, CSng(xpoint), CSng(ypoint), CSng(newx), CSng(newy))
                    xpoint = newx
                    ypoint = newy
                    bFirstTime = True
                End If
            Next x
            For i = 0 To cn - 1
                If cx(i) > 0 Then
                    g.FillEllipse(System.Drawing.Brushes.Black, CInt2(xx * (Math.Log(cx(i)) - Math.Log(xmin)) / (Math.Log(xmax) - Math.Log(xmin))) - 3, CInt2(yy * (cy(i) - ymxty) / (ymity - ymxty)) - 3, 6, 6)
                    g.DrawEllipse(System.Drawing.Pens.Black, CInt2(xx * (Math.Log(cx(i)) - Math.Log(xmin)) / (Math.Log(xmax) - Math.Log(xmin))) - 3, CInt2(yy * (cy(i) - ymxty) / (ymity - ymxty)) - 3, 6, 6)
                End If
            Next i
        ElseIf YLog Then
            For x = xmin To xmax Step dx
                NumSet("X", x)
                Call Eval(xstr)
                y = NumGet("Y")
                If y > 0 Then
                    newx = xx * (x - xmin) / (xmax - xmin)
                    newy = yy * (Math.Log(y) - Math.Log(ymxty)) / (Math.Log(ymity) - Math.Log(ymxty))
                    If bFirstTime Then g.DrawLine(LogPen, CSng(xpoint), CSng(ypoint), CSng(newx), CSng(newy))
                    xpoint = newx
                    ypoint = newy
                    bFirstTime = True
                End If
            Next x
            For i = 0 To cn - 1
                If cy(i) > 0 Then
                    g.FillEllipse(System.Drawing.Brushes.Black, CInt2(xx * (cx(i) - xmin) / (xmax - xmin)) - 3, CInt2(yy * (Math.Log(cy(i)) - Math.Log(ymxty)) / (Math.Log(ymity) - Math.Log(ymxty))) - 3, 6, 6)
                    g.DrawEllipse(System.Drawing.Pens.Black, CInt2(xx * (cx(i) - xmin) / (xmax - xmin)) - 3, CInt2(yy * (Math.Log(cy(i)) - Math.Log(ymxty)) / (Math.Log(ymity) - Math.Log(ymxty))) - 3, 6, 6)
                End If
            Next i
        Else
            For x = xmin To xmax Step dx
                NumSet("X", x)
                Call Eval(xstr)
                y = NumGet("Y")
                newx = xx * (x - xmin) / (xmax - xmin)
                newy = yy * (y - ymxty) / (ymity - ymxty)
                If bFirstTime Then g.DrawLine(LogPen, CSng(xpoint), CSng(ypoint), CSng(newx), CSng(newy))
                xpoint = newx
                ypoint = newy
                bFirstTime = True
            Next x
            For i = 0 To cn - 1
                g.FillEllipse(System.Drawing.Brushes.Black, CInt2(xx * (cx(i) - xmin) / (xmax - xmin)) - 3, CInt2(yy * (cy(i) - ymxty) / (ymity - ymxty)) - 3, 6, 6)
                g.DrawEllipse(System.Drawing.Pens.Black, CInt2(xx * (cx(i) - xmin) / (xmax - xmin)) - 3, CInt2(yy * (cy(i) - ymxty) / (ymity - ymxty)) - 3, 6, 6)
            Next i
        End If
        VarClear()

        ' g is disposed and set to Nothing so the handler does not dispose it again. Execution
        ' falls into the handler even on success, where Err.Number is 0.
        g.Dispose()
        g = Nothing
        Me.picSample.Refresh()
ErrorHandler:
        If g2 IsNot Nothing Then g2.Dispose()
        If g IsNot Nothing Then g.Dispose()
        ' Only a pen created for the MfActive colour is disposed, never the shared Pens.Red.
        If LogPen IsNot Nothing AndAlso LogPen IsNot Pens.Red Then LogPen.Dispose()
        If Err.Number <> 0 Then
            bErrorOccurred = True
            If Not bSkipError Then
                ' Result is True only when the error was raised while plotting the points of a
                ' failed fit. Otherwise the fit finished and the message points to the curve
                ' drawing and the X range.
                If Result Then
                    GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
                Else
                    GMsgBox(Err.Description & "<BR>最小二乗近似は完了しましたが、関数グラフの描画でエラーが発生しました。<BR>グラフのXの範囲を調節してみてください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                End If
            End If
        End If
    End Sub

    Private Sub cmdScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScan.Click
        On Error GoTo ErrHandler
        Dim r_max As Double, i_max As Integer, i As Integer
        ' The axes are reset to the data first, so every trial preview has usable ranges.
        cmdMinMax.PerformClick()
        bSkipError = True
        rSq = 0
        ' Tries options 0 to 13 except the polynomials, skipping disabled ones. Setting Checked
        ' False and then True fires CheckedChanged even for an option that was already checked,
        ' which runs UpdateSample, cmdSample and DoFit, and DoFit updates rSq.
        For i = 0 To 13
            If i <> 8 And i <> 9 Then
                If Me(i).Enabled Then
                    bErrorOccurred = False
                    Me(i).Checked = False
                    Me(i).Checked = True
                    If Not bErrorOccurred Then
                        ' The strict comparison keeps the earlier index on ties. r_max starts at
                        ' 0, so option 0 wins when no model gives a positive rSq.
                        If rSq > r_max Then
                            r_max = rSq
                            i_max = i
                        End If
                    End If
                End If
            End If
        Next i
        ' The winner is reselected so that its fit and preview become the current ones. On an
        ' exception, option 0 is reselected instead.
        Me(i_max).Checked = False
        Me(i_max).Checked = True
        bSkipError = False
        Exit Sub
ErrHandler:
        Me(0).Checked = False
        Me(0).Checked = True
        bSkipError = False
    End Sub

    Private Sub optEquation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optEquation_0.CheckedChanged, optEquation_1.CheckedChanged, optEquation_2.CheckedChanged, optEquation_3.CheckedChanged, optEquation_4.CheckedChanged, optEquation_5.CheckedChanged, optEquation_6.CheckedChanged, optEquation_7.CheckedChanged, optEquation_8.CheckedChanged, optEquation_9.CheckedChanged, optEquation_10.CheckedChanged, optEquation_11.CheckedChanged, optEquation_12.CheckedChanged, optEquation_13.CheckedChanged, optEquation_14.CheckedChanged, optEquation_15.CheckedChanged
        UpdateSample()
    End Sub

    Private Sub UpdateSample()
        If bLoaded Then
            Dim i As Integer
            For i = 0 To 15
                If Me(i).Checked Then
                    UpdateHelp()
                    ' The constant box is enabled for the odd options below 14 (1, 3, 5, 7, 9, 11
                    ' and 13), and the order box for options 8 and 9.
                    Me.txtConstant.Enabled = ((i And 1) = 1 And i < 14)
                    Me.txtOrder.Enabled = (i = 8 Or i = 9)
                    Me.cmdSample.PerformClick()
                End If
            Next i
        End If
    End Sub

    Private Sub frmLinReg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        On Error Resume Next
        UpdateHelp()
        If Init Then
            ' The first preview after SetData runs silently. If it fails, the axes are reset to
            ' the data range and the preview is drawn again.
            bSkipError = True : bErrorOccurred = False
            Init = False
            Me.cmdSample.PerformClick()
            If bErrorOccurred Then
                Me.cmdMinMax.PerformClick()
                Me.cmdSample.PerformClick()
            End If
            bSkipError = False
        End If
        ' Bit 1 of pubAOStyle holds the style box and bit 2 the colour box, the same layout the
        ' Deactivate handler writes.
        Me.chkAOStyle.Checked = (pubAOStyle And 1) > 0
        Me.chkAOColor.Checked = (pubAOStyle And 2) > 0
    End Sub

    Private Sub frmLinReg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "leastsquare", "")
            e.Handled = True
        ElseIf e.KeyCode = Keys.F5 And e.Shift Then
            My.Forms.frmMain.AlphaHide()
        End If
    End Sub

    '-------------------------------------------------------------------------
    'OK/Cancelの処理
    '-------------------------------------------------------------------------
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Reruns DoFit so that frmFunc2 holds the current fit, without redrawing the preview.
        Call DoFit()
    End Sub

    Private Sub frmLinReg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        bLoaded = True
    End Sub

    Private Sub frmLinReg_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Every repaint of the form rebuilds the help text, which in turn repaints PictureBox1.
        UpdateHelp()
    End Sub

    Private Sub picSample_Paint(sender As Object, e As PaintEventArgs) Handles picSample.Paint
        ' Before any preview exists, the box is just cleared to white.
        If bmpSample Is Nothing Then
            e.Graphics.Clear(Color.White)
        Else
            e.Graphics.DrawImage(bmpSample, New Point(0, 0))
        End If
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        If Len(HelpText) = 0 Then
            e.Graphics.Clear(SystemColors.Control)
            Exit Sub
        End If
        Dim HelpFig As New MfMake
        With HelpFig
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            .FundType = "string"
            .WrapMode = MfMake.WrapModeConstants.WRAP_FOLD
            .TextAlign = TextAlignConstants.TA_TOP Or TextAlignConstants.TA_HCENTER
            .FontName = Me.Font.Name
            .FontSize = Me.Font.SizeInPoints
            .Caption = HelpText
            ' The text is placed 3 pixels in from each side of the area being painted.
            .SetDiagonal(3, 0, e.ClipRectangle.Width - 6, e.ClipRectangle.Height, False)
            .CalcPoints(False)
            With e.Graphics
                .Clear(SystemColors.Control)
                ' Render draws through a raw device context, so the render globals are set for
                ' plain screen output, and pubOutEMF is saved and restored around the call.
                ' ReleaseHdc must follow before the Graphics is used again.
                Dim DeviceContext As Integer = .GetHdc.ToInt32
                pubRenderScaling = 1.0F : pubRenderMetafile = False
                Dim OldEMF As Boolean = pubOutEMF : pubOutEMF = False
                HelpFig.Render(DeviceContext, Nothing, Nothing, 0, False)
                pubOutEMF = OldEMF
                .ReleaseHdc()
            End With
        End With
    End Sub

    Private Sub chkLogX_CheckedChanged(sender As Object, e As EventArgs) Handles chkLogX.CheckedChanged, chkLogY.CheckedChanged
        ' Both log-axis boxes redraw the preview, because the mapping depends on them.
        cmdSample.PerformClick()
    End Sub

    Private Sub PopupMenuCopy_Click(sender As Object, e As EventArgs) Handles PopupMenuCopy.Click
        txtComment.Copy()
    End Sub

    Private Sub PopupMenuCopyTab_Click(sender As Object, e As EventArgs) Handles PopupMenuCopyTab.Click
        ' The copy items differ only in the mode number passed to DoMenuExCopy along with the
        ' selected text.
        DoMenuExCopy(1, txtComment.SelectedText)
    End Sub

    Private Sub PopupMenuCopyCR_Click(sender As Object, e As EventArgs) Handles PopupMenuCopyCR.Click
        DoMenuExCopy(0, txtComment.SelectedText)
    End Sub

    Private Sub PopupMenuCopyRepTab_Click(sender As Object, e As EventArgs) Handles PopupMenuCopyRepTab.Click
        DoMenuExCopy(2, txtComment.SelectedText)
    End Sub

    'Major Axis回帰(主軸回帰)の実行
    Private Sub MajorAxis()
        ' The line passes through the means. The slope's size is √(syy/sxx), the ratio of the
        ' standard deviations with n cancelling, and its sign is that of sxy.
        Dim i As Integer
        Dim xm As Double = 0, ym As Double = 0	'平均
        Dim dx As Double, dy As Double
        Dim sxx As Double, syy As Double, sxy As Double			'平方和関連
        Dim b As Double, a As Double		'係数

        For i = 0 To cn - 1
            xm += cx(i) : ym += cy(i)
        Next i
        xm = xm / cn : ym = ym / cn
        sxx = 0 : syy = 0 : sxy = 0
        For i = 0 To cn - 1
            dx = cx(i) - xm
            dy = cy(i) - ym
            sxx += dx * dx : syy += dy * dy : sxy += dx * dy
        Next i
        ' sxx is 0 only when every x is equal, which would give an infinite slope.
        If sxx = 0 Then
            GMsgBox("直線は垂直になります。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        ' Example: sxx = 4, syy = 16 and sxy = -6 give b = -2. With means (1, 5), the intercept is
        ' a = 5 + 2 = 7.
        b = Math.Sqrt(syy / sxx)
        If sxy < 0 Then b = -b
        a = ym - b * xm
        Dim eps As Double
        Dim sumheikou As Double, r As Double
        Dim sbuf As New System.Text.StringBuilder

        sumheikou = 0
        For i = 0 To cn - 1
            eps = (a + b * cx(i)) - cy(i)
            sumheikou += eps * eps
        Next i
        r = sxy / Math.Sqrt(sxx) / Math.Sqrt(syy)

        sbuf.AppendLine("【主軸回帰】")
        sbuf.AppendLine("Major Axis Regression")
        sbuf.AppendLine("y = a x + b")
        ' Here b holds the slope and a the intercept, so the printed "a" shows b and the printed
        ' "b" shows a. The same swap applies to the loop parameters below.
        sbuf.AppendLine("a = " & CStr(CSng(b)))
        sbuf.AppendLine("b = " & CStr(CSng(a)))
        sbuf.AppendLine("r = " & CStr(CSng(r)))
        sbuf.AppendLine("r2 = " & CStr(CSng(r * r)))
        ' SST is syy, the centred sum of squares of y.
        sbuf.AppendLine("R2 = 1 - SSE/SST = " & CStr(CSng(1 - sumheikou / syy)))

        With My.Forms.frmFunc2
            If pubSepEquParam Then
                .txtXFunc.Text = "y = a*x + b"
                .txtLoop.Text = "{a=" & CStr(CSng(b)) & ": b=" & CStr(CSng(a)) & "}"
            Else
                .txtXFunc.Text = "y = " & CStr(CSng(b)) & "*x " & plusminus(a)
                .txtLoop.Text = ""
            End If
            ' Two sample points are enough to draw a straight line.
            .txtPoints.Text = "2"
            .txtMin.Text = CStr(cxmin)
            .txtMax.Text = CStr(cxmax)
            .txtComment.Text = sbuf.ToString
            txtComment.Text = .txtComment.Text
        End With
    End Sub

    '全最小二乗回帰(直交回帰)の実行
    Private Sub TotalLeastSquares()
        ' Fits a line through the means along the eigenvector of the scatter matrix [[sxx, sxy],
        ' [sxy, syy]] with the largest eigenvalue, which minimises the squared perpendicular
        ' distances.
        Dim i As Integer
        Dim xm As Double = 0, ym As Double = 0
        Dim dx As Double, dy As Double
        Dim sxx As Double, syy As Double, sxy As Double			'平方和関連
        Dim det As Double
        Dim ndirx As Double, ndiry As Double, nlen As Double
        Dim b As Double, a As Double

        For i = 0 To cn - 1
            xm += cx(i) : ym += cy(i)
        Next i
        xm = xm / cn : ym = ym / cn
        sxx = 0 : syy = 0 : sxy = 0
        For i = 0 To cn - 1
            dx = cx(i) - xm
            dy = cy(i) - ym
            sxx += dx * dx : syy += dy * dy : sxy += dx * dy
        Next i
        ' Both sums are zero only when every point is the same, so no direction exists.
        If sxx <= 0 AndAlso syy <= 0 Then
            GMsgBox("計算不能", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        ' det holds the trace and l2 the determinant. lmax is the larger root of λ² - trace·λ +
        ' det = 0. The discriminant is clamped at 0 so that round-off cannot make the square root
        ' fail.
        det = sxx + syy
        Dim l2 As Double = sxx * syy - sxy * sxy
        Dim disc As Double = det * det - 4 * l2
        If disc < 0 Then disc = 0
        Dim lmax As Double = 0.5 * (det + Math.Sqrt(disc))
        ' The eigenvector is (sxy, lmax − sxx). It is divided by its component of larger
        ' magnitude so the ratio stays well conditioned. Example: sxx=4,
        ' syy=4, sxy=2 give trace 8, l2 12 and lmax 6. That takes the second branch, with direction
        ' (1,1) and slope 1.
        If Math.Abs(sxy) > Math.Abs(lmax - sxx) Then
            ndirx = 1
            ndiry = (lmax - sxx) / sxy
        Else
            ndirx = 0
            ndiry = 1
            If Math.Abs(sxy) > 0 Then
                ndirx = sxy / (lmax - sxx)
            End If
        End If
        ' The direction is normalised to unit length. An x component within 1e-12 of zero means a
        ' vertical line, which has no slope form.
        nlen = Math.Sqrt(ndirx * ndirx + ndiry * ndiry)
        If nlen <= 0 Then
            GMsgBox("計算不能", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        ndirx = ndirx / nlen
        ndiry = ndiry / nlen

        If Math.Abs(ndirx) <= 1.0E-12 Then
            GMsgBox("直線は垂直になります。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        ' The slope is the rise over the run of the direction, and the intercept makes the line
        ' pass through the means.
        b = ndiry / ndirx
        a = ym - b * xm

        Dim sumheikou As Double, r As Double
        Dim sbuf As New System.Text.StringBuilder

        sumheikou = 0
        For i = 0 To cn - 1
            Dim eps As Double
            eps = (a + b * cx(i)) - cy(i)
            sumheikou += eps * eps
        Next i
        r = sxy / Math.Sqrt(sxx) / Math.Sqrt(syy)

        sbuf.AppendLine("【全最小二乗回帰/直交回帰】")
        sbuf.AppendLine("Total Least Squares Regression / Orthogonal Regression")
        sbuf.AppendLine("y = a x + b")
        ' As in MajorAxis, the printed "a" is the slope held in b and the printed "b" is the
        ' intercept held in a.
        sbuf.AppendLine("a = " & CStr(CSng(b)))
        sbuf.AppendLine("b = " & CStr(CSng(a)))
        sbuf.AppendLine("r = " & CStr(CSng(r)))
        sbuf.AppendLine("r2 = " & CStr(CSng(r * r)))
        sbuf.AppendLine("R2 = 1 - SSE/SST = " & CStr(CSng(1 - sumheikou / syy)))

        With My.Forms.frmFunc2
            If pubSepEquParam Then
                .txtXFunc.Text = "y = a*x + b"
                .txtLoop.Text = "{a=" & CStr(CSng(b)) & ": b=" & CStr(CSng(a)) & "}"
            Else
                .txtXFunc.Text = "y = " & CStr(CSng(b)) & "*x " & plusminus(a)
                .txtLoop.Text = ""
            End If
            .txtPoints.Text = "2"
            .txtMin.Text = CStr(cxmin)
            .txtMax.Text = CStr(cxmax)
            .txtComment.Text = sbuf.ToString
            txtComment.Text = .txtComment.Text
        End With
    End Sub

    Private Sub PopupMenuSelectAll_Click(sender As Object, e As EventArgs) Handles PopupMenuSelectAll.Click
        txtComment.SelectAll()
    End Sub

    Private Sub frmLinReg_Deactivate(sender As Object, e As EventArgs) Handles MyBase.Deactivate
        ' Packs the two check states into pubAOStyle, with bit 1 for style and bit 2 for colour,
        ' the same layout the Activated handler reads.
        pubAOStyle = CCheck(Me.chkAOStyle.Checked) + 2 * CCheck(Me.chkAOColor.Checked)
    End Sub

    Private Sub txtOrder_SpinTextChanged() Handles txtOrder.SpinTextChanged
        ' Changing the polynomial order refits and redraws the current model.
        Call UpdateSample()
    End Sub

End Class
