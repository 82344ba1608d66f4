' Part of MfMake that computes sampled y values from a figure's function strings, reads and writes
' box-whisker settings packed into the pipe-delimited Caption, detaches a figure from its sibling
' chain and parent, smooths or period-averages line points, and inspects or edits link descriptors
' held in the function and limit strings. Line figures keep their points in dx/dy with count dn,
' and every routine that rewrites those arrays ends with CalcPoints(False) so derived geometry
' follows the new data. Group figures pass MeanPeriodic and BWFilter down to their Children
' recursively. Link descriptors are pipe-separated, and the text before the first "|" names the
' source.
Option Strict Off
Option Explicit On

Partial Class MfMake


    ''' <summary>
    ''' Fills yd with one y per entry of xd by evaluating the figure's expressions; returns False on
    ''' any runtime error or when a FIG_FUNC2 Y expression uses neither x nor t, True otherwise.
    ''' </summary>
    Public Function GetYValue(ByRef xd() As Double, ByRef yd() As Double) As Boolean
        On Error GoTo L0
        Dim n1, n2, i As Integer, s As String
        Dim nDefaultMax As Integer
        Dim funcStrFix As String
        Dim t0, t1A, t0A, t1C, t0C, dD As Double, bCross As Boolean

        nDefaultMax = UBound(xd)
        ' No Preserve, so yd is rebuilt with the same upper bound as xd and earlier contents are
        ' dropped.
        ReDim yd(nDefaultMax)

        ' Evaluator variables are cleared first so LoopStr definitions start fresh; for
        ' "{a=2}rest" n1 is 5, Left gives "{a=2" and Mid from 2 gives "a=2", so only the braced
        ' part is evaluated and the rest is ignored.
        VarClear()
        s = LoopStr
        If Left(s, 1) = "{" Then
            n1 = InStr(s, "}")
            If n1 > 0 Then
                Eval(Mid$(Left(s, n1 - 1), 2))
            End If
        ElseIf Len(s) Then
            Eval(s)
        End If

        ' FIG_FUNC1 treats XFuncStr as y in terms of X and evaluates it once per sample.
        If (FigType = FigTypeConstants.FIG_FUNC1) Then
            funcStrFix = ModifyFuncStr(XFuncStr, "y")
            For i = 0 To nDefaultMax
                NumSet("X", xd(i))
                yd(i) = Eval(funcStrFix).Real
            Next i
        ElseIf (FigType = FigTypeConstants.FIG_FUNC2) Then
            funcStrFix = ModifyFuncStr(YFuncStr, "y")
            ' The Y expression counts as using x if it starts with "x=" or holds an x with a
            ' non-letter before it and a character that is neither a letter nor a digit after it;
            ' such expressions are evaluated directly at each X.
            If funcStrFix Like "x=*" Or funcStrFix Like "*[!a-z]x[!a-z0-9]*" Then
                For i = 0 To nDefaultMax
                    NumSet("X", xd(i))
                    yd(i) = Eval(funcStrFix).Real
                Next i
            ElseIf funcStrFix Like "t=*" Or funcStrFix Like "*[!a-z]t[!a-z0-9]*" Then  'Y=X(t)
                ' Parametric case: s is x(t), and for each sample the t with x(t) = xd(i) is found
                ' by bisection before the Y expression is evaluated at that t.
                s = ModifyFuncStr(XFuncStr, "x")
                For i = 0 To nDefaultMax
                    ' The t range is re-evaluated from MinStr/MaxStr for every sample, because the
                    ' previous sample's bisection narrowed t0 and t1A.
                    t0 = Eval(MinStr).Real
                    t1A = Eval(MaxStr).Real
                    t0A = 0.5 * (t0 + t1A)
                    t1C = xd(i)
                    bCross = False
                    NumSet("T", t0A)
                    ' dD is the miss at the interval midpoint and serves as a reference: if a
                    ' later step ends farther from the target than this, the direction assumed by
                    ' the bisection is taken as wrong.
                    dD = Math.Abs(Eval(s).Real - t1C)
                    ' This first pass assumes x grows with t: when x(T) is below the target the
                    ' lower bound moves up, otherwise the upper bound moves down.
                    For n1 = 1 To BIN100
                        t0A = 0.5 * (t0 + t1A)
                        NumSet("T", t0A)
                        If Eval(s).Real < t1C Then
                            t0 = t0A
                        Else
                            t1A = t0A
                        End If
                        If Math.Abs(Eval(s).Real - t1C) > dD Then
                            bCross = True
                            Exit For
                        End If
                    Next
                    ' The second pass restarts on the full range with the comparison reversed,
                    ' i.e. it assumes x falls as t rises.
                    If bCross Then
                        t0 = Eval(MinStr).Real
                        t1A = Eval(MaxStr).Real
                        For n1 = 1 To BIN100
                            t0A = 0.5 * (t0 + t1A)
                            NumSet("T", t0A)
                            If Eval(s).Real > t1C Then
                                t0 = t0A
                            Else
                                t1A = t0A
                            End If
                            If Math.Abs(Eval(s).Real - t1C) > dD Then
                                dD = -1
                                Exit For
                            End If
                        Next
                    End If
                    ' Y is evaluated at whatever T the last bisection step left in the evaluator.
                    yd(i) = Eval(funcStrFix).Real
                Next i
            Else
                VarClear()
                Return False
            End If
        End If
        VarClear()
        Return True

L0:
        VarClear()
        Return False
    End Function

    ''' <summary>
    ''' Stores n as Caption field 8 (zero-based). A six-field caption gets "|1|0|n" appended, so
    ''' "a|b|c|d|e|f" with n = 4 becomes "a|b|c|d|e|f|1|0|4"; an eight-field caption gets "|n"; nine
    ''' or more fields have field 8 overwritten. Captions of any other length are left unchanged.
    ''' </summary>
    Public Sub SetBunpuQTL(ByVal n As Integer)
        Dim buf() As String
        buf = Split(Caption, "|")
        If UBound(buf) = 5 Then
            Caption &= "|1|0|" & n
        ElseIf UBound(buf) = 7 Then
            Caption &= "|" & n
        ElseIf UBound(buf) >= 8 Then
            buf(8) = n
            Caption = Join(buf, "|")
        End If
    End Sub

    ''' <summary>
    ''' Reads Caption field 8 through CInt2 and falls back to 2 when the caption has fewer than nine
    ''' fields.
    ''' </summary>
    Public Function GetBunpuQTL() As Integer
        Dim buf() As String
        buf = Split(Caption, "|")
        If UBound(buf) >= 8 Then
            GetBunpuQTL = CInt2(buf(8))
        Else
            GetBunpuQTL = 2
        End If
    End Function

    ''' <summary>
    ''' True only for a "bunpu" group whose Caption field 5 has a Val of 2.
    ''' </summary>
    Public Function IsBoxWhisker() As Boolean
        Dim buf() As String
        If FigType <> FigTypeConstants.FIG_GROUP Then
            Return False
        ElseIf FundType <> "bunpu" Then
            Return False
        Else
            buf = Split(Caption, "|")
            If UBound(buf) >= 5 Then
                Return Val(buf(5)) = 2
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Removes this figure from its sibling chain and from its parent's Children, clearing its own
    ''' MfPrev, MfNext and MfParent.
    ''' </summary>
    Public Sub Rescue()
        Dim n, i, idx As Integer
        If MfPrev IsNot Nothing Then
            ' When both neighbours exist they are joined to each other so the chain stays
            ' unbroken.
            If MfNext Is Nothing Then
                MfPrev.MfNext = Nothing
            Else
                MfPrev.MfNext = MfNext
                MfNext.MfPrev = MfPrev
                MfNext = Nothing
            End If
            MfPrev = Nothing
        End If
        ' Runs only when there was no MfPrev, i.e. this figure heads the chain, so the next figure
        ' loses its back link.
        If MfNext IsNot Nothing Then
            MfNext.MfPrev = Nothing
            MfNext = Nothing
        End If

        If MfParent IsNot Nothing Then
            n = MfParent.ChildrenCount()
            ' Children is indexed from 1; when this figure appears more than once, the last match
            ' is removed.
            For i = 1 To n
                If MfParent.Children(i) Is Me Then
                    idx = i
                End If
            Next
            If idx > 0 Then
                MfParent.Children.Remove(idx)
            End If
            MfParent = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Walks every ancestor, not just the direct parent, and is True when any group ancestor has
    ''' FundType "draw" or "axis".
    ''' </summary>
    Public ReadOnly Property WithinDrawPlotOrAxis() As Boolean
        Get
            Dim mf As MfMake
            mf = MfParent
            Do While Not mf Is Nothing
                If mf.FigType = FigTypeConstants.FIG_GROUP Then
                    If mf.FundType = "draw" Then
                        Return True
                    ElseIf mf.FundType = "axis" Then
                        Return True
                    End If
                End If
                mf = mf.MfParent
            Loop
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True for a group with at least two children whose MinX and MinY all agree after rounding to
    ''' three decimals, so 1.0004 and 1.0001 count as equal; any other case returns the default
    ''' False.
    ''' </summary>
    Public Function ChildrenSamePos() As Boolean
        Dim n, i As Integer
        Dim vx0, vy0 As Double
        If FigType = FigTypeConstants.FIG_GROUP Then
            n = ChildrenCount()
            If n >= 2 Then
                vx0 = Math.Round(Children(1).MinX, 3)
                vy0 = Math.Round(Children(1).MinY, 3)
                For i = 2 To n
                    If Math.Round(Children(i).MinX, 3) <> vx0 Then
                        Exit Function
                    End If
                    If Math.Round(Children(i).MinY, 3) <> vy0 Then
                        Exit Function
                    End If
                Next
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Folds a line with period n: point i0 is added to slot i0 mod n, and each slot is then
    ''' averaged. With dn = 7 and n = 3, slot 0 averages points 0, 3 and 6, slot 1 points 1 and 4,
    ''' and slot 2 points 2 and 5.
    ''' </summary>
    Public Sub MeanPeriodic(ByVal n As Integer, ByVal mode As Integer)
        Dim i, i0 As Integer
        Dim qx(), qy() As Double
        Dim qn() As Integer
        If FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                ' Only plain groups (empty FundType) pass the call to their children; special
                ' groups are skipped.
                For Each mf As MfMake In Children
                    mf.MeanPeriodic(n, mode)
                Next
            End If
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
            ' Nothing happens when n is not below dn, which also guarantees every slot gets at
            ' least one point, so qn(i) is never zero.
            If n >= dn Then
            Else
                ReDim qx(n - 1), qy(n - 1), qn(n - 1)
                If mode = 0 Then
                    Do
                        For i = 0 To n - 1
                            qx(i) += dx(i0)
                            qy(i) += dy(i0)
                            qn(i) += 1
                            i0 += 1
                            If i0 >= dn Then
                                Exit Do
                            End If
                        Next
                    Loop Until i0 >= dn

                    For i = 0 To n - 1
                        dx(i) = qx(i) / qn(i)
                        dy(i) = qy(i) / qn(i)
                    Next
                Else
                    ' In non-zero mode only y is averaged; x keeps its first n values as the
                    ' positions of the folded points.
                    Do
                        For i = 0 To n - 1
                            qy(i) += dy(i0)
                            qn(i) += 1
                            i0 += 1
                            If i0 >= dn Then
                                Exit Do
                            End If
                        Next
                    Loop Until i0 >= dn

                    For i = 0 To n - 1
                        dy(i) = qy(i) / qn(i)
                    Next
                End If
                ' The line is cut down to the n averaged points before the geometry is recomputed.
                dn = n
                Me.CalcPoints(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies BWFiltered to a line's y and/or x values, recursing through groups; points are
    ''' shifted so the filter works around zero, or, when an axis is given, converted to data units
    ''' first and converted back afterwards.
    ''' </summary>
    Public Sub BWFilter(ByVal mAxis As MfMake, ByVal vCutoff As Double, _
    ByVal nButterOrder As Integer, ByVal bBidirectional As Boolean, ByVal nEdgeMode As Integer, _
    ByVal bSmoothX As Boolean, ByVal bSmoothY As Boolean)
        Dim i As Integer, v, vMean As Double, yy(), buf() As Double
        If FigType = FigTypeConstants.FIG_GROUP Then
            For Each mf As MfMake In Children
                mf.BWFilter(mAxis, vCutoff, nButterOrder, bBidirectional, nEdgeMode, bSmoothX, bSmoothY)
            Next
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
            ReDim buf(dn - 1)
            If mAxis Is Nothing Then
                If bSmoothY Then
                    ' When pubGuideShow is set the guide value is used as the offset instead of
                    ' the mean, so the guide stays fixed through filtering.
                    If pubGuideShow Then
                        vMean = pubGuideY
                    Else
                        vMean = 0
                        For i = 0 To dn - 1
                            vMean = vMean + dy(i)
                        Next
                        vMean /= dn
                    End If
                    For i = 0 To dn - 1
                        buf(i) = dy(i) - vMean
                    Next
                    yy = BWFiltered(buf, nButterOrder, vCutoff, bBidirectional, False, nEdgeMode)
                    For i = 0 To dn - 1
                        dy(i) = yy(i) + vMean
                    Next
                End If

                If bSmoothX Then
                    If pubGuideShow Then
                        vMean = pubGuideX
                    Else
                        vMean = 0
                        For i = 0 To dn - 1
                            vMean = vMean + dx(i)
                        Next
                        vMean /= dn
                    End If

                    For i = 0 To dn - 1
                        buf(i) = dx(i) - vMean
                    Next
                    yy = BWFiltered(buf, nButterOrder, vCutoff, bBidirectional, False, nEdgeMode)
                    For i = 0 To dn - 1
                        dx(i) = yy(i) + vMean
                    Next
                End If
            Else
                With mAxis
                    Dim x1, x2, y1, y2 As Double
                    Dim bflog_x, bflog_y As Boolean
                    Dim axX0, axX1, axY0, axY1, xy As Double
                    ' The axis limits give the data range and MinX..MaxX / MinY..MaxY give the
                    ' matching drawing extent; with log axes the limits are turned into log10 so
                    ' the mapping is linear.
                    x1 = Eval(.LimX1Str).Real
                    x2 = Eval(.LimX2Str).Real
                    y1 = Eval(.LimY1Str).Real
                    y2 = Eval(.LimY2Str).Real
                    bflog_x = .LogX
                    bflog_y = .LogY
                    axX0 = .MinX
                    axX1 = .MaxX
                    axY1 = .MaxY
                    axY0 = .MinY

                    If bSmoothY Then
                        If bflog_y Then
                            y1 = Math.Log10(y1)
                            y2 = Math.Log10(y2)
                        End If
                        ' Drawing y runs opposite to data y: MaxY maps to y1 and MinY to y2. With
                        ' y1 = 0, y2 = 10, MinY = 20 and MaxY = 120, dy = 70 maps to 5.
                        xy = (y2 - y1) / (axY0 - axY1)
                        For i = 0 To dn - 1
                            buf(i) = y1 + xy * (dy(i) - axY1)
                        Next

                        If bflog_y Then
                            For i = 0 To dn - 1
                                ' On log axes the filter sees linear data values, and the result
                                ' is taken back into log10 before the inverse mapping.
                                buf(i) = 10 ^ buf(i)
                            Next
                        End If
                        yy = BWFiltered(buf, nButterOrder, vCutoff, bBidirectional, False, nEdgeMode)

                        If bflog_y Then
                            For i = 0 To dn - 1
                                yy(i) = Math.Log10(yy(i))
                            Next
                        End If

                        ' Inverse of the mapping above, taking filtered data values back to
                        ' drawing y.
                        xy = (axY0 - axY1) / (y2 - y1)
                        For i = 0 To dn - 1
                            dy(i) = axY1 + xy * (yy(i) - y1)
                        Next
                        ' A closed line's last point is reset to its first after filtering so the
                        ' outline stays closed.
                        If Closed Then
                            dy(dn - 1) = dy(0)
                        End If
                    End If

                    If bSmoothX Then
                        If bflog_x Then
                            x1 = Math.Log10(x1)
                            x2 = Math.Log10(x2)
                        End If
                        xy = (x2 - x1) / (axX1 - axX0)
                        For i = 0 To dn - 1
                            buf(i) = x1 + xy * (dx(i) - axX0)
                        Next

                        If bflog_x Then
                            For i = 0 To dn - 1
                                buf(i) = 10 ^ buf(i)
                            Next
                        End If
                        yy = BWFiltered(buf, nButterOrder, vCutoff, bBidirectional, False, nEdgeMode)

                        If bflog_x Then
                            For i = 0 To dn - 1
                                yy(i) = Math.Log10(yy(i))
                            Next
                        End If

                        xy = (axX1 - axX0) / (x2 - x1)
                        For i = 0 To dn - 1
                            dx(i) = axX0 + xy * (yy(i) - x1)
                        Next
                        If Closed Then
                            dx(dn - 1) = dx(0)
                        End If
                    End If
                End With
            End If
            ' The ends of a closed line are then set to their average, so both ends land on one
            ' shared point whichever path was taken.
            If Closed Then
                If bSmoothY Then
                    v = (dy(0) + dy(dn - 1)) * 0.5
                    dy(0) = v
                    dy(dn - 1) = v
                End If
                If bSmoothX Then
                    v = (dx(0) + dx(dn - 1)) * 0.5
                    dx(0) = v
                    dx(dn - 1) = v
                End If
            End If
            CalcPoints(False)
        End If
    End Sub

    ''' <summary>
    ''' True when no ancestor, however far up, has a non-empty FundType; a figure without a parent
    ''' also returns True.
    ''' </summary>
    Public Function IsGroupNormalOnly() As Boolean
        Dim mf As MfMake
        mf = MfParent
        Do While mf IsNot Nothing
            If mf.FundType <> "" Then
                Exit Do
            End If
            mf = mf.MfParent
        Loop
        Return (mf Is Nothing)
    End Function

    ''' <summary>
    ''' True for a line whose non-empty X and Y strings share the same text before the first "|";
    ''' any other case returns the default False.
    ''' </summary>
    Public Function IsLinkedLine() As Boolean
        Dim buf1() As String, buf2() As String
        If FigType = FigTypeConstants.FIG_LINE Then
            If Len(XFuncStr) AndAlso Len(YFuncStr) Then
                buf1 = Split(XFuncStr, "|")
                buf2 = Split(YFuncStr, "|")
                If buf1(0) = buf2(0) Then
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Clears link data: lines lose both function strings, "bargraph" and "bunpu" groups lose
    ''' LimZ1Str, and "linksd" groups are reset to a plain group with empty expression and limit
    ''' strings and linear axes.
    ''' </summary>
    Public Sub LinkRemove()
        Dim s As String
        Select Case FigType
            Case FigTypeConstants.FIG_LINE
                XFuncStr = ""
                YFuncStr = ""
            Case FigTypeConstants.FIG_GROUP
                s = FundType
                If s = "bargraph" OrElse s = "bunpu" Then
                    LimZ1Str = ""
                ElseIf s = "linksd" Then
                    FundType = ""
                    XFuncStr = ""
                    YFuncStr = ""
                    LoopStr = ""
                    LimX1Str = ""
                    LimX2Str = ""
                    LimY1Str = ""
                    LimY2Str = ""
                    LogX = False
                    LogY = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns the text before the first "|" of the string that holds the link, or "" when there is
    ''' none. For a line, X and Y must both have at least one character before "|" and agree, so
    ''' "d1|0|0|9|9" paired with "d1|1|0|9|9" gives "d1".
    ''' </summary>
    Public Function LinkSource() As String
        Dim n As Integer
        LinkSource = ""
        Select Case FigType
            Case FigTypeConstants.FIG_LINE
                If Len(XFuncStr) > 0 AndAlso Len(YFuncStr) > 0 Then
                    Dim buf1, buf2 As Integer
                    buf1 = InStr(XFuncStr, "|")
                    buf2 = InStr(YFuncStr, "|")
                    If buf1 > 1 And buf2 > 1 Then
                        LinkSource = Left(XFuncStr, buf1 - 1)
                        If Left(YFuncStr, buf2 - 1) <> LinkSource Then
                            LinkSource = ""
                        End If
                    End If
                End If
            Case FigTypeConstants.FIG_GROUP
                Select Case FundType
                    Case "bargraph", "bunpu"
                        n = InStr(LimZ1Str, "|")
                        If n > 1 Then
                            LinkSource = Left(LimZ1Str, n - 1)
                        End If
                    Case "linksd"
                        n = InStr(XFuncStr, "|")
                        If n > 1 Then
                            LinkSource = Left(XFuncStr, n - 1)
                        End If
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Works only on five-field X and Y descriptors. When fields 1 and 3 are equal in both, field 2
    ''' is incremented; otherwise field 1 is incremented. Both strings change together. Non-numeric
    ''' fields make CInt raise an exception, which is not handled here.
    ''' </summary>
    Private Sub LinkDeleteFirst()
        Dim buf1() As String, buf2() As String
        Dim n1, m1, l1, e1 As Integer
        Dim n2, m2, l2, e2 As Integer
        If FigType = FigTypeConstants.FIG_LINE Then
            If Len(XFuncStr) AndAlso Len(YFuncStr) Then
                buf1 = Split(XFuncStr, "|")
                buf2 = Split(YFuncStr, "|")
                If UBound(buf1) = 4 AndAlso UBound(buf2) = 4 Then
                    n1 = CInt(buf1(1)) : m1 = CInt(buf1(2)) : l1 = CInt(buf1(3)) : e1 = CInt(buf1(4))
                    n2 = CInt(buf2(1)) : m2 = CInt(buf2(2)) : l2 = CInt(buf2(3)) : e2 = CInt(buf2(4))
                    If n1 = l1 AndAlso n2 = l2 Then
                        buf1(2) = m1 + 1
                        buf2(2) = m2 + 1
                    Else
                        buf1(1) = n1 + 1
                        buf2(1) = n2 + 1
                    End If
                    XFuncStr = Join(buf1, "|")
                    YFuncStr = Join(buf2, "|")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of LinkDeleteFirst: when fields 1 and 3 are equal in both descriptors, field 4 is
    ''' decremented; otherwise field 3 is decremented, again for X and Y together.
    ''' </summary>
    Private Sub LinkDeleteLast()
        Dim buf1() As String, buf2() As String
        Dim n1, m1, l1, e1 As Integer
        Dim n2, m2, l2, e2 As Integer
        If FigType = FigTypeConstants.FIG_LINE Then
            If Len(XFuncStr) AndAlso Len(YFuncStr) Then
                buf1 = Split(XFuncStr, "|")
                buf2 = Split(YFuncStr, "|")
                If UBound(buf1) = 4 AndAlso UBound(buf2) = 4 Then
                    n1 = CInt(buf1(1)) : m1 = CInt(buf1(2)) : l1 = CInt(buf1(3)) : e1 = CInt(buf1(4))
                    n2 = CInt(buf2(1)) : m2 = CInt(buf2(2)) : l2 = CInt(buf2(3)) : e2 = CInt(buf2(4))
                    If n1 = l1 AndAlso n2 = l2 Then
                        buf1(4) = e1 - 1
                        buf2(4) = e2 - 1
                    Else
                        buf1(3) = l1 - 1
                        buf2(3) = l2 - 1
                    End If
                    XFuncStr = Join(buf1, "|")
                    YFuncStr = Join(buf2, "|")
                End If
            End If
        End If
    End Sub
End Class
