' Rebuilds a figure that traces where a user-entered function of X and Y equals zero. The function
' is sampled on a square grid, and each grid cell yields short segments where the sign changes or
' where grid points are exactly zero. The segments are then chained into polylines that become
' children of the figure. An optional loop expression repeats the tracing once per value of a loop
' variable and groups each pass's polylines. Finally every polyline is rescaled from data
' coordinates into the figure's rectangle, optionally through a logarithm and with X and Y
' swapped. A placeholder item keeps the figure's place in the page collection while it is rebuilt.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Windows

Partial Module modMain

    ''' <summary>
    ''' gg is both input and output: its expression strings drive the calculation, and its Children
    ''' collection is cleared and refilled with the traced polylines. The method returns early, with
    ''' gg back in place but without children, when the sampling range or the display range has zero
    ''' width.
    ''' </summary>
    Sub UpdateImplicitFunc2(ByRef gg As MfMake)

        Dim buf As MfMake
        Dim xx As Double
        Dim yy As Double
        Dim i As Integer
        Dim j As Integer
        Dim Func As Object
        Dim XFunc As String
        Dim XFdef As String
        Dim minstr_ As String
        Dim maxstr_ As String
        Dim minx As Double
        Dim miny As Double
        Dim maxx As Double
        Dim maxy As Double
        Dim dx As Double
        Dim dy As Double
        Dim nx As Integer
        Dim loopvar As String
        Dim loopstart As Double
        Dim loopincr As Double
        Dim loopend As Double
        Dim loopval As Double
        Dim nloops As Integer
        Dim bfstr As String
        Dim alstr As String
        Dim comstr As String
        Dim agg As MfMake
        Dim agg2 As MfMake
        Dim xa As Double
        Dim ya As Double
        Dim xb As Double
        Dim yb As Double
        Dim xc As Double
        Dim yc As Double
        Dim xd As Double
        Dim yd As Double
        ' Segments found in one loop pass. Used marks a segment that has already been chained into
        ' a polyline, so no segment is drawn twice.
        Dim lines() As LineCum
        Dim nl As Integer
        ' Bit flags for the cell edges the function crosses: 1 is the lower row edge (j), 2 is the
        ' upper row edge (j+1), 4 is the left column edge (i) and 8 is the right column edge
        ' (i+1).
        Dim used As Integer
        Dim thisk As Integer
        Dim kmax As Integer
        Dim xn As Double
        Dim yn As Double
        Dim ss As Double
        Dim smax As Double
        ' These are set only on the explicit-limits branch, so the logarithmic rescaling of data
        ' never happens when AutoRange is on.
        Dim LogX, LogY As Boolean
        Dim exchxy As Boolean
        Dim xminbuf, xmaxbuf, yminbuf, ymaxbuf As Single
        Dim xfact, yfact, xshift, yshift As Single

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Every exit path, including this handler, must re-add gg before the placeholder and
        ' remove the placeholder, otherwise the figure drops out of the page.
        On Error GoTo L2
        VarClear()

        ' The grid loops assign xx and yy right before each Eval of the function string, so
        ' sharing them under the names X and Y is what lets the expression see the current grid
        ' point.
        NumShared("X", xx)
        NumShared("Y", yy)

        ' The placeholder goes in right after gg, and then gg is taken out, so buf marks gg's
        ' position. Items added before buf land where gg was, and the final AddMfItemBefore puts
        ' gg back there. If gg was not in the collection, buf is simply appended.
        buf = New MfMake
        If MfCollection(MfPage).Exists(gg.Key) Then
            AddMfItemAfter(buf, gg)
            RemoveMfItem(gg, False)
        Else
            AddMfItem(buf)
        End If

        loopvar = ""

        With gg
            ' Clearing the children first keeps polylines from an earlier run from surviving,
            ' including on the early-exit paths.
            .DeleteChildren()
            alstr = Trim(.AfterLoop)
            comstr = Trim(.MainLoop)
            bfstr = Trim(.BeforeLoop)

            ' The BeforeLoop string runs once, before the loop expression is parsed, so it can
            ' define values the loop bounds use.
            If Len(bfstr) Then
                Eval(bfstr)
            End If
            If Len(comstr) Then
                ' GetLoop returning True means comstr gave a variable name and a start, increment
                ' and end. nloops is used only as a flag, not as a count. Without a loop, the
                ' fixed 1 to 1 range gives exactly one pass.
                If GetLoop(comstr, loopvar, loopstart, loopincr, loopend) Then
                    nloops = 1
                Else
                    loopstart = 1
                    loopincr = 1
                    loopend = 1
                    nloops = 0
                End If
            Else
                loopstart = 1
                loopincr = 1
                loopend = 1
                nloops = 0
            End If
        End With

        loopval = loopstart
        ' The test follows the sign of the increment. For example, start 5, increment -1 and end 1
        ' run the values 5, 4, 3, 2 and 1.
        Do While ((loopincr >= 0 And loopval <= loopend) Or (loopincr < 0 And loopval >= loopend))
            If nloops Then
                ' The loop variable is set first so that the AfterLoop string and the range,
                ' point-count and function strings evaluated below can depend on it.
                NumSet(loopvar, loopval)
            End If
            ' The AfterLoop string runs at the start of every pass, not after the loop.
            If Len(alstr) Then Eval(alstr)

            With gg
                minstr_ = .MinStr
                ' The first GetParam result from MinStr is used as the minimum x and the second as
                ' the minimum y. MaxStr is read the same way.
                minx = Eval(GetParam(minstr_)).Real
                miny = Eval(GetParam(minstr_)).Real
                maxstr_ = .MaxStr
                maxx = Eval(GetParam(maxstr_)).Real
                maxy = Eval(GetParam(maxstr_)).Real
                ' A zero-width range would make dx or dy zero. The figure is put back in place,
                ' without children, and the method exits.
                If minx = maxx Or miny = maxy Then
                    AddMfItemBefore(gg, buf)
                    RemoveMfItem(buf)
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    Exit Sub
                End If
                ' nx is the number of cells per side, so the grid holds (nx+1) by (nx+1) samples.
                ' For example, nx = 4 over x from 0 to 2 gives dx = 0.5 and samples at 0, 0.5, 1,
                ' 1.5 and 2. Option Strict Off lets the Double convert implicitly to Integer.
                nx = Eval(.PointStr).Real
                dx = (maxx - minx) / nx
                dy = (maxy - miny) / nx
                XFdef = .XFuncStr

                ' The converted string is what gets evaluated at each grid point.
                XFunc = ConvImplicitFunc(XFdef)
            End With

            ' Func is re-dimensioned on each pass with indices 0 to nx in both directions,
            ' matching the sample count.
            ReDim Func(nx, nx)
            ' The segment list restarts empty on every pass, so each pass's polylines use only
            ' that pass's samples.
            Erase lines
            nl = 0

            For i = 0 To nx
                xx = minx + dx * i
                For j = 0 To nx
                    yy = miny + dy * j
                    ' Only the real part of the evaluated value is kept.
                    Func(i, j) = Eval(XFunc).Real
                Next
            Next

            ' Each cell spans samples i to i+1 and j to j+1.
            For i = 0 To nx - 1
                For j = 0 To nx - 1
                    used = 0
                    ' A strictly negative product means a sign change along the lower edge. Linear
                    ' interpolation places the crossing there. For example, values -1 and 3 give
                    ' xa = minx + dx*i + dx*0.25. An exact zero at a corner is not caught here and
                    ' is handled below.
                    If Func(i, j) * Func(i + 1, j) < 0 Then
                        used = used Or 1
                        xa = minx + dx * i - dx * Func(i, j) / (Func(i + 1, j) - Func(i, j))
                        ya = miny + dy * j
                    End If
                    ' Same interpolation along the upper edge, at row j+1.
                    If Func(i, j + 1) * Func(i + 1, j + 1) < 0 Then
                        used = used Or 2
                        xb = minx + dx * i - dx * Func(i, j + 1) / (Func(i + 1, j + 1) - Func(i, j + 1))
                        yb = miny + dy * (j + 1)
                    End If
                    ' Along the left edge, at column i, interpolating in y.
                    If Func(i, j) * Func(i, j + 1) < 0 Then
                        used = used Or 4
                        xc = minx + i * dx
                        yc = miny + dy * j - dy * Func(i, j) / (Func(i, j + 1) - Func(i, j))
                    End If
                    ' Along the right edge, at column i+1. Adjacent cells compute a shared edge's
                    ' crossing with identical expressions, so the coordinates match exactly.
                    If Func(i + 1, j) * Func(i + 1, j + 1) < 0 Then
                        used = used Or 8
                        yd = miny + dy * j - dy * Func(i + 1, j) / (Func(i + 1, j + 1) - Func(i + 1, j))
                        xd = minx + dx * (i + 1)
                    End If

                    ' If/ElseIf picks the first zero corner in the order (i,j), (i,j+1), (i+1,j),
                    ' (i+1,j+1). Segments go from that corner to later zero corners and to
                    ' crossings on the two edges away from it. A zero corner's own edges have a
                    ' zero product, so they never carry a strict crossing.
                    If Func(i, j) = 0 Then
                        If Func(i + 1, j) = 0 Then
                            ' The array grows by ReDim Preserve whenever the count reaches a
                            ' multiple of C_NMAXSER, and its earlier elements are kept.
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).Used = 0
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + j * dy
                            lines(nl).x2 = minx + (i + 1) * dx
                            lines(nl).y2 = miny + j * dy
                            nl = nl + 1
                        End If
                        If Func(i + 1, j + 1) = 0 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).Used = 0
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + j * dy
                            lines(nl).x2 = minx + (i + 1) * dx
                            lines(nl).y2 = miny + (j + 1) * dy
                            nl = nl + 1
                        End If
                        If Func(i, j + 1) = 0 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).Used = 0
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + j * dy
                            lines(nl).x2 = minx + i * dx
                            lines(nl).y2 = miny + (j + 1) * dy
                            nl = nl + 1
                        End If
                        If used And 2 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + j * dy
                            lines(nl).x2 = xb
                            lines(nl).y2 = yb
                            nl = nl + 1
                        End If
                        If used And 8 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + j * dy
                            lines(nl).x2 = xd
                            lines(nl).y2 = yd
                            nl = nl + 1
                        End If
                    ElseIf Func(i, j + 1) = 0 Then
                        If Func(i + 1, j) = 0 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + (j + 1) * dy
                            lines(nl).x2 = minx + (i + 1) * dx
                            lines(nl).y2 = miny + j * dy
                            nl = nl + 1
                        End If
                        If Func(i + 1, j + 1) = 0 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + (j + 1) * dy
                            lines(nl).x2 = minx + (i + 1) * dx
                            lines(nl).y2 = miny + (j + 1) * dy
                            nl = nl + 1
                        End If
                        If used And 1 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + (j + 1) * dy
                            lines(nl).x2 = xa
                            lines(nl).y2 = ya
                            nl = nl + 1
                        End If
                        If used And 8 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + i * dx
                            lines(nl).y1 = miny + (j + 1) * dy
                            lines(nl).x2 = xd
                            lines(nl).y2 = yd
                            nl = nl + 1
                        End If
                    ElseIf Func(i + 1, j) = 0 Then
                        If Func(i + 1, j + 1) = 0 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + (i + 1) * dx
                            lines(nl).y1 = miny + j * dy
                            lines(nl).x2 = minx + (i + 1) * dx
                            lines(nl).y2 = miny + (j + 1) * dy
                            nl = nl + 1
                        End If
                        If used And 2 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + (i + 1) * dx
                            lines(nl).y1 = miny + j * dy
                            lines(nl).x2 = xb
                            lines(nl).y2 = yb
                            nl = nl + 1
                        End If
                        If used And 4 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + (i + 1) * dx
                            lines(nl).y1 = miny + j * dy
                            lines(nl).x2 = xc
                            lines(nl).y2 = yc
                            nl = nl + 1
                        End If
                    ElseIf Func(i + 1, j + 1) = 0 Then
                        If used And 1 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + (i + 1) * dx
                            lines(nl).y1 = miny + (j + 1) * dy
                            lines(nl).x2 = xa
                            lines(nl).y2 = ya
                            nl = nl + 1
                        End If
                        If used And 4 Then
                            If nl Mod C_NMAXSER = 0 Then
                                ReDim Preserve lines(nl + C_UMAXSER)
                            End If
                            lines(nl).x1 = minx + (i + 1) * dx
                            lines(nl).y1 = miny + (j + 1) * dy
                            lines(nl).x2 = xc
                            lines(nl).y2 = yc
                            nl = nl + 1
                        End If
                    Else
                        ' With no zero corner, the bit sum names the crossed edges. 3 is lower and
                        ' upper, 5 is lower and left, 9 is lower and right, 6 is upper and left,
                        ' 10 is upper and right, and 12 is left and right. Any other value adds no
                        ' segment.
                        Select Case used
                            Case 3
                                If nl Mod C_NMAXSER = 0 Then
                                    ReDim Preserve lines(nl + C_UMAXSER)
                                End If
                                lines(nl).x1 = xa
                                lines(nl).y1 = ya
                                lines(nl).x2 = xb
                                lines(nl).y2 = yb
                                nl = nl + 1
                            Case 5
                                If nl Mod C_NMAXSER = 0 Then
                                    ReDim Preserve lines(nl + C_UMAXSER)
                                End If
                                lines(nl).x1 = xa
                                lines(nl).y1 = ya
                                lines(nl).x2 = xc
                                lines(nl).y2 = yc

                                nl = nl + 1
                            Case 9
                                If nl Mod C_NMAXSER = 0 Then
                                    ReDim Preserve lines(nl + C_UMAXSER)
                                End If
                                lines(nl).x1 = xa
                                lines(nl).y1 = ya
                                lines(nl).x2 = xd
                                lines(nl).y2 = yd

                                nl = nl + 1
                            Case 6
                                If nl Mod C_NMAXSER = 0 Then
                                    ReDim Preserve lines(nl + C_UMAXSER)
                                End If
                                lines(nl).x1 = xb
                                lines(nl).y1 = yb
                                lines(nl).x2 = xc
                                lines(nl).y2 = yc
                                nl = nl + 1
                            Case 10
                                If nl Mod C_NMAXSER = 0 Then
                                    ReDim Preserve lines(nl + C_UMAXSER)
                                End If
                                lines(nl).x1 = xb
                                lines(nl).y1 = yb
                                lines(nl).x2 = xd
                                lines(nl).y2 = yd
                                nl = nl + 1
                            Case 12
                                If nl Mod C_NMAXSER = 0 Then
                                    ReDim Preserve lines(nl + C_UMAXSER)
                                End If
                                lines(nl).x1 = xc
                                lines(nl).y1 = yc
                                lines(nl).x2 = xd
                                lines(nl).y2 = yd
                                nl = nl + 1
                            ' All four edges are crossed. The lower crossing is paired with the
                            ' upper one and the left with the right, giving two segments.
                            Case 15
                                If nl Mod C_NMAXSER = 0 Then
                                    ReDim Preserve lines(nl + C_UMAXSER)
                                End If
                                lines(nl).x1 = xa
                                lines(nl).y1 = ya
                                lines(nl).x2 = xb
                                lines(nl).y2 = yb
                                nl = nl + 1
                                If nl Mod C_NMAXSER = 0 Then
                                    ReDim Preserve lines(nl + C_UMAXSER)
                                End If
                                lines(nl).x1 = xc
                                lines(nl).y1 = yc
                                lines(nl).x2 = xd
                                lines(nl).y2 = yd
                                nl = nl + 1
                        End Select
                    End If
                Next
            Next
            ' Figures are built only when this pass found at least one segment.
            If nl > 0 Then
                If nloops Then
                    ' With a loop, each pass gets its own group under gg. The group carries gg's
                    ' style and copies of gg's first four data points.
                    agg = New MfMake
                    CopyStyle(agg, gg)
                    agg.FigType = FigTypeConstants.FIG_GROUP
                    With gg
                        agg.AddData(.DataX(0), .DataY(0))
                        agg.AddData(.DataX(1), .DataY(1))
                        agg.AddData(.DataX(2), .DataY(2))
                        agg.AddData(.DataX(3), .DataY(3))
                    End With
                    agg.CalcPoints()
                    gg.Children.Add(agg)
                    agg.MfParent = gg
                Else
                    ' Without a loop, the polylines attach directly to gg.
                    agg = gg
                End If

                ' This first polyline object is never used: segment 0 is always unused when i = 0,
                ' and i > 0 fails there, so it is replaced.
                agg2 = New MfMake
                CopyStyle(agg2, gg)
                agg2.FigType = FigTypeConstants.FIG_LINE
                i = 0
                ' Each still-unused segment starts a new polyline. Every segment below index i is
                ' already used, either as an earlier start or absorbed into a chain.
                Do While i < nl
                    If lines(i).Used = 0 Then
                        If i > 0 Then
                            ' The finished polyline counts as closed when its first and last
                            ' points coincide exactly. It then goes into the page collection
                            ' before buf and becomes a child of agg.
                            agg2.Closed = (agg2.StartX = agg2.TermX And agg2.StartY = agg2.TermY)
                            agg2.CalcPoints()
                            AddMfItemBefore(agg2, buf)
                            agg.Children.Add(agg2)
                            agg2.MfParent = agg
                        End If

                        agg2 = New MfMake
                        agg2.FigType = FigTypeConstants.FIG_LINE
                        CopyStyle(agg2, gg)

                        lines(i).Used = 1
                        agg2.AddData(lines(i).x1, lines(i).y1)
                        agg2.AddData(lines(i).x2, lines(i).y2)

                        ' The chain grows forward from the starting segment's second endpoint.
                        xx = lines(i).x2
                        yy = lines(i).y2
                        thisk = i

                        Do
                            kmax = -1
                            ' The search starts at i+1 because every lower index is already used.
                            For j = i + 1 To nl - 1
                                If lines(j).Used = 0 Then
                                    ' Exact equality is enough because neighbouring cells compute
                                    ' shared crossing points with identical expressions. When the
                                    ' match is at the candidate's second endpoint, the chain
                                    ' continues from its first endpoint.
                                    If lines(j).x1 = xx And lines(j).y1 = yy Then
                                        ' Among segments touching the current end, the one with
                                        ' the largest naiseki value against the last segment in
                                        ' the chain wins.
                                        ss = naiseki(lines(thisk), lines(j))
                                        If kmax < 0 Or ss > smax Then
                                            kmax = j
                                            xn = lines(j).x2
                                            yn = lines(j).y2
                                            smax = ss
                                        End If
                                    ElseIf lines(j).x2 = xx And lines(j).y2 = yy Then
                                        ss = naiseki(lines(thisk), lines(j))
                                        If kmax < 0 Or ss > smax Then
                                            kmax = j
                                            xn = lines(j).x1
                                            yn = lines(j).y1
                                            smax = ss
                                        End If
                                    End If
                                End If
                            Next
                            ' The chain stops when no unused segment touches its end.
                            If kmax < 0 Then Exit Do
                            lines(kmax).Used = 1
                            agg2.AddData(xn, yn)
                            xx = xn
                            yy = yn
                            thisk = kmax
                        Loop

                        'Starting from the other end
                        xx = lines(i).x1
                        ' The same search runs again from the starting segment's first endpoint,
                        ' extending the chain backward.
                        yy = lines(i).y1
                        thisk = i

                        Do
                            kmax = -1
                            For j = i + 1 To nl - 1
                                If lines(j).Used = 0 Then
                                    If lines(j).x1 = xx And lines(j).y1 = yy Then
                                        ss = naiseki(lines(thisk), lines(j))
                                        If kmax < 0 Or ss > smax Then
                                            kmax = j
                                            xn = lines(j).x2
                                            yn = lines(j).y2
                                            smax = ss
                                        End If
                                    ElseIf lines(j).x2 = xx And lines(j).y2 = yy Then
                                        ss = naiseki(lines(thisk), lines(j))
                                        If kmax < 0 Or ss > smax Then
                                            kmax = j
                                            xn = lines(j).x1
                                            yn = lines(j).y1
                                            smax = ss
                                        End If
                                    End If
                                End If
                            Next
                            If kmax < 0 Then Exit Do
                            lines(kmax).Used = 1
                            ' Points are prepended, so the polyline's point order stays continuous
                            ' from one end to the other.
                            agg2.InsertData(0, xn, yn)
                            xx = xn
                            yy = yn
                            thisk = kmax
                        Loop
                    End If
                    i = i + 1
                Loop
                ' The last polyline is flushed here because the loop flushes only when a new one
                ' starts.
                agg2.Closed = (agg2.StartX = agg2.TermX And agg2.StartY = agg2.TermY)
                agg2.CalcPoints()
                AddMfItemBefore(agg2, buf)
                agg.Children.Add(agg2)
                agg2.MfParent = agg
                ' The group goes into the collection after its polylines, also ahead of buf.
                If nloops Then
                    AddMfItemBefore(agg, buf)
                End If
            End If
            ' Floating-point accumulation decides the final pass. The loop ends once loopval
            ' passes loopend.
            loopval += loopincr
        Loop
        With gg
            ' With AutoRange, the display bounds are the union of all polylines' extents, nested
            ' one level deeper when groups exist. The ±1e33 sentinels are replaced by the first
            ' child's values.
            If .AutoRange Then
                xminbuf = 1.0E+33
                yminbuf = 1.0E+33
                xmaxbuf = -1.0E+33
                ymaxbuf = -1.0E+33
                If nloops Then
                    For Each agg In .Children
                        For Each agg2 In agg.Children
                            With agg2
                                If .MinX < xminbuf Then xminbuf = .MinX
                                If .MaxX > xmaxbuf Then xmaxbuf = .MaxX
                                If .MinY < yminbuf Then yminbuf = .MinY
                                If .MaxY > ymaxbuf Then ymaxbuf = .MaxY
                            End With
                        Next
                    Next
                Else
                    For Each agg2 In .Children
                        With agg2
                            If .MinX < xminbuf Then xminbuf = .MinX
                            If .MaxX > xmaxbuf Then xmaxbuf = .MaxX
                            If .MinY < yminbuf Then yminbuf = .MinY
                            If .MaxY > ymaxbuf Then ymaxbuf = .MaxY
                        End With
                    Next
                End If
            Else
                ' Explicit limits are logged here when log axes are on, so the data must be logged
                ' the same way below.
                If .LogX Then
                    xminbuf = Math.Log(Eval(.LimX1Str).Real)
                    xmaxbuf = Math.Log(Eval(.LimX2Str).Real)
                    LogX = True
                Else
                    xminbuf = Eval(.LimX1Str).Real
                    xmaxbuf = Eval(.LimX2Str).Real
                End If
                If .LogY Then
                    yminbuf = Math.Log(Eval(.LimY1Str).Real)
                    ymaxbuf = Math.Log(Eval(.LimY2Str).Real)
                    LogY = True
                Else
                    yminbuf = Eval(.LimY1Str).Real
                    ymaxbuf = Eval(.LimY2Str).Real
                End If
            End If
            ' For example, if every traced curve is horizontal, yminbuf equals ymaxbuf and the
            ' scale factor would divide by zero, so the figure is restored without children.
            If xminbuf = xmaxbuf Or yminbuf = ymaxbuf Then
                .DeleteChildren()
                AddMfItemBefore(gg, buf)
                RemoveMfItem(buf)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End If

            ' With the axes exchanged, data x is mapped onto the vertical extent (MaxY to MinY)
            ' and data y onto MinX to MaxX. SwapDataXY after scaling then moves each into place.
            If (.ExchangeXY) Then
                xshift = .MaxY
                yshift = .MinX

                xfact = (.MinY - .MaxY) / (xmaxbuf - xminbuf)
                yfact = (.MaxX - .MinX) / (ymaxbuf - yminbuf)
                exchxy = True
            Else
                ' Data xmin maps to MinX and xmax to MaxX. Y is inverted: with MinY 0, MaxY 100
                ' and data y from 0 to 10, yfact is -10, so y = 10 maps to 0 and y = 0 maps to
                ' 100.
                xshift = .MinX
                yshift = .MaxY

                xfact = (.MaxX - .MinX) / (xmaxbuf - xminbuf)
                yfact = (.MinY - .MaxY) / (ymaxbuf - yminbuf)

            End If

            ' Every polyline gets x' = xshift + xfact*(x - xminbuf), and likewise for y. The four
            ' branches differ only in which coordinates are logged first.
            If nloops Then
                For Each agg In .Children
                    For Each agg2 In agg.Children
                        If LogX Then
                            If LogY Then
                                With agg2
                                    For i = 0 To .DataCount - 1
                                        ' Math.Log returns NaN for negative data and negative
                                        ' infinity for zero, and these values flow into the
                                        ' points.
                                        .DataX(i) = xshift + xfact * (Math.Log(.DataX(i)) - xminbuf)
                                        .DataY(i) = yshift + yfact * (Math.Log(.DataY(i)) - yminbuf)
                                    Next
                                    If exchxy Then
                                        ' The swap must follow scaling, because the factors were
                                        ' built for the pre-swap coordinates.
                                        .SwapDataXY()
                                    End If
                                    ' Points are recalculated after the data is rewritten.
                                    .CalcPoints()
                                End With
                            Else
                                With agg2
                                    For i = 0 To .DataCount - 1
                                        .DataX(i) = xshift + xfact * (Math.Log(.DataX(i)) - xminbuf)
                                        .DataY(i) = yshift + yfact * (.DataY(i) - yminbuf)
                                    Next
                                    If exchxy Then
                                        .SwapDataXY()
                                    End If
                                    .CalcPoints()
                                End With
                            End If
                        Else
                            If LogY Then
                                With agg2
                                    For i = 0 To .DataCount - 1
                                        .DataX(i) = xshift + xfact * (.DataX(i) - xminbuf)
                                        .DataY(i) = yshift + yfact * (Math.Log(.DataY(i)) - yminbuf)
                                    Next
                                    If exchxy Then
                                        .SwapDataXY()
                                    End If
                                    .CalcPoints()
                                End With
                            Else
                                With agg2
                                    For i = 0 To .DataCount - 1
                                        .DataX(i) = xshift + xfact * (.DataX(i) - xminbuf)
                                        .DataY(i) = yshift + yfact * (.DataY(i) - yminbuf)
                                    Next
                                    If exchxy Then
                                        .SwapDataXY()
                                    End If
                                    .CalcPoints()
                                End With
                            End If
                        End If
                    Next
                Next
            Else
                ' The single-pass case: polylines hang directly under gg.
                For Each agg2 In .Children
                    If LogX Then
                        If LogY Then
                            With agg2
                                For i = 0 To .DataCount - 1
                                    .DataX(i) = xshift + xfact * (Math.Log(.DataX(i)) - xminbuf)
                                    .DataY(i) = yshift + yfact * (Math.Log(.DataY(i)) - yminbuf)
                                Next
                                If exchxy Then
                                    .SwapDataXY()
                                End If
                                .CalcPoints()
                            End With
                        Else
                            With agg2
                                For i = 0 To .DataCount - 1
                                    .DataX(i) = xshift + xfact * (Math.Log(.DataX(i)) - xminbuf)
                                    .DataY(i) = yshift + yfact * (.DataY(i) - yminbuf)
                                Next
                                If exchxy Then
                                    .SwapDataXY()
                                End If
                                .CalcPoints()
                            End With
                        End If
                    Else
                        If LogY Then
                            With agg2
                                For i = 0 To .DataCount - 1
                                    .DataX(i) = xshift + xfact * (.DataX(i) - xminbuf)
                                    .DataY(i) = yshift + yfact * (Math.Log(.DataY(i)) - yminbuf)
                                Next
                                If exchxy Then
                                    .SwapDataXY()
                                End If
                                .CalcPoints()
                            End With
                        Else
                            With agg2
                                For i = 0 To .DataCount - 1
                                    .DataX(i) = xshift + xfact * (.DataX(i) - xminbuf)
                                    .DataY(i) = yshift + yfact * (.DataY(i) - yminbuf)
                                Next
                                If exchxy Then
                                    .SwapDataXY()
                                End If
                                .CalcPoints()
                            End With
                        End If
                    End If
                Next
            End If
        End With

        If nloops Then
            ' If only one group holds polylines, for example when the loop produced segments in
            ' just one pass, that group is dissolved and its polylines are moved under gg.
            ' Children is indexed from 1.
            If gg.ChildrenCount = 1 Then
                agg = gg.Children(1)
                agg.MfParent = Nothing
                gg.Children.Clear()
                For Each agg2 In agg.Children
                    gg.Children.Add(agg2)
                    agg2.MfParent = gg
                Next
                ' The emptied group was added to the page collection, so it is removed from there
                ' too.
                RemoveMfItem(agg)
            End If
        End If

        ' gg returns to its original position, and the placeholder goes.
        AddMfItemBefore(gg, buf)
        RemoveMfItem(buf)
        VarClear()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub

' buf is still Nothing if the error came before the placeholder was created, and then nothing is
' restored. The Exists check keeps gg from being added twice when the error came after it was
' already re-added.
L2:     VarClear()
        If buf IsNot Nothing Then
            If Not MfCollection(MfPage).Exists(gg.Key) Then AddMfItemBefore(gg, buf)
            RemoveMfItem(buf)
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' The message joins the error description with the last DLL error code.
        GMsgBox(Err.Description & "<BR>" & Err.LastDllError)

    End Sub

End Module
