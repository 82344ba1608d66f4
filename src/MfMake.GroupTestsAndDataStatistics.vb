' Classifies figures and groups by the kinds of lines they hold, and gathers per-point sums and
' variances over the data arrays dx, dy (count dn) of line figures. Most methods treat a FIG_GROUP
' with an empty FundType as a plain group and recurse into its Children, while a FIG_LINE answers
' from its own data and other types end the walk with False. The cumulate and variance methods add
' into caller-owned arrays passed by reference, so one array can gather values across a whole
' tree. The variance methods take means as input and add squared deviations slot by slot.
' SimpleArc and RetrieveDataSource build new point lists from a figure's corner points.
Option Strict Off
Option Explicit On
Friend Partial Class MfMake
	
    '----- Connection traces '-----
    '----- Bin  Constants '-----
    '----- Figure Data -----
    Public Function IsGroupLineCurveOrFunc() As Boolean

        ' Any failing child exits with the default False; only plain groups (empty FundType) are
        ' examined.
        If FigType = modMain.FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    Select Case m.FigType
                        Case modMain.FigTypeConstants.FIG_LINE, modMain.FigTypeConstants.FIG_CURVE, modMain.FigTypeConstants.FIG_FUNC1, modMain.FigTypeConstants.FIG_FUNC2
                            'Do
                        Case Else
                            Exit Function
                    End Select
                Next m
                ' Reached only when every direct child passed, so a group with no children also
                ' gets True.
                IsGroupLineCurveOrFunc = True
            End If
        End If

    End Function

    Public Function IsLineCurveOrFunc() As Boolean

        ' Any other type, including a group, leaves the default False.
        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            IsLineCurveOrFunc = True
        ElseIf FigType = modMain.FigTypeConstants.FIG_CURVE Then
            IsLineCurveOrFunc = True
        ElseIf FigType = modMain.FigTypeConstants.FIG_FUNC1 Then
            IsLineCurveOrFunc = True
        ElseIf FigType = modMain.FigTypeConstants.FIG_FUNC2 Then
            IsLineCurveOrFunc = True
        End If

    End Function

    Public Function IsGroupLine() As Boolean

        If FigType = modMain.FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    ' Only direct children are checked, so a nested group of lines makes this
                    ' False, unlike IsLineOrLineGroup.
                    If m.FigType <> modMain.FigTypeConstants.FIG_LINE Then
                        Exit Function
                    End If
                Next m
                IsGroupLine = True
            End If
        End If

    End Function

    Public Function IsLineOrLineGroup() As Boolean

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            IsLineOrLineGroup = True
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    ' Recursion lets nested plain groups of lines count as lines.
                    If Not m.IsLineOrLineGroup Then Exit Function
                Next m
                IsLineOrLineGroup = True
            End If
        End If

    End Function

    Public Function GroupHasLines() As Boolean

        If FigType = modMain.FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    ' True as soon as one direct child is a line; nested groups are not searched.
                    If m.FigType = modMain.FigTypeConstants.FIG_LINE Then
                        GroupHasLines = True
                        Exit For
                    End If
                Next m
            End If
        End If

    End Function


    Public Function IsHorizontalLine() As Boolean

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If dn = 2 Then
                Dim th As Double
                ' Abs of Atan2 folds the angle into 0..180 degrees, so drawing direction does not
                ' matter; e.g. (0,0) to (10,-0.5) gives about 2.9 degrees and counts as
                ' horizontal. Lines with more than two points are never horizontal.
                th = System.Math.Abs(System.Math.Atan2(dy(1) - dy(0), dx(1) - dx(0))) * (180 / Math.PI)
                If th < 5 Or th > 175 Then IsHorizontalLine = True
            End If
        End If

    End Function


    Public Function IsVerticalLine() As Boolean

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If dn = 2 Then
                Dim th As Double
                th = System.Math.Abs(System.Math.Atan2(dy(1) - dy(0), dx(1) - dx(0))) * (180 / Math.PI)
                ' Within 5 degrees of upright; e.g. (0,0) to (0.5,10) gives about 87.1 degrees.
                If 85 < th And th < 95 Then IsVerticalLine = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Appends a quarter ellipse from point 0 to point 1 of this figure onto zdx/zdy starting at
    ''' index zdn, advancing zdn past the last point. The result is always True.
    ''' </summary>
    Public Function SimpleArc(ByRef zdx() As Single, ByRef zdy() As Single, ByRef zdn As Integer) As Boolean
        Dim th As Double
        Dim bclock As Boolean
        Dim x0, y0, a, b As Double 'Parameters of ellipse
        Dim delta As Double
        Dim m As Integer 'No of points for calculating ellipse
        ' bclock is True when x and y both rise or both fall from point 0 to point 1; it picks
        ' which corner becomes the ellipse centre.
        If dx(1) > dx(0) Then
            bclock = dy(1) > dy(0)
        Else
            bclock = dy(1) < dy(0)
        End If
        ' Bitwise test of the VECTOR_BACKWARD flag in UseVector; a backward vector swaps the bulge
        ' to the other corner.
        If UseVector And VectorStyleConstants.VECTOR_BACKWARD Then bclock = Not bclock
        If bclock Then
            ' Centre (dx(0), dy(1)); at th = pi/2 the formula gives (dx(0), dy(0)) and at th = 0
            ' it gives (dx(1), dy(1)), so th runs downward.
            x0 = dx(0) : y0 = dy(1) : a = dx(1) - dx(0) : b = dy(1) - dy(0)
            If PointMode = InterpolateConstants.INTP_BYPOINTS Then
                ' Point count comes from the Real part of evaluating PointStr, with a floor of 2.
                m = Eval(PointStr).Real
                If m < 2 Then m = 2
            Else
                'Compute optimized points
                Dim length As Double = Math.Abs(Math.PI * Math.Sqrt(2 * (a * a + b * b)) - (a - b) * (a - b) / 2.2) / 4.0
                ' A non-positive spacing is replaced by 1 so the division below stays finite.
                Dim dist As Double = Eval(DistanceStr).Real
                If dist <= 0 Then
                    dist = 1.0
                End If
                ' length approximates a quarter of the perimeter (a = b = r gives pi*r/2); e.g. r
                ' = 10, dist = 2 gives 15.71/2, stored in the Integer as 8. If m rounds to 0,
                ' delta becomes infinite and only the two end points are emitted.
                m = length / dist
            End If
            th = Math.PI / 2
            delta = th / m
            Do
                ' When zdn reaches a multiple of BIN100 (including 0) both arrays grow by a block,
                ' keeping existing points.
                If zdn Mod BIN100 = 0 Then
                    ReDim Preserve zdx(zdn + BIN99)
                    ReDim Preserve zdy(zdn + BIN99)
                End If
                zdx(zdn) = x0 + a * Math.Cos(th)
                zdy(zdn) = y0 - b * Math.Sin(th)
                zdn = zdn + 1
                th = th - delta
            Loop While th > 0
            ' The loop ends only once th <= 0, so this pins the last point exactly at th = 0
            ' regardless of rounding in delta.
            If th <= 0 Then
                If zdn Mod BIN100 = 0 Then
                    ReDim Preserve zdx(zdn + BIN99)
                    ReDim Preserve zdy(zdn + BIN99)
                End If
                th = 0
                zdx(zdn) = x0 + a * Math.Cos(th)
                zdy(zdn) = y0 - b * Math.Sin(th)
                zdn = zdn + 1
            End If
        Else
            ' Centre (dx(1), dy(0)); th = 0 gives point 0 and th = pi/2 gives point 1, so th runs
            ' upward.
            x0 = dx(1) : y0 = dy(0) : a = dx(0) - dx(1) : b = dy(0) - dy(1)
            If PointMode = InterpolateConstants.INTP_BYPOINTS Then
                m = Eval(PointStr).Real
                If m < 2 Then m = 2
            Else
                'Compute optimized points
                Dim length As Double = Math.Abs(Math.PI * Math.Sqrt(2 * (a * a + b * b)) - (a - b) * (a - b) / 2.2) / 4.0
                Dim dist As Double = Eval(DistanceStr).Real
                If dist <= 0 Then
                    dist = 1.0
                End If
                m = length / dist
            End If
            th = 0
            delta = (Math.PI / 2) / m
            Do
                If zdn Mod BIN100 = 0 Then
                    ReDim Preserve zdx(zdn + BIN99)
                    ReDim Preserve zdy(zdn + BIN99)
                End If
                zdx(zdn) = x0 + a * Math.Cos(th)
                zdy(zdn) = y0 - b * Math.Sin(th)
                zdn = zdn + 1
                th = th + delta
            Loop While th < Math.PI / 2
            ' Mirrors the first branch: the final point is forced to exactly pi/2.
            If th >= Math.PI / 2 Then
                If zdn Mod BIN100 = 0 Then
                    ReDim Preserve zdx(zdn + BIN99)
                    ReDim Preserve zdy(zdn + BIN99)
                End If
                th = Math.PI / 2
                zdx(zdn) = x0 + a * Math.Cos(th)
                zdy(zdn) = y0 - b * Math.Sin(th)
                zdn = zdn + 1
            End If
        End If
        SimpleArc = True
    End Function

    ''' <summary>
    ''' Marks every figure in the connection chain from MfHead through MfNext; MfHead must not be
    ''' Nothing because the body runs before the test.
    ''' </summary>
    Public Sub SetConnectionOperated()
        Dim m As MfMake
        m = Me.MfHead
        Do
            m.Operated = True
            m = m.MfNext
        Loop While Not m Is Nothing
    End Sub

    ''' <summary>
    ''' True when every line in the tree has exactly n points; any other figure type fails, and an
    ''' empty plain group passes.
    ''' </summary>
    Public Function CompareDataCount(ByVal n As Integer) As Boolean

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If n <> dn Then Exit Function
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each m As MfMake In Children
                If Not m.CompareDataCount(n) Then Exit Function
            Next m
        Else
            Exit Function
        End If
        CompareDataCount = True
    End Function

    ''' <summary>
    ''' True when every line in the tree has n points whose x values each lie within xLimit of
    ''' xcomp; xcomp must hold at least n items.
    ''' </summary>
    Public Function CompareDataX(ByRef xcomp() As Single, ByVal n As Integer, _
    Optional ByVal xLimit As Single = 0.001) As Boolean
        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If n <> dn Then Return False
            For i As Integer = 0 To n - 1
                If Math.Abs(dx(i) - xcomp(i)) > xLimit Then
                    Return False
                End If
            Next i
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP AndAlso FundType = "" Then
            For Each m As MfMake In Children
                If Not m.CompareDataX(xcomp, n, xLimit) Then
                    Return False
                End If
            Next m
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Compares m(i) with dx(i) and m.DataY(i) with dy(i) to 0.00001; only this figure's own type
    ''' is checked, not m's.
    ''' </summary>
    Public Function IsDataSameAs(ByVal m As MfMake) As Boolean

        If FigType > FigTypeConstants.FIG_CURVE Then Exit Function
        If m.DataCount <> dn Then Exit Function
        For i As Integer = 0 To dn - 1
            If Math.Abs(m(i) - dx(i)) > 0.00001 Then Exit Function
            If Math.Abs(m.DataY(i) - dy(i)) > 0.00001 Then Exit Function
        Next i
        Return True
    End Function

    ''' <summary>
    ''' Needs a plain group of at least two children, all of types up to FIG_CURVE; every later
    ''' child must match child 1's count and have each m2(j) strictly closer than xlim to m1(j).
    ''' Children are indexed from 1.
    ''' </summary>
    Public Function IsChildrenXSame(ByVal xlim As Single) As Boolean

        If FigType <> modMain.FigTypeConstants.FIG_GROUP Then Exit Function
        If FundType <> "" Then Exit Function
        Dim cn As Integer = ChildrenCount()
        If cn < 2 Then Exit Function
        Dim m1 As MfMake
        For Each m1 In Children
            If m1.FigType > FigTypeConstants.FIG_CURVE Then Exit Function
        Next
        m1 = Children.Item(1)
        Dim n As Integer = m1.DataCount
        For i As Integer = 2 To cn
            Dim m2 As MfMake = Children.Item(i)
            If m2.DataCount <> n Then Exit Function
            For j As Integer = 0 To n - 1
                ' Each child is compared with child 1 only, not with its neighbour.
                If Math.Abs(m1(j) - m2(j)) >= xlim Then Exit Function
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Same preconditions as IsChildrenXSame, checking point counts alone.
    ''' </summary>
    Public Function IsChildrenDataCountSame() As Boolean

        If FigType <> modMain.FigTypeConstants.FIG_GROUP Then Exit Function
        If FundType <> "" Then Exit Function
        Dim cn As Integer = ChildrenCount()
        If cn < 2 Then Exit Function
        For Each m As MfMake In Children
            If m.FigType > FigTypeConstants.FIG_CURVE Then Exit Function
        Next
        Dim n0 As Integer = Children.Item(1).DataCount
        For i As Integer = 2 To cn
            If Children.Item(i).DataCount <> n0 Then Exit Function
        Next
        Return True
    End Function

    ''' <summary>
    ''' Widens n1 down and n2 up to the smallest and largest line counts; the caller seeds them,
    ''' e.g. n1 = 1000, n2 = 0 with lines of 5 and 8 points ends with 5 and 8. On failure, children
    ''' already visited have still widened the range.
    ''' </summary>
    Public Function RangeDataCount(ByRef n1 As Integer, ByRef n2 As Integer) As Boolean

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If dn < n1 Then n1 = dn
            If dn > n2 Then n2 = dn
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP AndAlso FundType = "" Then
            For Each m As MfMake In Children
                If Not m.RangeDataCount(n1, n2) Then Exit Function
            Next m
        Else
            Exit Function
        End If
        RangeDataCount = True
    End Function

    ''' <summary>
    ''' Largest |dx(i) - xr(i)| over the first min(n, dn) points; starts at 0 and does no type
    ''' check.
    ''' </summary>
    Public Function MaxDisplacementX(ByVal xr() As Single, ByVal n As Integer) As Single

        Dim i As Integer
        Dim del As Single, dmax As Single
        If dn < n Then n = dn
        For i = 0 To n - 1
            del = Math.Abs(dx(i) - xr(i))
            If del > dmax Then dmax = del
        Next i
        MaxDisplacementX = dmax
    End Function
    ''' <summary>
    ''' Overwrites x of every line in the tree that has exactly n points and recalculates it with
    ''' CalcPoints(False); lines with other counts are left as they are.
    ''' </summary>
    Public Sub ReplaceX(ByVal xr() As Single, ByVal n As Integer)
        Dim i As Integer
        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If n = dn Then
                For i = 0 To dn - 1
                    dx(i) = xr(i)
                Next i
                CalcPoints(False)
                Exit Sub
            End If
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each m As MfMake In Children
                m.ReplaceX(xr, n)
            Next m
        End If
    End Sub

    '-----Activate DataSouce-----
    Public Function CanRetrieveDataSource() As Boolean
        ' True for a function figure whose first child is a data source holding at least one
        ' point.
        If FigType = modMain.FigTypeConstants.FIG_FUNC1 OrElse FigType = modMain.FigTypeConstants.FIG_FUNC2 Then
            ' With Option Strict Off any nonzero count converts to True.
            If ChildrenCount() Then
                If Children.Item(1).FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then
                    CanRetrieveDataSource = (Children.Item(1).DataCount > 0)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds a new line figure by mapping the data-source child's values into this figure's box:
    ''' dx(0), dy(0) is the origin, dx(1) sets width and dy(3) height. Returns Nothing when the
    ''' preconditions fail.
    ''' </summary>
    Public Function RetrieveDataSource() As MfMake
        Dim sx, sy As Single, i As Integer
        Dim xx, yy As Single
        Dim m1, m2 As MfMake
        If FigType <> modMain.FigTypeConstants.FIG_FUNC1 _
            And FigType <> modMain.FigTypeConstants.FIG_FUNC2 Then Exit Function
        If ChildrenCount() = 0 Then Exit Function
        If Children.Item(1).FigType <> modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
        '----- Initialize new m -----
        m2 = New MfMake
        ' m2 takes this figure's style through CopyStyle and is then turned into a plain line.
        CopyStyle(m2, Me)
        m2.FigType = modMain.FigTypeConstants.FIG_LINE '-----save basic figure data -----
        If ExchangeXY Then
            ' With ExchangeXY the data y range drives the horizontal scale and the x range the
            ' vertical one.
            sx = (dx(1) - dx(0)) / (fyMax - fyMin)
            sy = (dy(3) - dy(0)) / (fxMax - fxMin)
        Else
            ' E.g. dx(0) = 100, dx(1) = 300, fxMin = 0, fxMax = 10 gives sx = 20, so a value of
            ' 2.5 lands at 100 + 20 * 2.5 = 150.
            sx = (dx(1) - dx(0)) / (fxMax - fxMin)
            sy = (dy(3) - dy(0)) / (fyMax - fyMin)
        End If
        m1 = Children.Item(1)
        For i = 0 To m1.DataCount - 1
            If ExchangeXY Then
                If LogX Then
                    ' With a log axis the natural log of the value is offset by the axis minimum
                    ' unchanged, so that range is taken as already in log units.
                    xx = dx(0) + sx * (Math.Log(m1.DataY(i)) - fyMin)
                Else
                    xx = dx(0) + sx * (m1.DataY(i) - fyMin)
                End If
                If LogY Then
                    yy = dy(0) + sy * (Math.Log(m1(i)) - fxMin)
                Else
                    yy = dy(0) + sy * (m1(i) - fxMin)
                End If
            Else
                If LogX Then
                    xx = dx(0) + sx * (Math.Log(m1(i)) - fxMin)
                Else
                    xx = dx(0) + sx * (m1(i) - fxMin)
                End If
                If LogY Then
                    yy = dy(0) + sy * (Math.Log(m1.DataY(i)) - fyMin)
                Else
                    yy = dy(0) + sy * (m1.DataY(i) - fyMin)
                End If
            End If
            m2.AddData(xx, yy)
        Next i
        m2.CalcPoints()
        RetrieveDataSource = m2
    End Function


    ''' <summary>
    ''' Lines copy dx into a fresh xret of n items; 4 * n bytes because each Single is 4 bytes. A
    ''' plain group defers to its first child only, and other types leave xret and n untouched.
    ''' </summary>
    Public Sub RetrieveDataX(ByRef xret() As Single, ByRef n As Integer)
        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            n = dn
            ReDim xret(n - 1)
            RtlMoveMemorySS(xret(0), dx(0), 4 * n)
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            Children.Item(1).RetrieveDataX(xret, n)
        End If

    End Sub

    ''' <summary>
    ''' Adds y values into ycum and counts figures in ncum. With bAllowDiffX each point goes to the
    ''' first slot j whose xr(j) lies within xLimit, also counting in ycount(j); e.g. xr = {0, 1,
    ''' 2}, xLimit = 0.1 puts x = 1.05 into slot 1. Otherwise point i goes to slot i and ycount is
    ''' untouched.
    ''' </summary>
    Public Function CumulateDataY(ByRef xr() As Single _
        , ByRef ycum() As Single _
        , ByRef ycount() As Integer _
        , ByRef ncum As Integer _
        , ByVal n As Integer _
        , ByVal xLimit As Single _
        , ByVal bAllowDiffX As Boolean) As Boolean
        Dim i As Integer, j As Integer


        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If bAllowDiffX Then
                For i = 0 To dn - 1
                    For j = 0 To n - 1
                        If Math.Abs(xr(j) - dx(i)) <= xLimit Then
                            
                            ycum(j) += dy(i)
                            ycount(j) += 1
                            Exit For
                        End If
                    Next j
                    ' j equals n only when no slot matched; points already added stay in ycum and
                    ' ycount.
                    If j = n Then Return False
                Next i
                ncum += 1
            Else
                ' In fixed-slot mode a line shorter than n fails before adding anything.
                If n > dn Then Return False
                For i = 0 To n - 1
                    ycum(i) += dy(i)
                Next i
                ncum += 1
            End If
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each m As MfMake In Children
                If Not m.CumulateDataY(xr, ycum, ycount, ncum, n, xLimit, bAllowDiffX) Then Exit Function
            Next m
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Smallest point count among lines in the tree, 0 for other types; zero in nmin stands for
    ''' "not set yet", so children of 5 and 3 points give 3.
    ''' </summary>
    Public Function MinDataCount() As Integer
        Dim n, nmin As Integer
        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            MinDataCount = dn
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each m As MfMake In Children
                n = m.MinDataCount
                If nmin = 0 Then
                    nmin = n
                ElseIf n < nmin Then
                    nmin = n
                End If
            Next m
            MinDataCount = nmin
        Else
            MinDataCount = 0
        End If
    End Function


    ''' <summary>
    ''' Adds x and y of the first n points of each line into xcum and ycum; a line with fewer than n
    ''' points ends the walk with False.
    ''' </summary>
    Public Function CumulateDataXY(ByRef xcum() As Single _
        , ByRef ycum() As Single _
        , ByVal n As Integer _
        , ByRef ncum As Integer _
        ) As Boolean
        Dim i As Integer

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If n > dn Then Exit Function
            For i = 0 To n - 1
                xcum(i) += dx(i)
                ycum(i) += dy(i)
            Next i
            ncum += 1
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP AndAlso FundType = "" Then
            For Each m As MfMake In Children
                If Not m.CumulateDataXY(xcum, ycum, n, ncum) Then Exit Function
            Next m
        Else
            Exit Function
        End If

        CumulateDataXY = True
    End Function


    ''' <summary>
    ''' Same walk as CumulateDataXY for x alone.
    ''' </summary>
    Public Function CumulateDataX(ByRef xcum() As Single _
        , ByVal n As Integer _
        , ByRef ncum As Integer _
        ) As Boolean
        Dim i As Integer

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If n > dn Then Exit Function
            For i = 0 To n - 1
                xcum(i) += dx(i)
            Next i
            ncum += 1
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each m As MfMake In Children
                If Not m.CumulateDataX(xcum, n, ncum) Then Exit Function
            Next m
        Else
            Exit Function
        End If


        CumulateDataX = True
    End Function

    ''' <summary>
    ''' Adds squared deviations from ymean into yvar using the same slot matching as CumulateDataY;
    ''' sums are not divided here.
    ''' </summary>
    Public Function VarianceDataY(ByRef xr() As Single _
        , ByRef yvar() As Single _
        , ByRef ymean() As Single _
        , ByVal n As Integer _
        , ByVal xLimit As Single _
        , ByVal bAllowDiffX As Boolean) As Boolean
        Dim i As Integer, j As Integer, del As Double

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If bAllowDiffX Then
                For i = 0 To dn - 1
                    For j = 0 To n - 1
                        If Math.Abs(xr(j) - dx(i)) <= xLimit Then
                            del = dy(i) - ymean(j)
                            yvar(j) += del * del
              
                            Exit For
                        End If
                    Next j
                    ' A point with no matching slot ends with False, leaving earlier additions in
                    ' yvar.
                    If j = n Then Exit Function
                Next i
            Else

                If n > dn Then Exit Function
                For i = 0 To n - 1
                    del = dy(i) - ymean(i)
                    yvar(i) += del * del
                Next i
            End If
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each m As MfMake In Children
                If Not m.VarianceDataY(xr, yvar, ymean, n, xLimit, bAllowDiffX) Then Exit Function
            Next m
        Else
            Exit Function
        End If
        VarianceDataY = True
    End Function


    ''' <summary>
    ''' Adds squared deviations of the first n x and y values from xmean and ymean; lines shorter
    ''' than n fail.
    ''' </summary>
    Public Function VarianceDataXY(ByRef xvar() As Single _
    , ByRef xmean() As Single _
    , ByRef yvar() As Single _
    , ByRef ymean() As Single _
    , ByVal n As Integer _
    ) As Boolean
        Dim i As Integer, del As Double

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If n > dn Then Exit Function
            For i = 0 To n - 1
                del = dy(i) - ymean(i)
                yvar(i) += del * del
                del = dx(i) - xmean(i)
                xvar(i) += del * del
            Next i
        ElseIf FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each m As MfMake In Children
                If Not m.VarianceDataXY(xvar, xmean, yvar, ymean, n) Then Exit Function
            Next m
        Else
            Exit Function
        End If

        VarianceDataXY = True
    End Function

    ''' <summary>
    ''' A plain group whose line children are all single points or two-point lines that are exactly
    ''' vertical or horizontal; non-line children are skipped.
    ''' </summary>
    Public Function IsErrorBarGroup() As Boolean
        If FigType = modMain.FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    If m.FigType = modMain.FigTypeConstants.FIG_LINE Then
                        If m.DataCount = 2 Then
                            If m.StartX = m.TermX Or m.StartY = m.TermY Then Continue For
                            Exit Function
                        ElseIf m.DataCount <> 1 Then
                            Exit Function
                        End If
                    End If
                Next m
                IsErrorBarGroup = True
            End If
        End If
    End Function

    ''' <summary>
    ''' As IsErrorBarGroup, but two-point lines must be vertical (StartX equals TermX).
    ''' </summary>
    Public Function IsYErrorBarGroup() As Boolean
        If FigType = modMain.FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    If m.FigType = modMain.FigTypeConstants.FIG_LINE Then
                        If m.DataCount = 2 Then
                            If m.StartX = m.TermX Then Continue For
                            Exit Function
                        ElseIf m.DataCount <> 1 Then
                            Exit Function
                        End If
                    End If
                Next m
                IsYErrorBarGroup = True
            End If
        End If

    End Function


    ''' <summary>
    ''' Counts line graphs in a group whose FundType is empty or "bargraph". Each error-bar group
    ''' must be followed by a line whose point count mi fits the bar count ni as ni = mi or ni = 2 *
    ''' mi; e.g. 10 bars then a 5-point line count as one graph. Any mismatch returns 0, not a
    ''' partial count.
    ''' </summary>
    Public Function NumStdLineGraphs() As Integer
        Dim n, nst As Integer, i, ni, mi As Integer, m As MfMake
        If FigType = modMain.FigTypeConstants.FIG_GROUP Then
            ' Not binds looser than =, so this exits unless FundType is "" or "bargraph".
            If Not FundType = "" And Not FundType = "bargraph" Then Exit Function
            n = ChildrenCount()
            i = 1
            Do
                m = Children.Item(i)
                If m.IsErrorBarGroup Then
                    ni = m.ChildrenCount 'No of errorbars
                    i = i + 1
                    ' An error-bar group in last place, with no line after it, makes the result 0.
                    If i > n Then Exit Function
                    m = Children.Item(i)
                    If m.FigType <> modMain.FigTypeConstants.FIG_LINE Then Exit Function
                    mi = m.DataCount
                    If ni <> mi And ni <> 2 * mi Then Exit Function
                    i = i + 1
                    nst = nst + 1
                ElseIf m.FigType = modMain.FigTypeConstants.FIG_LINE Then
                    i = i + 1
                    nst = nst + 1
                Else
                    Exit Function
                End If
            Loop While i <= n
            NumStdLineGraphs = nst
        End If
    End Function

End Class
