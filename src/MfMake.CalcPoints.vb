' Rebuilds a figure's sampled points from its stored coordinates and settings, choosing the method
' by FigType. Line figures drop repeated points. Bezier and spline curves are sampled evenly by
' chord length. Function figures evaluate expression strings through modMain, with optional
' clipping to limit ranges. Fundamental and group figures copy their points straight into zpx, zpy
' and zpp. The function cases depend on a fixed order of evaluation: the before-loop string runs
' once, then for each loop value the loop variable is set and the after-loop string runs, and only
' then are limits, ranges and sample values read. When NoParent is not False and
' bNoUpdateConnection is False, the new end points are passed to neighbouring figures through
' SetStart and SetTerm.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class MfMake

    ''' <summary>
    ''' Passing True for bNoUpdateConnection changes none of the sampling; it only skips the
    ''' SetStart and SetTerm calls on MfNext, MfPrev and MfTail at the end. The method takes no
    ''' point arrays: it reads dx, dy and dn from the instance and writes results through SetLine,
    ''' or directly into zpx, zpy, zpp and zn.
    ''' </summary>
    Public Sub CalcPoints(Optional ByVal bNoUpdateConnection As Boolean = False)
        Dim idx As Integer
        Dim seg As Integer
        Dim count As Integer
        Dim total As Single
        Dim stepLen As Single
        Dim segDx As Single
        Dim segDy As Single
        Dim bezT As Single
        Dim qx As Single
        Dim qy As Single
        Dim minVal As Single
        Dim maxVal As Single
        Dim valX As Double
        Dim valT As Double
        Dim valY As Double
        Dim isClosed As Boolean
        Dim loopName As String
        Dim loopStep As Double
        Dim loopFrom As Double
        Dim loopTo As Double
        ' tx and ty collect the sampled points before SetLine receives them. The line case sizes
        ' them once, with room for dn entries. The curve loops grow them in blocks, reallocating
        ' whenever pointCount reaches a multiple of BIN100.
        Dim tx() As Single
        Dim ty() As Single
        Dim loopVal As Double
        Dim beforeStr As String
        Dim loopStr As String
        Dim afterStr As String
        Dim bezCount As Integer
        Dim bezLen() As Single
        Dim segLen() As Single
        Dim splX2() As Single
        Dim splY2() As Single
        ' 1.0E+33 marks an end direction that no vector flag has set. Later the test startDx <
        ' unsetVec tells a computed direction apart from an untouched one.
        Dim unsetVec As Single
        Dim startDx As Single
        Dim startDy As Single
        Dim endDx As Single
        Dim endDy As Single
        Dim vecLen As Single
        Dim xExpr As String
        Dim yExpr As String
        Dim simpleArcMode As Boolean
        Dim pointCount As Integer
        Dim closeX As Single
        Dim closeY As Single
        Dim inRange As Boolean
        Dim prevX As Double
        Dim prevY As Double
        Dim crossX As Double
        Dim crossY As Double
        Dim clipX1 As Double
        Dim clipX2 As Double
        Dim clipY1 As Double
        Dim clipY2 As Double
        Dim xTest As Double
        Dim yTest As Double
        Dim crossed As Integer
        Dim limX1 As Double
        Dim limX2 As Double
        Dim limY1 As Double
        Dim limY2 As Double
        Dim clipAx As Double
        Dim clipAy As Double
        Dim clipBx As Double
        Dim clipBy As Double
        Dim plotSum As Boolean
        ' When PLOTSUM is non-zero, sumY holds one running total per sample index, summed over
        ' every pass of the loop variable.
        Dim sumY() As Single
        Dim yShift As Single

        ' Data-source figures have no outline, and with no control points there is nothing to
        ' compute. Both cases return before bInCalcPoints is touched.
        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        If dn = 0 Then Exit Sub

        ' Any run-time error jumps to L6, which only clears bInCalcPoints, so later calls are not locked out.
        ' No error reaches the caller.
        On Error GoTo L6

        ' bInCalcPoints marks a calculation in progress. A nested call that arrives while it is set returns
        ' at once, so a call that comes back to this figure during the neighbour updates at the
        ' end does nothing. Every exit path below clears it again.
        If bInCalcPoints Then Exit Sub
        bInCalcPoints = True

        IsBroken = False

        ' With From and To both 1 and Step 1, the For loops in the function cases run exactly once
        ' when there is no loop string. The PLOTSUM path restores these values after its summing
        ' pass for the same reason.
        loopTo = 1
        loopFrom = 1
        loopStep = 1

        ' MfHead.Closed is read only while zn is still positive, which means before zn is cleared
        ' below. If zn is already 0, isClosed stays False, and the closing link to MfTail at the
        ' end of the method is skipped.
        If zn > 0 Then
            isClosed = MfHead.Closed
        End If

        ' The bounds start at the first entry and widen over the first dn entries. ElseIf is
        ' enough here, because a value above the running maximum can never also be below the
        ' running minimum. For example, x values 4, 1, 9 give dxmin 1 and dxmax 9.
        dxmin = dx(0)
        dxmax = dx(0)
        dymin = dy(0)
        dymax = dy(0)
        For idx = 0 To dn - 1
            If dx(idx) > dxmax Then
                dxmax = dx(idx)
            ElseIf dx(idx) < dxmin Then
                dxmin = dx(idx)
            End If
            If dy(idx) > dymax Then
                dymax = dy(idx)
            ElseIf dy(idx) < dymin Then
                dymin = dy(idx)
            End If
        Next idx
        ' zn is cleared before any case runs. The fundamental and group case then rebuilds zpx,
        ' zpy and zpp from index 0 by counting zn up again.
        zn = 0

        Select Case FigType

            Case modMain.FigTypeConstants.FIG_LINE
                dnn = dn
                ' At most dn points can survive, so dn slots are enough. A point is kept when its
                ' x or its y differs from the entry just before it, so only consecutive repeats
                ' are dropped. For example, (0,0),(0,0),(5,0),(0,0) keeps three points; the last
                ' (0,0) stays because it differs from (5,0).
                ReDim tx(dn - 1)
                ReDim ty(dn - 1)
                tx(0) = dx(0)
                ty(0) = dy(0)
                pointCount = 1
                For idx = 1 To dn - 1
                    If dx(idx) <> dx(idx - 1) Then
                        tx(pointCount) = dx(idx)
                        ty(pointCount) = dy(idx)
                        pointCount = pointCount + 1
                    ElseIf dy(idx) <> dy(idx - 1) Then
                        tx(pointCount) = dx(idx)
                        ty(pointCount) = dy(idx)
                        pointCount = pointCount + 1
                    End If
                Next idx
                ' Only the first pointCount entries are passed as meaningful. When repeats were
                ' dropped, the arrays are longer than that count.
                SetLine(tx, ty, pointCount)

            Case modMain.FigTypeConstants.FIG_CURVE

                If FundType = "bezier" Then
                    ' bezCount keeps only the whole cubic pieces: one start point plus three
                    ' points per piece. For dn = 8 it gives 1 + 3 * Int(7 / 3) = 7, so the eighth
                    ' point is ignored. For dn = 4 it gives 4, which is a single cubic.
                    dnn = dn + 2

                    bezCount = CInt(1 + 3 * Int((dn - 1) / 3))
                    ' bezLen(0) stays 0 as the start of the running total. Each later slot holds
                    ' the cumulative length of the control polygon up to that point, so
                    ' bezLen(seg) and bezLen(seg + 3) bracket one cubic piece.
                    ReDim bezLen(bezCount + 3)
                    total = 0
                    For idx = 1 To bezCount - 1
                        segDx = dx(idx) - dx(idx - 1)
                        segDy = dy(idx) - dy(idx - 1)
                        total = total + Math.Sqrt(segDx * segDx + segDy * segDy)
                        bezLen(idx) = total
                    Next idx

                    ' If every control point used coincides, the total length is 0. stepLen and
                    ' bezT would then divide by zero, so the method returns early, clearing
                    ' bInCalcPoints by hand because this path skips L6.
                    If total = 0 Then
                        bInCalcPoints = False
                        Exit Sub
                    End If

                    ' PointMode 0 takes the sample count straight from PointStr. Any other mode
                    ' divides the polygon length by the value of DistanceStr. For example, a
                    ' length of 35 with a distance of 10 gives Int(3.5) = 3 samples.
                    If PointMode = 0 Then
                        count = CInt(Int(modMain.Eval(PointStr).Real))
                    Else
                        count = CInt(Int(total / modMain.Eval(DistanceStr).Real))
                    End If
                    ' Forcing at least two samples keeps count - 1 at least 1, so stepLen is
                    ' always defined, and both ends of the curve are always produced.
                    If count < 2 Then count = 2

                    ' Samples are spaced evenly along the polygon length from 0 to total. For
                    ' example, a total of 50 with count 6 gives stepLen 10 and targets 0, 10, 20,
                    ' 30, 40 and 50.
                    stepLen = total / (count - 1)
                    seg = 0
                    For idx = 0 To count - 1
                        If pointCount Mod BIN100 = 0 Then
                            ReDim Preserve tx(pointCount + BIN99)
                            ReDim Preserve ty(pointCount + BIN99)
                        End If
                        ' total is reused as the target distance of this sample. The full length
                        ' is no longer needed after stepLen has been computed.
                        total = idx * stepLen
                        ' Advances past every cubic the sample has passed, but never past the
                        ' last one. The final sample, whose total equals the full length, therefore
                        ' stays on the last cubic with bezT = 1.
                        Do While total > bezLen(seg + 3) AndAlso seg + 4 < bezCount
                            seg = seg + 3
                        Loop
                        ' bezT is the sample's share of the current cubic's polygon length. For
                        ' example, with bezLen(3) = 30 and bezLen(6) = 50, a target of 40 moves
                        ' seg to 3 and gives bezT = (40 - 30) / (50 - 30) = 0.5. The same bezT is
                        ' used for x and for y.
                        bezT = (total - bezLen(seg)) / (bezLen(seg + 3) - bezLen(seg))
                        tx(pointCount) = Bezier(dx, seg, bezT)
                        ty(pointCount) = Bezier(dy, seg, bezT)
                        pointCount = pointCount + 1
                    Next idx
                    SetLine(tx, ty, pointCount)

                Else

                    ' The simple arc path is taken only for exactly two points that differ, with
                    ' no flag under VECTOR_MASK set. Every other spline input, including two
                    ' identical points, goes to the general spline below.
                    simpleArcMode = False
                    If dn = 2 Then
                        If (UseVector And MfMake.VectorStyleConstants.VECTOR_MASK) = 0 Then
                            If dx(1) <> dx(0) OrElse dy(1) <> dy(0) Then
                                simpleArcMode = True
                            End If
                        End If
                    End If

                    If simpleArcMode Then
                        dnn = dn + 2
                        ' SimpleArc fills tx, ty and pointCount itself. None of the length, count
                        ' or vector logic of the general path applies to it.
                        SimpleArc(tx, ty, pointCount)
                        SetLine(tx, ty, pointCount)

                    Else

                        ' The end vectors below write to slots dn and dn + 1. These two checks
                        ' grow dx and dy when either index falls on a multiple of BIN100,
                        ' following the same block growth used elsewhere.
                        If ((dn + 1) Mod BIN100) = 0 Then
                            ReDim Preserve dx(dn + BIN99 + 1)
                            ReDim Preserve dy(dn + BIN99 + 1)
                        End If

                        If ((dn + 2) Mod BIN100) = 0 Then
                            ReDim Preserve dx(dn + BIN99 + 2)
                            ReDim Preserve dy(dn + BIN99 + 2)
                        End If

                        dnn = dn + 2


                        ' The combined flag is tested first. Both bits set puts the start helper
                        ' point in slot dn and the end helper point in slot dn + 1. A single flag
                        ' uses only slot dn. Angles are converted from degrees to radians, and the
                        ' helper point lies at twice the vector length from the end point.
                        If (UseVector And MfMake.VectorStyleConstants.VECTOR_START_END) = MfMake.VectorStyleConstants.VECTOR_START_END Then

                            ' The sine is negated for y, so an angle of 90 with StartVecLength 5
                            ' leaves x unchanged and puts the helper point 10 units lower in y
                            ' than dx(0), dy(0). An angle of 0 moves it 10 units along positive x.
                            dx(dn) = dx(0) + 2 * StartVecLength * Math.Cos(StartVector * 0.017453292519943295)
                            dy(dn) = dy(0) - 2 * StartVecLength * Math.Sin(StartVector * 0.017453292519943295)
                            dx(dn + 1) = dx(dn - 1) + 2 * EndVecLength * Math.Cos(EndVector * 0.017453292519943295)
                            dy(dn + 1) = dy(dn - 1) - 2 * EndVecLength * Math.Sin(EndVector * 0.017453292519943295)

                        ElseIf (UseVector And MfMake.VectorStyleConstants.VECTOR_START) <> 0 Then

                            dx(dn) = dx(0) + 2 * StartVecLength * Math.Cos(StartVector * 0.017453292519943295)
                            dy(dn) = dy(0) - 2 * StartVecLength * Math.Sin(StartVector * 0.017453292519943295)

                        ElseIf (UseVector And MfMake.VectorStyleConstants.VECTOR_END) <> 0 Then

                            ' With only the end flag set, its helper point still goes into slot
                            ' dn, not dn + 1, and is measured from the last real point, dx(dn -
                            ' 1), dy(dn - 1).
                            dx(dn) = dx(dn - 1) + 2 * EndVecLength * Math.Cos(EndVector * 0.017453292519943295)
                            dy(dn) = dy(dn - 1) - 2 * EndVecLength * Math.Sin(EndVector * 0.017453292519943295)

                        End If

                        ' segLen(0) stays 0. The arrays span indices 0 to dn, one more than the dn
                        ' real points use.
                        ReDim segLen(dn)
                        ReDim splX2(dn)
                        ReDim splY2(dn)

                        ' Only the first dn points enter the running length. The helper points
                        ' written into slots dn and dn + 1 therefore affect neither total nor the
                        ' range that the samples cover.
                        total = 0
                        For idx = 1 To dn - 1
                            segDx = dx(idx) - dx(idx - 1)
                            segDy = dy(idx) - dy(idx - 1)
                            total = total + Math.Sqrt(segDx * segDx + segDy * segDy)
                            segLen(idx) = total
                        Next idx

                        ' Coincident points give a total of 0. Returning here avoids dividing by
                        ' zero in stepLen, and bInCalcPoints is cleared because this exit skips
                        ' L6.
                        If total = 0 Then
                            bInCalcPoints = False
                            Exit Sub
                        End If

                        If PointMode = 0 Then
                            count = CInt(Int(modMain.Eval(PointStr).Real))
                        Else
                            count = CInt(Int(total / modMain.Eval(DistanceStr).Real))
                        End If
                        If count < 2 Then count = 2

                        ' The samples run from 0 to the full cumulative length in equal steps. As
                        ' in the Bezier case, forcing count to at least 2 keeps count - 1
                        ' non-zero.
                        stepLen = total / (count - 1)

                        ' The periodic spline is used only for a lone closed figure: MfHead
                        ' closed, no MfPrev, no MfNext, and NoPeriodic not set. A closed chain
                        ' with neighbours takes the open spline with end directions instead.
                        If MfHead.Closed AndAlso MfPrev Is Nothing AndAlso MfNext Is Nothing AndAlso (Not NoPeriodic) Then

                            ' The periodic routines receive dn - 1, while the open Spline and
                            ' SplInt below receive dn. The same segLen abscissae serve both the x
                            ' and the y fits.
                            modMain.PSpline(segLen, dx, dn - 1, splX2)
                            modMain.PSpline(segLen, dy, dn - 1, splY2)

                            For idx = 0 To count - 1
                                If pointCount Mod BIN100 = 0 Then
                                    ReDim Preserve tx(pointCount + BIN99)
                                    ReDim Preserve ty(pointCount + BIN99)
                                End If
                                ' Each sample is evaluated at the cumulative length idx * stepLen,
                                ' once against the x coefficients and once against the y
                                ' coefficients, so both coordinates share one parameter.
                                tx(pointCount) = modMain.PSplInt(segLen, dx, splX2, dn - 1, idx * stepLen)
                                ty(pointCount) = modMain.PSplInt(segLen, dy, splY2, dn - 1, idx * stepLen)
                                pointCount = pointCount + 1
                            Next idx

                        Else

                            unsetVec = 1.0E+33F
                            startDx = 1.0E+33F
                            startDy = 1.0E+33F
                            endDx = 1.0E+33F
                            endDy = 1.0E+33F

                            ' A start angle gives a direction of unit length, before any scaling.
                            ' Like the helper points, y uses the negated sine.
                            If (UseVector And MfMake.VectorStyleConstants.VECTOR_START) <> 0 Then
                                startDx = Math.Cos(StartVector * 0.017453292519943295)
                                startDy = -Math.Sin(StartVector * 0.017453292519943295)
                            End If

                            ' This check runs after the angle check, so a neighbouring line
                            ' figure's direction replaces any start angle. The direction comes
                            ' from the last segment of MfPrev, or, when there is no MfPrev and
                            ' MfHead is closed, from the last segment of MfTail. If the neighbour
                            ' is not a line figure, the earlier value, or the marker, stays.
                            If (UseVector And MfMake.VectorStyleConstants.VECTOR_FROMLINE) <> 0 Then
                                If MfPrev IsNot Nothing Then
                                    With MfPrev
                                        If .FigType = modMain.FigTypeConstants.FIG_LINE Then
                                            ' idx is reused here as an index into the neighbour's
                                            ' data. DataCount() - 2 and the entry after it are its
                                            ' last two points; for a count of 4 these are entries
                                            ' 2 and 3.
                                            idx = .DataCount() - 2
                                            startDx = .DataX(idx + 1) - .DataX(idx)
                                            startDy = .DataY(idx + 1) - .DataY(idx)
                                            ' Dividing by the segment length gives the direction
                                            ' length 1. For example, a segment of (3, 4) has
                                            ' length 5 and becomes (0.6, 0.8).
                                            vecLen = Math.Sqrt(startDx * startDx + startDy * startDy)
                                            startDx = startDx / vecLen
                                            startDy = startDy / vecLen
                                        End If
                                    End With
                                ElseIf MfHead.Closed Then
                                    With MfTail
                                        If .FigType = modMain.FigTypeConstants.FIG_LINE Then
                                            idx = .DataCount() - 2
                                            startDx = .DataX(idx + 1) - .DataX(idx)
                                            startDy = .DataY(idx + 1) - .DataY(idx)
                                            vecLen = Math.Sqrt(startDx * startDx + startDy * startDy)
                                            startDx = startDx / vecLen
                                            startDy = startDy / vecLen
                                        End If
                                    End With
                                End If
                            End If

                            ' The end direction mirrors the start: an angle gives a unit vector
                            ' with the negated sine for y, and the line test after it overrides
                            ' the angle.
                            If (UseVector And MfMake.VectorStyleConstants.VECTOR_END) <> 0 Then
                                endDx = Math.Cos(EndVector * 0.017453292519943295)
                                endDy = -Math.Sin(EndVector * 0.017453292519943295)
                            End If

                            ' The end direction is taken from the first segment, entries 0 and 1,
                            ' of MfNext. When there is no MfNext and MfHead is closed, it is taken
                            ' from MfHead instead.
                            If (UseVector And MfMake.VectorStyleConstants.VECTOR_TOLINE) <> 0 Then
                                If MfNext IsNot Nothing Then
                                    With MfNext
                                        If .FigType = modMain.FigTypeConstants.FIG_LINE Then
                                            endDx = .DataX(1) - .DataX(0)
                                            endDy = .DataY(1) - .DataY(0)
                                            vecLen = Math.Sqrt(endDx * endDx + endDy * endDy)
                                            endDx = endDx / vecLen
                                            endDy = endDy / vecLen
                                        End If
                                    End With
                                ElseIf MfHead.Closed Then
                                    With MfHead
                                        If .FigType = modMain.FigTypeConstants.FIG_LINE Then
                                            endDx = .DataX(1) - .DataX(0)
                                            endDy = .DataY(1) - .DataY(0)
                                            vecLen = Math.Sqrt(endDx * endDx + endDy * endDy)
                                            endDx = endDx / vecLen
                                            endDy = endDy / vecLen
                                        End If
                                    End With
                                End If
                            End If

                            ' Only the x part is compared with the marker, because the x and y
                            ' parts are always set together. A set direction is scaled by a tenth
                            ' of the vector length: (0.6, 0.8) with StartVecLength 20 becomes
                            ' (1.2, 1.6).
                            If startDx < unsetVec Then
                                startDx = startDx * (0.1 * StartVecLength)
                                startDy = startDy * (0.1 * StartVecLength)
                            End If

                            If endDx < unsetVec Then
                                endDx = endDx * (0.1 * EndVecLength)
                                endDy = endDy * (0.1 * EndVecLength)
                            End If

                            ' The x and y fits each receive their own end component. An end with
                            ' no flag set passes the 1.0E+33 marker through unscaled.
                            modMain.Spline(segLen, dx, dn, startDx, endDx, splX2)
                            modMain.Spline(segLen, dy, dn, startDy, endDy, splY2)

                            For idx = 0 To count - 1
                                If pointCount Mod BIN100 = 0 Then
                                    ReDim Preserve tx(pointCount + BIN99)
                                    ReDim Preserve ty(pointCount + BIN99)
                                End If
                                ' As in the periodic path, both coordinates are evaluated at the
                                ' same cumulative length, so the curve is sampled at equal steps
                                ' of control-polygon length.
                                tx(pointCount) = modMain.SplInt(segLen, dx, splX2, dn, idx * stepLen)
                                ty(pointCount) = modMain.SplInt(segLen, dy, splY2, dn, idx * stepLen)
                                pointCount = pointCount + 1
                            Next idx

                        End If

                        SetLine(tx, ty, pointCount)

                    End If

                End If

            Case modMain.FigTypeConstants.FIG_FUNC1
                ' dnn keeps dn here, but is overwritten with 8 after the samples are produced.
                dnn = dn

                ' All three strings are fetched once, before anything is evaluated. Their results
                ' are then used in a fixed order: before once, loop setup, and after once per
                ' pass.
                beforeStr = BeforeLoop()
                loopStr = MainLoop()
                afterStr = AfterLoop()

                If VB.Len(beforeStr) <> 0 Then
                    modMain.Eval(beforeStr)
                End If

                If VB.Len(loopStr) <> 0 Then
                    ' GetLoop receives loopName, loopFrom, loopStep and loopTo, and its result
                    ' decides whether each pass sets the loop variable. With no loop string, the
                    ' defaults of 1 give a single pass.
                    IsLooped = modMain.GetLoop(loopStr, loopName, loopFrom, loopStep, loopTo)
                Else
                    IsLooped = False
                End If
                ' valX is registered under the name X here. From then on it is only assigned,
                ' never passed to Eval, before each evaluation of yExpr.
                modMain.NumShared("X", valX)

                ' The one-variable expression comes from XFuncStr, rewritten by ModifyFuncStr with
                ' "y".
                yExpr = ModifyFuncStr(XFuncStr, "y")

                ' The scales map function units onto the figure's span, using dx(1) - dx(0) across
                ' and dy(3) - dy(0) down. ExchangeXY swaps which function range goes with which
                ' span. For example, a span of 200 over an x range of 0 to 10 gives qx = 20.
                If ExchangeXY Then

                    qx = (dx(1) - dx(0)) / (fyMax - fyMin)
                    qy = (dy(3) - dy(0)) / (fxMax - fxMin)

                Else

                    qx = (dx(1) - dx(0)) / (fxMax - fxMin)
                    qy = (dy(3) - dy(0)) / (fyMax - fyMin)

                End If

                ' This first reading of PointStr sizes sumY with count + 1 slots, before any loop
                ' variable or after-loop string has run.
                count = CInt(modMain.Eval(PointStr).Real)
                ReDim sumY(count)

                plotSum = (modMain.NumGet("PLOTSUM") <> 0)

                ' The summing pass walks every loop value and adds each sample's y into sumY by
                ' index, without drawing anything. The drawing loop below then runs once and reads
                ' sumY instead of evaluating yExpr.
                If plotSum Then
                    For loopVal = loopFrom To loopTo Step loopStep
                        If IsLooped Then
                            modMain.NumSet(loopName, loopVal)
                        End If

                        If VB.Len(afterStr) <> 0 Then
                            modMain.Eval(afterStr)
                        End If

                        minVal = CSng(modMain.Eval(MinStr).Real)
                        maxVal = CSng(modMain.Eval(MaxStr).Real)

                        ' The count is read again on each pass, after the loop variable is set and
                        ' the after-loop string has run, so it uses the values current for that
                        ' pass.
                        count = CInt(modMain.Eval(PointStr).Real)

                        For idx = 0 To count - 1
                            ' Samples are spread evenly from minVal to maxVal. For example, min 0,
                            ' max 10 and count 5 give x = 0, 2.5, 5, 7.5 and 10.
                            valX = minVal + (maxVal - minVal) * idx / (count - 1)
                            sumY(idx) += modMain.Eval(yExpr).Real
                        Next idx
                    Next loopVal
                    ' Resetting the bounds to 1 makes the drawing loop run exactly once. Because
                    ' IsLooped is unchanged, that single pass sets the loop variable to 1.
                    loopFrom = 1
                    loopTo = 1
                    loopStep = 1
                End If

                ' Each pass of this loop adds one sampled run of points to the same tx and ty
                ' buffers. Only a single SetLine follows, after the last pass.
                For loopVal = loopFrom To loopTo Step loopStep
                    If IsLooped Then
                        modMain.NumSet(loopName, loopVal)
                    End If

                    If VB.Len(afterStr) <> 0 Then
                        modMain.Eval(afterStr)
                    End If

                    minVal = CSng(modMain.Eval(MinStr).Real)
                    maxVal = CSng(modMain.Eval(MaxStr).Real)

                    count = CInt(modMain.Eval(PointStr).Real)

                    ' KeepLimit 0 draws every sample. 1 clips to the x limits, 2 to the y limits,
                    ' and 3 to both.
                    Select Case KeepLimit
                        Case 0

                            ' With no limits, CPDuplicateData is called once per pass before the
                            ' pass's samples are added. The limit modes call it instead at each
                            ' point where a run enters the allowed range.
                            CPDuplicateData(tx, ty, pointCount, inRange)

                            For idx = 0 To count - 1

                                valX = minVal + (maxVal - minVal) * idx / (count - 1)
                                If plotSum Then
                                    valY = sumY(idx)
                                Else
                                    valY = modMain.Eval(yExpr).Real
                                End If

                                CPAddData(tx, ty, pointCount, qx, qy, valX, valY)

                                ' The close point is stored right after the first sample is added,
                                ' so ClosePoint can later join the run back to its start.
                                If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                            Next idx

                            If ThisClosed() Then ClosePoint(tx, ty, pointCount, closeX, closeY)

                        Case 1

                            ' The limits are evaluated on every pass, after the after-loop string,
                            ' so they can follow the loop variable.
                            limX1 = modMain.Eval(LimX1Str).Real
                            limX2 = modMain.Eval(LimX2Str).Real

                            ' With exactly two samples, the piece is a single straight segment.
                            ' LimitLine gets its x extent and the limits, and when it returns
                            ' true, both clipped ends are placed on the segment with
                            ' IntersectYFromX. valX is set to each end before yExpr is evaluated.
                            If count = 2 Then

                                valX = minVal
                                If plotSum Then
                                    valY = sumY(0)
                                Else
                                    valY = modMain.Eval(yExpr).Real
                                End If
                                prevX = valX : prevY = valY

                                valX = maxVal
                                If plotSum Then
                                    valY = sumY(1)
                                Else
                                    valY = modMain.Eval(yExpr).Real
                                End If

                                If LimitLine(prevX, valX, limX1, limX2, clipX1, clipX2) Then
                                    crossX = clipX1
                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                    crossX = clipX2
                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                End If

                            Else

                                ' inRange is set to False here and at each exit from the range. It
                                ' is set True only through the calls that receive it.
                                inRange = False

                                For idx = 0 To count - 1

                                    valX = minVal + (maxVal - minVal) * idx / (count - 1)
                                    If plotSum Then
                                        valY = sumY(idx)
                                    Else
                                        valY = modMain.Eval(yExpr).Real
                                    End If

                                    ' The product is negative when x lies strictly between the two
                                    ' limits, in either order; it is zero on a limit and positive
                                    ' outside. With limits 2 and 5: x = 3 gives -2, x = 5 gives 0,
                                    ' and x = 7 gives 10.
                                    xTest = (valX - limX1) * (valX - limX2)

                                    ' A sample exactly on a limit is kept. If it starts a run, no
                                    ' crossing point is added, because the sample is itself the
                                    ' boundary point.
                                    If xTest = 0 Then

                                        If Not inRange Then
                                            CPDuplicateData(tx, ty, pointCount, inRange)
                                        End If
                                        CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                        If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                    ElseIf xTest < 0 Then

                                        If Not inRange Then
                                            CPDuplicateData(tx, ty, pointCount, inRange)
                                            If idx > 0 Then
                                                ' The product is negative when limX1 lies strictly
                                                ' between prevX and limX2, so the run entered
                                                ' through limX1. With limits 2 and 5: prevX = 0
                                                ' gives (2)(-3) < 0, which means an entry at 2.
                                                ' prevX = 7 fails this test and passes the limX2
                                                ' test, (5 - 7)(3) < 0.
                                                If (limX1 - prevX) * (limX1 - limX2) < 0 Then
                                                    crossX = limX1
                                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                    ' The crossing point is added only when Length
                                                    ' returns true for its screen-scaled offset from the
                                                    ' current sample.
                                                    If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    End If
                                                ElseIf (limX2 - prevX) * (limX2 - limX1) < 0 Then
                                                    crossX = limX2
                                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                    If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' The in-range sample is always added, after any crossing
                                        ' point, so a run that enters the range begins at the
                                        ' boundary.
                                        CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                        If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                    Else

                                        ' On leaving the range, a crossing is added only when the
                                        ' previous sample was strictly inside. If the previous
                                        ' sample sat on a limit, it already closed the run.
                                        If inRange Then
                                            If (prevX - limX1) * (prevX - limX2) < 0 Then
                                                ' This mirrors the entry test, checked against the
                                                ' new outside sample. With limits 2 and 5, valX = 7
                                                ' fails (2 - 7)(-3) < 0 and passes (5 - 7)(3) < 0,
                                                ' so the run ends at 5.
                                                If (limX1 - valX) * (limX1 - limX2) < 0 Then
                                                    crossX = limX1
                                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                    If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    End If
                                                ElseIf (limX2 - valX) * (limX2 - limX1) < 0 Then
                                                    crossX = limX2
                                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                    If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        inRange = False

                                        ' Any sample outside the range marks the figure broken.
                                        ' This blocks ClosePoint for the pass and stays set for
                                        ' the rest of the call.
                                        IsBroken = True

                                    End If

                                    ' prevX and prevY are updated for every sample, inside or
                                    ' outside, so each crossing is computed between consecutive
                                    ' samples.
                                    prevX = valX : prevY = valY

                                Next idx

                                ' A run that ever left the range is not closed. This also covers
                                ' the case where the first sample was outside and no close point
                                ' was stored.
                                If ThisClosed() And (Not IsBroken) Then
                                    ClosePoint(tx, ty, pointCount, closeX, closeY)
                                End If

                            End If

                        Case 2

                            limY1 = modMain.Eval(LimY1Str).Real
                            limY2 = modMain.Eval(LimY2Str).Real

                            ' The two-sample shortcut clips in y. When both ends share one y, both
                            ' original ends are added, because IntersectXFromY would otherwise
                            ' receive two samples with equal y.
                            If count = 2 Then

                                valX = minVal
                                If plotSum Then
                                    valY = sumY(0)
                                Else
                                    valY = modMain.Eval(yExpr).Real
                                End If
                                prevX = valX : prevY = valY

                                valX = maxVal
                                If plotSum Then
                                    valY = sumY(1)
                                Else
                                    valY = modMain.Eval(yExpr).Real
                                End If

                                If LimitLine(prevY, valY, limY1, limY2, clipY1, clipY2) Then
                                    If valY = prevY Then
                                        CPAddData(tx, ty, pointCount, qx, qy, prevX, prevY)
                                        CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                    Else
                                        crossY = clipY1
                                        crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                        crossY = clipY2
                                        crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                    End If
                                End If

                            Else

                                inRange = False

                                For idx = 0 To count - 1

                                    valX = minVal + (maxVal - minVal) * idx / (count - 1)
                                    If plotSum Then
                                        valY = sumY(idx)
                                    Else
                                        valY = modMain.Eval(yExpr).Real
                                    End If

                                    yTest = (valY - limY1) * (valY - limY2)

                                    If yTest = 0 Then

                                        If Not inRange Then
                                            CPDuplicateData(tx, ty, pointCount, inRange)
                                        End If
                                        CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                        If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                    ElseIf yTest < 0 Then

                                        If Not inRange Then
                                            CPDuplicateData(tx, ty, pointCount, inRange)
                                            ' Requiring valY to differ from prevY keeps
                                            ' IntersectXFromY from being given a flat segment. A
                                            ' flat entry just starts with the sample itself.
                                            If idx > 0 And valY <> prevY Then
                                                If (limY1 - prevY) * (limY1 - limY2) < 0 Then
                                                    crossY = limY1
                                                    crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                    If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    End If
                                                ElseIf (limY2 - prevY) * (limY2 - limY1) < 0 Then
                                                    crossY = limY2
                                                    crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                    If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                        If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                    Else

                                        If inRange Then
                                            If (prevY - limY1) * (prevY - limY2) < 0 Then
                                                If (limY1 - valY) * (limY1 - limY2) < 0 Then
                                                    crossY = limY1
                                                    crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                    If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    End If
                                                ElseIf (limY2 - valY) * (limY2 - limY1) < 0 Then
                                                    crossY = limY2
                                                    crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                    If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        inRange = False

                                        IsBroken = True

                                    End If

                                    prevX = valX : prevY = valY

                                Next idx

                                If ThisClosed() And (Not IsBroken) Then
                                    ClosePoint(tx, ty, pointCount, closeX, closeY)
                                End If

                            End If

                        Case 3

                            limX1 = modMain.Eval(LimX1Str).Real
                            limX2 = modMain.Eval(LimX2Str).Real
                            limY1 = modMain.Eval(LimY1Str).Real
                            limY2 = modMain.Eval(LimY2Str).Real

                            ' For two samples, the segment is clipped in x first. The y values at
                            ' the clipped ends are interpolated, and that shorter piece is then
                            ' clipped in y.
                            If count = 2 Then

                                valX = minVal
                                If plotSum Then
                                    valY = sumY(0)
                                Else
                                    valY = modMain.Eval(yExpr).Real
                                End If
                                prevX = valX : prevY = valY

                                valX = maxVal
                                If plotSum Then
                                    valY = sumY(1)
                                Else
                                    valY = modMain.Eval(yExpr).Real
                                End If

                                If LimitLine(prevX, valX, limX1, limX2, clipX1, clipX2) Then
                                    ' Linear interpolation along the original segment. For
                                    ' example, from (0, 0) to (10, 20) clipped at x = 5 gives y =
                                    ' 0 + 20 * 5 / 10 = 10.
                                    clipAx = clipX1 : clipAy = prevY + (valY - prevY) * (clipAx - prevX) / (valX - prevX)
                                    clipBx = clipX2 : clipBy = prevY + (valY - prevY) * (clipBx - prevX) / (valX - prevX)

                                    If LimitLine(clipAy, clipBy, limY1, limY2, clipY1, clipY2) Then
                                        If clipBy = clipAy Then
                                            CPAddData(tx, ty, pointCount, qx, qy, clipAx, clipAy)
                                            CPAddData(tx, ty, pointCount, qx, qy, clipBx, clipBy)
                                        Else
                                            crossY = clipY1
                                            ' The x at each y clip is interpolated along the
                                            ' x-clipped piece. When that piece is flat, both ends
                                            ' are added as they stand.
                                            crossX = clipAx + (clipBx - clipAx) * (crossY - clipAy) / (clipBy - clipAy)
                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                            crossY = clipY2
                                            crossX = clipAx + (clipBx - clipAx) * (crossY - clipAy) / (clipBy - clipAy)
                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                        End If
                                    End If
                                End If

                            Else

                                inRange = False

                                For idx = 0 To count - 1

                                    valX = minVal + (maxVal - minVal) * idx / (count - 1)
                                    If plotSum Then
                                        valY = sumY(idx)
                                    Else
                                        valY = modMain.Eval(yExpr).Real
                                    End If

                                    xTest = (valX - limX1) * (valX - limX2)
                                    yTest = (valY - limY1) * (valY - limY2)

                                    ' A sample counts as on the boundary when it lies on one limit
                                    ' and is not outside in the other direction. With x limits 2
                                    ' and 5 and y limits 0 and 10, (5, 3) and (4, 10) are boundary
                                    ' samples, but (5, 12) is outside.
                                    If (xTest = 0 And yTest <= 0) Or (xTest <= 0 And yTest = 0) Then
                                        If Not inRange Then
                                            CPDuplicateData(tx, ty, pointCount, inRange)
                                        End If
                                        CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                        If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)
                                    ElseIf xTest < 0 And yTest < 0 Then
                                        If Not inRange Then
                                            CPDuplicateData(tx, ty, pointCount, inRange)
                                            If idx > 0 Then
                                                ' The x-limit crossing is tried first. It is
                                                ' accepted only if its y lies within the y limits;
                                                ' otherwise crossed is reset and the y-limit
                                                ' crossing is tried instead.
                                                crossed = 0
                                                If (limX1 - prevX) * (limX1 - limX2) < 0 Then
                                                    crossX = limX1
                                                    crossed = 1
                                                ElseIf (limX2 - prevX) * (limX2 - limX1) < 0 Then
                                                    crossX = limX2
                                                    crossed = 1
                                                End If
                                                If crossed <> 0 Then
                                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                    If (crossY - limY1) * (crossY - limY2) <= 0 Then
                                                        If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        End If
                                                    Else
                                                        crossed = 0
                                                    End If
                                                End If
                                                ' The y crossing is used only when no valid x
                                                ' crossing was found. It also needs a change in y,
                                                ' so that IntersectXFromY is never given a flat
                                                ' segment.
                                                If valY <> prevY And crossed = 0 Then
                                                    If (limY1 - prevY) * (limY1 - limY2) < 0 Then
                                                        crossY = limY1
                                                        crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                        If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        End If
                                                    ElseIf (limY2 - prevY) * (limY2 - limY1) < 0 Then
                                                        crossY = limY2
                                                        crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                        If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                        CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                        If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                    Else

                                        If inRange Then
                                            ' xTest and yTest are reused here for the previous
                                            ' sample. A leaving crossing is added only when that
                                            ' sample was strictly inside both ranges.
                                            xTest = (prevX - limX1) * (prevX - limX2)
                                            yTest = (prevY - limY1) * (prevY - limY2)
                                            If xTest < 0 And yTest < 0 Then
                                                crossed = 0
                                                If (limX1 - valX) * (limX1 - limX2) < 0 Then
                                                    crossX = limX1
                                                    crossed = 1
                                                ElseIf (limX2 - valX) * (limX2 - limX1) < 0 Then
                                                    crossX = limX2
                                                    crossed = 1
                                                End If
                                                If crossed <> 0 Then
                                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                    If (crossY - limY1) * (crossY - limY2) <= 0 Then
                                                        If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        End If
                                                    Else
                                                        crossed = 0
                                                    End If
                                                End If
                                                If valY <> prevY And crossed = 0 Then
                                                    If (limY1 - valY) * (limY1 - limY2) < 0 Then
                                                        crossY = limY1
                                                        crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                        If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        End If
                                                    ElseIf (limY2 - valY) * (limY2 - limY1) < 0 Then
                                                        crossY = limY2
                                                        crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                        If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        inRange = False

                                        IsBroken = True

                                    End If

                                    prevX = valX : prevY = valY

                                Next idx

                                If ThisClosed() And (Not IsBroken) Then
                                    ClosePoint(tx, ty, pointCount, closeX, closeY)
                                End If

                            End If

                    End Select

                Next loopVal

                ' One last CPDuplicateData call follows the final pass. VarClear then runs before
                ' SetLine, once all expressions have been evaluated.
                CPDuplicateData(tx, ty, pointCount, inRange)
                modMain.VarClear()

                SetLine(tx, ty, pointCount)

                ' The eight-point count comes from four extra points at the edge midpoints of the
                ' box spanned by entries 0 and 2. For example, (0, 0) and (100, 50) give (50, 0),
                ' (50, 50), (0, 25) and (100, 25).
                dnn = 8
                dx(4) = (dx(0) + dx(2)) / 2
                dy(4) = dy(0)
                dx(5) = dx(4)
                dy(5) = dy(2)
                dx(6) = dx(0)
                dy(6) = (dy(0) + dy(2)) / 2
                dx(7) = dx(2)
                dy(7) = dy(6)

            Case modMain.FigTypeConstants.FIG_FUNC2
                dnn = dn

                beforeStr = BeforeLoop()
                loopStr = MainLoop()
                afterStr = AfterLoop()

                If VB.Len(beforeStr) <> 0 Then
                    modMain.Eval(beforeStr)
                End If

                If VB.Len(loopStr) <> 0 Then
                    IsLooped = modMain.GetLoop(loopStr, loopName, loopFrom, loopStep, loopTo)
                Else
                    IsLooped = False
                End If
                ' valT is registered under the name T and is then only assigned before each
                ' evaluation of xExpr and yExpr.
                modMain.NumShared("T", valT)

                ' Both expressions are rewritten by ModifyFuncStr, with "x" and "y" respectively,
                ' and evaluated for the same valT at each sample.
                xExpr = ModifyFuncStr(XFuncStr, "x")
                yExpr = ModifyFuncStr(YFuncStr, "y")

                yShift = 0

                If ExchangeXY Then

                    ' In isotropic mode, both scales take their screen span from the horizontal
                    ' width dx(1) - dx(0), and qy is negated. yShift then offsets every y so the
                    ' plot sits within the figure.
                    If Isotropic Then
                        qx = (dx(1) - dx(0)) / (fyMax - fyMin)
                        qy = -(dx(1) - dx(0)) / (fxMax - fxMin)
                        ' For example, a width dx(1) - dx(0) of 200 and a height dy(3) - dy(0) of
                        ' 300 give yShift = 0.5 * (300 - (-200)) = 250.
                        yShift = 0.5 * (dy(3) - dy(0) - (dx(0) - dx(1)))
                    Else
                        qx = (dx(1) - dx(0)) / (fyMax - fyMin)
                        qy = (dy(3) - dy(0)) / (fxMax - fxMin)
                    End If

                Else

                    If Isotropic Then
                        qx = (dx(1) - dx(0)) / (fxMax - fxMin)
                        qy = -(dx(1) - dx(0)) / (fyMax - fyMin)
                        yShift = 0.5 * (dy(3) - dy(0) - (dx(0) - dx(1)))
                    Else
                        qx = (dx(1) - dx(0)) / (fxMax - fxMin)
                        qy = (dy(3) - dy(0)) / (fyMax - fyMin)
                    End If

                End If

                For loopVal = loopFrom To loopTo Step loopStep
                    If IsLooped Then
                        modMain.NumSet(loopName, loopVal)
                    End If

                    If VB.Len(afterStr) <> 0 Then
                        modMain.Eval(afterStr)
                    End If

                    minVal = CSng(modMain.Eval(MinStr).Real)
                    maxVal = CSng(modMain.Eval(MaxStr).Real)

                    count = CInt(modMain.Eval(PointStr).Real)

                    Select Case KeepLimit
                        Case 0

                            CPDuplicateData(tx, ty, pointCount, inRange)

                            For idx = 0 To count - 1

                                ' Unlike the one-variable case, the even spacing is applied to the
                                ' parameter. The x and y values come from their expressions and
                                ' can repeat or go backwards.
                                valT = minVal + (maxVal - minVal) * idx / (count - 1)
                                valX = modMain.Eval(xExpr).Real
                                valY = modMain.Eval(yExpr).Real

                                CPAddData(tx, ty, pointCount, qx, qy, valX, valY)

                                ' yShift is added to the entry just written at pointCount - 1, and
                                ' only when it is non-zero, so the non-isotropic scales stay
                                ' unshifted.
                                If yShift <> 0 Then ty(pointCount - 1) += yShift

                                If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                            Next idx

                            If ThisClosed() Then ClosePoint(tx, ty, pointCount, closeX, closeY)

                        ' There is no two-sample shortcut here. Every sample count goes through
                        ' the same per-sample clipping as the longer runs of the one-variable
                        ' figure.
                        Case 1

                            limX1 = modMain.Eval(LimX1Str).Real
                            limX2 = modMain.Eval(LimX2Str).Real

                            inRange = False

                            For idx = 0 To count - 1

                                valT = minVal + (maxVal - minVal) * idx / (count - 1)
                                valX = modMain.Eval(xExpr).Real
                                valY = modMain.Eval(yExpr).Real

                                xTest = (valX - limX1) * (valX - limX2)

                                If xTest = 0 Then

                                    If Not inRange Then
                                        CPDuplicateData(tx, ty, pointCount, inRange)
                                    End If
                                    CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                    If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                ElseIf xTest < 0 Then

                                    If Not inRange Then
                                        CPDuplicateData(tx, ty, pointCount, inRange)
                                        ' Because x can repeat in parametric plots, this guard
                                        ' keeps IntersectYFromX from being given two samples with
                                        ' the same x.
                                        If idx > 0 And valX <> prevX Then
                                            If (limX1 - prevX) * (limX1 - limX2) < 0 Then
                                                crossX = limX1
                                                crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                End If
                                            ElseIf (limX2 - prevX) * (limX2 - limX1) < 0 Then
                                                crossX = limX2
                                                crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                End If
                                            End If
                                        End If
                                    End If
                                    CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                    If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                Else

                                    If inRange Then
                                        If (prevX - limX1) * (prevX - limX2) < 0 Then
                                            If (limX1 - valX) * (limX1 - limX2) < 0 Then
                                                crossX = limX1
                                                crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                End If
                                            ElseIf (limX2 - valX) * (limX2 - limX1) < 0 Then
                                                crossX = limX2
                                                crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                End If
                                            End If
                                        End If
                                    End If
                                    inRange = False

                                    IsBroken = True

                                End If

                                prevX = valX : prevY = valY

                            Next idx

                            If ThisClosed() And (Not IsBroken) Then
                                ClosePoint(tx, ty, pointCount, closeX, closeY)
                            End If

                        ' The y-limit mode mirrors the x-limit mode above, with IntersectXFromY,
                        ' and guards against flat segments in the same way.
                        Case 2

                            limY1 = modMain.Eval(LimY1Str).Real
                            limY2 = modMain.Eval(LimY2Str).Real

                            inRange = False

                            For idx = 0 To count - 1

                                valT = minVal + (maxVal - minVal) * idx / (count - 1)
                                valX = modMain.Eval(xExpr).Real
                                valY = modMain.Eval(yExpr).Real

                                yTest = (valY - limY1) * (valY - limY2)

                                If yTest = 0 Then

                                    If Not inRange Then
                                        CPDuplicateData(tx, ty, pointCount, inRange)
                                    End If
                                    CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                    If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                ElseIf yTest < 0 Then

                                    If Not inRange Then
                                        CPDuplicateData(tx, ty, pointCount, inRange)
                                        If idx > 0 And valY <> prevY Then
                                            If (limY1 - prevY) * (limY1 - limY2) < 0 Then
                                                crossY = limY1
                                                crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                End If
                                            ElseIf (limY2 - prevY) * (limY2 - limY1) < 0 Then
                                                crossY = limY2
                                                crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                End If
                                            End If
                                        End If
                                    End If
                                    CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                    If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                Else

                                    If inRange Then
                                        If (prevY - limY1) * (prevY - limY2) < 0 Then
                                            If (limY1 - valY) * (limY1 - limY2) < 0 Then
                                                crossY = limY1
                                                crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                End If
                                            ElseIf (limY2 - valY) * (limY2 - limY1) < 0 Then
                                                crossY = limY2
                                                crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                    CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                End If
                                            End If
                                        End If
                                    End If
                                    inRange = False

                                    IsBroken = True

                                End If

                                prevX = valX : prevY = valY

                            Next idx

                            If ThisClosed() And (Not IsBroken) Then
                                ClosePoint(tx, ty, pointCount, closeX, closeY)
                            End If

                        ' The rules for both limits are the same as in the one-variable figure.
                        ' The extra valX and valY guards keep either intersection from being
                        ' computed along a segment with no change in that coordinate.
                        Case 3

                            limX1 = modMain.Eval(LimX1Str).Real
                            limX2 = modMain.Eval(LimX2Str).Real
                            limY1 = modMain.Eval(LimY1Str).Real
                            limY2 = modMain.Eval(LimY2Str).Real

                            inRange = False

                            For idx = 0 To count - 1

                                valT = minVal + (maxVal - minVal) * idx / (count - 1)
                                valX = modMain.Eval(xExpr).Real
                                valY = modMain.Eval(yExpr).Real

                                xTest = (valX - limX1) * (valX - limX2)
                                yTest = (valY - limY1) * (valY - limY2)

                                If (xTest = 0 And yTest <= 0) Or (xTest <= 0 And yTest = 0) Then

                                    If Not inRange Then
                                        CPDuplicateData(tx, ty, pointCount, inRange)
                                    End If
                                    CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                    If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                ElseIf xTest < 0 And yTest < 0 Then

                                    If Not inRange Then
                                        CPDuplicateData(tx, ty, pointCount, inRange)
                                        If idx > 0 Then
                                            crossed = 0
                                            ' With no change in x, the x crossing is skipped,
                                            ' crossed stays 0, and only the y crossing can be
                                            ' tried.
                                            If valX <> prevX Then
                                                If (limX1 - prevX) * (limX1 - limX2) < 0 Then
                                                    crossX = limX1
                                                    crossed = 1
                                                ElseIf (limX2 - prevX) * (limX2 - limX1) < 0 Then
                                                    crossX = limX2
                                                    crossed = 1
                                                End If
                                                If crossed <> 0 Then
                                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                    If (crossY - limY1) * (crossY - limY2) <= 0 Then
                                                        If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                            If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                        End If
                                                    Else
                                                        crossed = 0
                                                    End If
                                                End If
                                            End If
                                            If valY <> prevY And crossed = 0 Then
                                                If (limY1 - prevY) * (limY1 - limY2) < 0 Then
                                                    crossY = limY1
                                                    crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                    If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                    End If
                                                ElseIf (limY2 - prevY) * (limY2 - limY1) < 0 Then
                                                    crossY = limY2
                                                    crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                    If Length(qx * (crossX - valX), qy * (crossY - valY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    CPAddData(tx, ty, pointCount, qx, qy, valX, valY)
                                    If yShift <> 0 Then ty(pointCount - 1) += yShift
                                    If idx = 0 Then CPStoreClosePoint(closeX, closeY, tx, ty, pointCount)

                                Else

                                    If inRange Then
                                        xTest = (prevX - limX1) * (prevX - limX2)
                                        yTest = (prevY - limY1) * (prevY - limY2)
                                        If xTest < 0 And yTest < 0 Then
                                            crossed = 0
                                            If valX <> prevX Then
                                                If (limX1 - valX) * (limX1 - limX2) < 0 Then
                                                    crossX = limX1
                                                    crossed = 1
                                                ElseIf (limX2 - valX) * (limX2 - limX1) < 0 Then
                                                    crossX = limX2
                                                    crossed = 1
                                                End If
                                                If crossed <> 0 Then
                                                    crossY = IntersectYFromX(prevX, prevY, valX, valY, crossX)
                                                    If (crossY - limY1) * (crossY - limY2) <= 0 Then
                                                        If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                            CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                            If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                        End If
                                                    Else
                                                        crossed = 0
                                                    End If
                                                End If
                                            End If
                                            If valY <> prevY And crossed = 0 Then
                                                If (limY1 - valY) * (limY1 - limY2) < 0 Then
                                                    crossY = limY1
                                                    crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                    If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                    End If
                                                ElseIf (limY2 - valY) * (limY2 - limY1) < 0 Then
                                                    crossY = limY2
                                                    crossX = IntersectXFromY(prevX, prevY, valX, valY, crossY)
                                                    If Length(qx * (crossX - prevX), qy * (crossY - prevY)) Then
                                                        CPAddData(tx, ty, pointCount, qx, qy, crossX, crossY)
                                                        If yShift <> 0 Then ty(pointCount - 1) += yShift
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    inRange = False

                                    IsBroken = True

                                End If

                                prevX = valX : prevY = valY

                            Next idx

                            If ThisClosed() And (Not IsBroken) Then
                                ClosePoint(tx, ty, pointCount, closeX, closeY)
                            End If

                    End Select

                Next loopVal

                ' As in the one-variable case, the last CPDuplicateData call and VarClear run
                ' once, after all passes and before SetLine.
                CPDuplicateData(tx, ty, pointCount, inRange)
                modMain.VarClear()

                SetLine(tx, ty, pointCount)

                dnn = 8
                dx(4) = (dx(0) + dx(2)) / 2
                dy(4) = dy(0)
                dx(5) = dx(4)
                dy(5) = dy(2)
                dx(6) = dx(0)
                dy(6) = (dy(0) + dy(2)) / 2
                dx(7) = dx(2)
                dy(7) = dy(6)

            ' These figures are not sampled. Each of the first dn points is copied into zpx and
            ' zpy with zpp set to 1, growing the three arrays together whenever zn reaches a
            ' multiple of BIN100.
            Case modMain.FigTypeConstants.FIG_FUNDAMENTAL, modMain.FigTypeConstants.FIG_GROUP
                For idx = 0 To dn - 1
                    If zn Mod BIN100 = 0 Then
                        ReDim Preserve zpx(zn + BIN99)
                        ReDim Preserve zpy(zn + BIN99)
                        ReDim Preserve zpp(zn + BIN99)
                    End If
                    zpx(zn) = dx(idx)
                    zpy(zn) = dy(idx)
                    zpp(zn) = 1
                    zn += 1
                Next idx
                ' The same four edge midpoints as the function figures are appended to entries 4
                ' to 7, taken from the box spanned by entries 0 and 2.
                dnn = 8
                dx(4) = (dx(0) + dx(2)) / 2
                dy(4) = dy(0)
                dx(5) = dx(4)
                dy(5) = dy(2)
                dx(6) = dx(0)
                dy(6) = (dy(0) + dy(2)) / 2
                dx(7) = dx(2)
                dy(7) = dy(6)
        End Select

        ' When NoParent is False, neighbours are not touched, and bInCalcPoints is cleared here
        ' because this path does not reach L6.
        If NoParent = False Then
            bInCalcPoints = False
            Exit Sub
        End If

        If Not bNoUpdateConnection Then
            If Not MfNext Is Nothing Then
                ' MfNext starts where this figure's final point zpx(zn - 1), zpy(zn - 1) ends.
                MfNext.SetStart(zpx(zn - 1), zpy(zn - 1))
            End If

            ' The first point goes to the end of MfPrev. A head of a closed chain has no MfPrev,
            ' so the first point goes to MfTail instead, and only when the chain has a next
            ' figure.
            If MfPrev Is Nothing Then
                If isClosed AndAlso Not MfNext Is Nothing Then
                    MfTail.SetTerm(zpx(0), zpy(0))
                End If
            Else
                MfPrev.SetTerm(zpx(0), zpy(0))
            End If
        End If

' This point is reached both by falling through and from the error handler, and bInCalcPoints is cleared
' either way.
L6:
        bInCalcPoints = False

    End Sub
End Class
