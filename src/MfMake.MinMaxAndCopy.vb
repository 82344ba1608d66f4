' Computes and publishes the extents of a figure. MinMax samples a function figure's expressions
' through Eval and writes the observed ranges into fxMin/fxMax and fyMin/fyMax, and for surfaces
' also fzMin/fzMax. FuncRange either calls MinMax or evaluates fixed limit strings, then applies
' log scaling and widens zero-width ranges. The *2 extent functions combine this object's
' dxmin/dxmax/dymin/dymax with those of each object reached from MfHead through MfNext. CopyObject
' copies settings field by field, and CopyGroup first rebuilds a child tree on the destination,
' then copies the object itself and recalculates its points.
Option Strict Off
Option Explicit On

Imports MetafileComposer.modMain

Partial Friend Class MfMake
    ''' <summary>
    ''' Returns an EqErrorConstants code, and on the success path no code is assigned, so the
    ''' function returns the enum's default value. VarClear brackets the work at start and end.
    ''' Every exit path shown switches the wait cursor off again, including the early error returns
    ''' and the MinMaxError handler. With bDebug set, EvalError is checked after each Eval and a
    ''' specific code is returned. Without it, only runtime exceptions interrupt sampling.
    ''' </summary>
    Public Function MinMax(ByVal bDebug As Boolean) As EqErrorConstants

        ' The loop clauses and the loop variable's name and range are filled from the figure's
        ' loop definition, with sLoopKeep holding the variable name for NumSet.
        Dim sLoopKeep, sLoopBefore, sLoopMain, sLoopAfter As String
        Dim dLoopVarMin, dLoopVarMax, dLoopVarStep, dLoopVar As Double


        Dim dx As Double
        Dim TempX As Double
        Dim TempX2 As Double

        Dim dy As Double
        Dim TempY As Double
        Dim TempY2 As Double

        Dim dz As Double
        Dim dFuncX As Double
        Dim dFuncY As Double

        ' w is reused as a sample index and, in the surface case, as the position of "|" found by
        ' InStr.
        Dim w As Integer
        Dim znX As Integer
        Dim znY As Integer

        Dim Complex1 As Complex
        Dim Complex2 As Complex
        Dim Complex2X As Complex

        ' Any runtime error in the body, including bad string slicing or a failing Eval, jumps to
        ' MinMaxError and returns EQERR_EQUATION.
        On Error GoTo MinMaxError

        sLoopKeep = ""
        sLoopAfter = ""
        sLoopBefore = ""
        My.Forms.frmMain.WaitCursor(True)
        VarClear()
        ' These defaults make each outer For below run exactly once (1 To 1 Step 1) when there is
        ' no loop clause or the figure is not a function figure.
        dLoopVarMin = 1
        dLoopVarStep = 1
        dLoopVarMax = 1

        ' Loop clauses apply only to the two curve types, and the surface case below ignores them.
        If FigType = FigTypeConstants.FIG_FUNC1 Or FigType = FigTypeConstants.FIG_FUNC2 Then
            sLoopBefore = BeforeLoop()
            sLoopMain = MainLoop()
            sLoopAfter = AfterLoop()

            ' The prologue runs here in both modes. In debug mode each of the three clauses is
            ' then evaluated once and checked, so a faulty clause yields EQERR_LOOP before any
            ' sampling starts.
            If Len(sLoopBefore) Then Eval(sLoopBefore)
            If bDebug Then
                If EvalError() Then
                    My.Forms.frmMain.WaitCursor(False)
                    MinMax = EqErrorConstants.EQERR_LOOP
                    Exit Function
                End If
                If Len(sLoopMain) Then Eval(sLoopMain)
                If EvalError() Then
                    My.Forms.frmMain.WaitCursor(False)
                    MinMax = EqErrorConstants.EQERR_LOOP
                    Exit Function
                End If
                If Len(sLoopAfter) Then Eval(sLoopAfter)
                If EvalError() Then
                    My.Forms.frmMain.WaitCursor(False)
                    MinMax = EqErrorConstants.EQERR_LOOP
                    Exit Function
                End If
            End If

            ' GetLoop parses the main clause into the variable name, min, step and max used by
            ' NumSet and the For loops. A non-empty clause it rejects aborts with EQERR_LOOP,
            ' while an empty clause means no loop.
            If Len(sLoopMain) Then
                IsLooped = GetLoop(sLoopMain, sLoopKeep, dLoopVarMin, dLoopVarStep, dLoopVarMax)
                If Not IsLooped Then
                    My.Forms.frmMain.WaitCursor(False)
                    MinMax = EqErrorConstants.EQERR_LOOP
                    Exit Function
                End If
            Else
                IsLooped = False
            End If
        End If

        Select Case FigType

            Case FigTypeConstants.FIG_FUNC1
                Dim sFuncStr As String
                ' dx is registered under the name X. The sampling loops below only assign dx
                ' before calling Eval(sFuncStr), and they rely on this registration to pass each
                ' sample to the evaluator.
                NumShared("X", dx)
                sFuncStr = ModifyFuncStr(XFuncStr, "y")

                ' Seeding mirrors the first loop iteration: the prologue runs, the loop variable
                ' is set to its minimum, and the epilogue runs, so MinStr and the function see the
                ' same state.
                If Len(sLoopBefore) Then Eval(sLoopBefore)

                If IsLooped Then
                    NumSet(sLoopKeep, dLoopVarMin)
                    If Len(sLoopAfter) Then Eval(sLoopAfter)
                End If

                ' The seed uses only MinStr. fx and fy therefore start as single values, a
                ' zero-width range, and the If/ElseIf updates below only ever widen them, never
                ' needing an empty-range case.
                dx = Eval(MinStr).Real
                If bDebug Then
                    If EvalError() Then
                        My.Forms.frmMain.WaitCursor(False)
                        MinMax = EqErrorConstants.EQERR_MIN
                        Exit Function
                    End If
                End If

                ' The x range covers the interval ends given by MinStr/MaxStr at each loop value,
                ' not the sample points themselves.
                fxMin = dx
                fxMax = dx

                Complex1 = Eval(sFuncStr)
                If bDebug Then
                    If EvalError() Then
                        My.Forms.frmMain.WaitCursor(False)
                        MinMax = EqErrorConstants.EQERR_XFUNC
                        Exit Function
                    End If
                End If

                fyMin = Complex1.Real
                fyMax = fyMin

                ' The prologue runs once more before the loop. Each iteration then sets the loop
                ' variable and reruns the epilogue, so MinStr, MaxStr and PointStr may give
                ' different values for each loop value.
                If Len(sLoopBefore) Then Eval(sLoopBefore)
                For dLoopVar = dLoopVarMin To dLoopVarMax Step dLoopVarStep
                    If IsLooped Then NumSet(sLoopKeep, dLoopVar)
                    If Len(sLoopAfter) Then Eval(sLoopAfter)
                    ' The debug branch checks EvalError after every Eval and also rejects fewer
                    ' than two points, because znX - 1 is the divisor in the sample spacing.
                    If bDebug Then
                        TempX = Eval(MinStr).Real
                        If EvalError() Then
                            My.Forms.frmMain.WaitCursor(False)
                            MinMax = EqErrorConstants.EQERR_MIN
                            Exit Function
                        End If
                        If TempX < fxMin Then
                            fxMin = TempX
                        ElseIf TempX > fxMax Then
                            fxMax = TempX
                        End If
                        TempX2 = Eval(MaxStr).Real
                        If EvalError() Then
                            My.Forms.frmMain.WaitCursor(False)
                            MinMax = EqErrorConstants.EQERR_MAX
                            Exit Function
                        End If
                        If TempX2 < fxMin Then
                            fxMin = TempX2
                        ElseIf TempX2 > fxMax Then
                            fxMax = TempX2
                        End If
                        ' The Double result is rounded to Integer by the implicit conversion
                        ' allowed under Option Strict Off, so 2.6 points becomes 3.
                        znX = Eval(PointStr).Real
                        If EvalError() Then
                            My.Forms.frmMain.WaitCursor(False)
                            MinMax = EqErrorConstants.EQERR_POINTS
                            Exit Function
                        End If
                        If (znX <= 1) Then
                            My.Forms.frmMain.WaitCursor(False)
                            MinMax = EqErrorConstants.EQERR_POINTS
                            Exit Function
                        End If
                        For w = 0 To znX - 1
                            ' This places znX points evenly from TempX to TempX2, both ends
                            ' included. For example, TempX 0, TempX2 10 and znX 5 give dx = 0,
                            ' 2.5, 5, 7.5, 10.
                            dx = TempX + (TempX2 - TempX) * w / (znX - 1)    'maßstab
                            Complex1 = Eval(sFuncStr)
                            If EvalError() Then
                                My.Forms.frmMain.WaitCursor(False)
                                MinMax = EqErrorConstants.EQERR_XFUNC
                                Exit Function
                            End If
                            ' Only purely real function values are accepted in debug mode, and any
                            ' sample with a nonzero imaginary part stops with
                            ' EQERR_XFUNCIMAGINARY.
                            If Complex1.Imag <> 0 Then
                                My.Forms.frmMain.WaitCursor(False)
                                MinMax = EqErrorConstants.EQERR_XFUNCIMAGINARY
                                Exit Function
                            End If
                            dFuncY = Complex1.Real
                            If dFuncY < fyMin Then
                                fyMin = dFuncY
                            ElseIf dFuncY > fyMax Then
                                fyMax = dFuncY
                            End If
                        Next w 'maßstab
                    Else
                        ' The non-debug branch repeats the same sampling without EvalError checks,
                        ' point-count checks or imaginary-part checks, and it keeps only the real
                        ' part of each result.
                        TempX = Eval(MinStr).Real
                        If TempX < fxMin Then
                            fxMin = TempX
                        ElseIf TempX > fxMax Then
                            fxMax = TempX
                        End If
                        TempX2 = Eval(MaxStr).Real
                        If TempX2 < fxMin Then
                            fxMin = TempX2
                        ElseIf TempX2 > fxMax Then
                            fxMax = TempX2
                        End If
                        ' Here znX is not validated, so the caller is expected to have run MinMax
                        ' in debug mode first if PointStr might yield fewer than two points.
                        znX = Eval(PointStr).Real 'maßstab
                        For w = 0 To znX - 1 'maßstab
                            dx = TempX + (TempX2 - TempX) * w / (znX - 1)    'maßstab
                            dFuncY = Eval(sFuncStr).Real
                            If dFuncY < fyMin Then
                                fyMin = dFuncY
                            ElseIf dFuncY > fyMax Then
                                fyMax = dFuncY
                            End If
                        Next w 'maßstab
                    End If
                Next dLoopVar

            Case FigTypeConstants.FIG_FUNC2
                Dim sFuncStrX, sFuncStrY As String
                Dim ox As Double
                Dim Complex1X As Complex


                ' For a parametric curve the shared variable is T, bound to ox. MinStr/MaxStr
                ' bound the parameter, while fx comes from XFuncStr and fy from YFuncStr evaluated
                ' at each parameter value.
                NumShared("T", ox)
                sFuncStrX = ModifyFuncStr(XFuncStr, "x") 'maßstab
                sFuncStrY = ModifyFuncStr(YFuncStr, "y")
                If Len(sLoopBefore) Then Eval(sLoopBefore)
                If IsLooped Then
                    NumSet(sLoopKeep, dLoopVarMin)
                    If Len(sLoopAfter) Then Eval(sLoopAfter)
                End If
                ' The seed is the curve point at the parameter given by MinStr, so both ranges
                ' start at zero width at that point.
                ox = Eval(MinStr).Real
                If bDebug Then
                    If EvalError() Then
                        My.Forms.frmMain.WaitCursor(False)
                        MinMax = EqErrorConstants.EQERR_MIN
                        Exit Function
                    End If
                End If

                Complex1X = Eval(sFuncStrX)
                If bDebug Then
                    If EvalError() Then
                        My.Forms.frmMain.WaitCursor(False)
                        MinMax = EqErrorConstants.EQERR_XFUNC
                        Exit Function
                    End If
                End If
                fxMin = Complex1X.Real
                fxMax = fxMin
                Complex1 = Eval(sFuncStrY)
                If bDebug Then
                    If EvalError() Then
                        My.Forms.frmMain.WaitCursor(False)
                        MinMax = EqErrorConstants.EQERR_YFUNC
                        Exit Function
                    End If
                End If
                fyMin = Complex1.Real
                fyMax = fyMin
                If Len(sLoopBefore) Then Eval(sLoopBefore)
                ' The loop handling is the same as in the single-function case: the loop variable
                ' is set and the epilogue runs before each parameter sweep.
                For dLoopVar = dLoopVarMin To dLoopVarMax Step dLoopVarStep
                    If IsLooped Then NumSet(sLoopKeep, dLoopVar)
                    If Len(sLoopAfter) Then Eval(sLoopAfter)
                    If bDebug Then
                        TempX = Eval(MinStr).Real
                        If EvalError() Then
                            My.Forms.frmMain.WaitCursor(False)
                            MinMax = EqErrorConstants.EQERR_MIN
                            Exit Function
                        End If
                        TempX2 = Eval(MaxStr).Real
                        If EvalError() Then
                            My.Forms.frmMain.WaitCursor(False)
                            MinMax = EqErrorConstants.EQERR_MAX
                            Exit Function
                        End If
                        znX = Eval(PointStr).Real
                        If EvalError() Then
                            My.Forms.frmMain.WaitCursor(False)
                            MinMax = EqErrorConstants.EQERR_POINTS
                            Exit Function
                        End If
                        If (znX <= 1) Then
                            My.Forms.frmMain.WaitCursor(False)
                            MinMax = EqErrorConstants.EQERR_POINTS
                            Exit Function
                        End If
                        'maßstab
                        For w = 0 To znX - 1
                            ' The parameter is spaced like dx in the single-function case, but
                            ' only the function values, not t itself, widen fx and fy.
                            ox = TempX + (TempX2 - TempX) * w / (znX - 1)
                            Complex1X = Eval(sFuncStrX)
                            If EvalError() Then
                                My.Forms.frmMain.WaitCursor(False)
                                MinMax = EqErrorConstants.EQERR_XFUNC
                                Exit Function
                            End If
                            If Complex1X.Imag <> 0 Then
                                My.Forms.frmMain.WaitCursor(False)
                                MinMax = EqErrorConstants.EQERR_XFUNCIMAGINARY
                                Exit Function
                            End If
                            dFuncX = Complex1X.Real
                            If dFuncX < fxMin Then
                                fxMin = dFuncX
                            ElseIf dFuncX > fxMax Then
                                fxMax = dFuncX
                            End If

                            Complex1 = Eval(sFuncStrY)
                            If EvalError() Then
                                My.Forms.frmMain.WaitCursor(False)
                                MinMax = EqErrorConstants.EQERR_YFUNC
                                Exit Function
                            End If
                            If Complex1.Imag <> 0 Then
                                My.Forms.frmMain.WaitCursor(False)
                                MinMax = EqErrorConstants.EQERR_YFUNCIMAGINARY
                                Exit Function
                            End If
                            dFuncY = Complex1.Real
                            If dFuncY < fyMin Then
                                fyMin = dFuncY
                            ElseIf dFuncY > fyMax Then
                                fyMax = dFuncY
                            End If

                            ' From the second sample on, each point is compared with the previous
                            ' one held in Complex2X/Complex2. If both real and imaginary parts
                            ' repeat, the scan stops with EQERR_NOCHANGE. If only the real parts
                            ' repeat, EQERR_NOCHANGEREAL is stored as the return value and
                            ' sampling continues, so that code is returned unless a later exit
                            ' assigns another.
                            If (w > 0) Then
                                If Complex1X.Real = Complex2X.Real And Complex1.Real = Complex2.Real Then
                                    If (Complex1X.Imag = Complex2X.Imag And Complex1.Imag = Complex2.Imag) Then
                                        My.Forms.frmMain.WaitCursor(False)
                                        MinMax = EqErrorConstants.EQERR_NOCHANGE
                                        Exit Function
                                    Else
                                        My.Forms.frmMain.WaitCursor(False)
                                        MinMax = EqErrorConstants.EQERR_NOCHANGEREAL
                                    End If
                                End If
                            End If

                            ' Keep this sample for the next comparison. The first sample (w = 0)
                            ' skips the comparison because nothing is stored yet for that sweep.
                            Complex2X = Complex1X
                            Complex2 = Complex1

                        Next w 'maßstab
                    Else

                        ' The non-debug path samples both functions without error or point-count
                        ' checks and uses only their real parts.
                        TempX = Eval(MinStr).Real
                        TempX2 = Eval(MaxStr).Real
                        znX = Eval(PointStr).Real 'maßstab
                        For w = 0 To znX - 1 'maßstab
                            ox = TempX + (TempX2 - TempX) * w / (znX - 1)    'maßstab
                            dFuncX = Eval(sFuncStrX).Real

                            dFuncY = Eval(sFuncStrY).Real
                            If dFuncX < fxMin Then
                                fxMin = dFuncX
                            ElseIf dFuncX > fxMax Then
                                fxMax = dFuncX
                            End If
                            If dFuncY < fyMin Then
                                fyMin = dFuncY
                            ElseIf dFuncY > fyMax Then
                                fyMax = dFuncY
                            End If
                        Next w 'maßstab
                    End If
                Next dLoopVar

            ' For a surface z = f(x, y), MinStr, MaxStr, PointStr and LoopStr each hold two parts
            ' split at the first "|". For example, MinStr "0|-1" starts x at 0 and y at -1. The
            ' loop clauses play no part in this case.
            Case FigTypeConstants.FIG_FUNCXYZ
                Dim sFuncStr As String
                Dim mz As Integer
                NumShared("X", dx)
                NumShared("Y", dy)
                ' If a string lacks "|", InStr returns 0 and Left receives length -1. That raises
                ' an error which ends in MinMaxError with EQERR_EQUATION.
                w = InStr(MinStr, "|")
                TempX = Eval(Left(MinStr, w - 1)).Real
                TempY = Eval(Mid(MinStr, w + 1)).Real

                w = InStr(MaxStr, "|")
                TempX2 = Eval(Left(MaxStr, w - 1)).Real
                TempY2 = Eval(Mid(MaxStr, w + 1)).Real
                ' The z range is seeded with the function value at the corner (TempX, TempY).
                dx = TempX
                dy = TempY

                sFuncStr = ModifyFuncStr(XFuncStr, "z")

                Complex1 = Eval(sFuncStr)
                If bDebug Then
                    If EvalError() Then
                        My.Forms.frmMain.WaitCursor(False)
                        MinMax = EqErrorConstants.EQERR_XFUNC
                        Exit Function
                    End If
                End If
                fzMin = Complex1.Real
                fzMax = fzMin

                ' The first grid takes its x count from the left part of PointStr and its y count
                ' from the left part of LoopStr, with y as the outer loop.
                w = InStr(PointStr, "|")
                znX = Eval(Left(PointStr, w - 1)).Real
                w = InStr(LoopStr, "|")
                znY = Eval(Left(LoopStr, w - 1)).Real

                If bDebug Then
                    For mz = 0 To znY - 1
                        ' For example, TempY -1, TempY2 1 and znY 3 give dy = -1, 0, 1.
                        dy = TempY + (TempY2 - TempY) * mz / (znY - 1)
                        For w = 0 To znX - 1
                            dx = TempX + (TempX2 - TempX) * w / (znX - 1)
                            Complex1 = Eval(sFuncStr)
                            If EvalError() Then
                                My.Forms.frmMain.WaitCursor(False)
                                MinMax = EqErrorConstants.EQERR_XFUNC
                                Exit Function
                            End If
                            dz = Complex1.Real
                            If dz < fzMin Then
                                fzMin = dz
                            ElseIf dz > fzMax Then
                                fzMax = dz
                            End If
                        Next w
                    Next mz
                Else 'maßstab
                    For mz = 0 To znY - 1 'maßstab
                        dy = TempY + (TempY2 - TempY) * mz / (znY - 1)    'maßstab
                        For w = 0 To znX - 1 'maßstab
                            dx = TempX + (TempX2 - TempX) * w / (znX - 1)    'maßstab
                            dz = Eval(sFuncStr).Real
                            If dz < fzMin Then
                                fzMin = dz
                            ElseIf dz > fzMax Then
                                fzMax = dz
                            End If
                        Next w 'maßstab
                    Next mz 'maßstab
                End If

                ' The second grid uses the right-hand parts: the x count comes from LoopStr and
                ' the y count from PointStr, with x as the outer loop. Both sets of counts
                ' contribute to one z range.
                w = InStr(LoopStr, "|")
                znX = Eval(Mid(LoopStr, w + 1)).Real 'maßstab
                w = InStr(PointStr, "|")
                znY = Eval(Mid(PointStr, w + 1)).Real 'maßstab
                If bDebug Then 'maßstab
                    For w = 0 To znX - 1 'maßstab
                        dx = TempX + (TempX2 - TempX) * w / (znX - 1)    'maßstab
                        For mz = 0 To znY - 1 'maßstab
                            dy = TempY + (TempY2 - TempY) * mz / (znY - 1)    'maßstab
                            Complex1 = Eval(sFuncStr)
                            If EvalError() Then
                                My.Forms.frmMain.WaitCursor(False)
                                MinMax = EqErrorConstants.EQERR_XFUNC
                                Exit Function
                            End If
                            dz = Complex1.Real
                            If dz < fzMin Then
                                fzMin = dz
                            ElseIf dz > fzMax Then
                                fzMax = dz
                            End If
                        Next mz
                    Next w 'maßstab
                Else
                    For w = 0 To znX - 1 'maßstab
                        dx = TempX + (TempX2 - TempX) * w / (znX - 1)    'maßstab
                        For mz = 0 To znY - 1 'maßstab
                            dy = TempY + (TempY2 - TempY) * mz / (znY - 1)    'maßstab
                            dz = Eval(sFuncStr).Real
                            If dz < fzMin Then
                                fzMin = dz
                            ElseIf dz > fzMax Then
                                fzMax = dz
                            End If
                        Next mz
                    Next w 'maßstab
                End If
                ' For surfaces the x and y ranges are the requested bounds themselves. They are
                ' ordered so that Min <= Max whichever of MinStr or MaxStr holds the larger value.
                If (TempX < TempX2) Then
                    fxMin = TempX
                    fxMax = TempX2
                Else
                    fxMin = TempX2
                    fxMax = TempX
                End If
                If TempY < TempY2 Then
                    fyMin = TempY
                    fyMax = TempY2
                Else
                    fyMin = TempY2
                    fyMax = TempY
                End If

        End Select
        ' This matches the VarClear at the start of the function.
        VarClear()
        My.Forms.frmMain.WaitCursor(False)
        Exit Function
MinMaxError:
        VarClear()
        My.Forms.frmMain.WaitCursor(False)
        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        MinMax = EqErrorConstants.EQERR_EQUATION
    End Function
    ''' <summary>
    ''' Sets fx/fy, and fz for surfaces, only for the three function figure types, and other types
    ''' return at once with the ranges unchanged. Under On Error Resume Next a failing Eval or Log
    ''' does not stop the steps after it.
    ''' </summary>
    Public Sub FuncRange()
        On Error Resume Next

        If (FigType <> FigTypeConstants.FIG_FUNC1) Then
            If (FigType <> FigTypeConstants.FIG_FUNC2) Then
                If (FigType <> FigTypeConstants.FIG_FUNCXYZ) Then
                    Exit Sub
                End If
            End If
        End If

        ' Auto range samples the function through MinMax in non-debug mode, and its error code is
        ' discarded here.
        If (AutoRange) Then
            MinMax(False)
        Else
            ' Otherwise the limits come from the Lim*Str expressions, which are evaluated after
            ' the loop prologue has run.
            Dim buff As String = BeforeLoop()
            If (Len(buff) > 0) Then
                Eval(buff)
            End If
            fxMin = Eval(LimX1Str).Real
            fxMax = Eval(LimX2Str).Real
            fyMin = Eval(LimY1Str).Real
            fyMax = Eval(LimY2Str).Real
            If (FigType = FigTypeConstants.FIG_FUNCXYZ) Then
                fzMin = Eval(LimZ1Str).Real
                fzMax = Eval(LimZ2Str).Real
            End If
        End If
        ' Log scaling uses the natural logarithm and happens before the zero-width check, so an
        ' empty range is widened in log space.
        If (LogX) Then
            ' x-Achse logarithmisch
            fxMin = System.Math.Log(fxMin)
            fxMax = System.Math.Log(fxMax)
        End If
        ' A zero-width range is widened by one unit on each side, so 3..3 becomes 2..4, which
        ' leaves the plotted span nonzero.
        If (fxMin = fxMax) Then
            fxMin = fxMin - 1
            fxMax = fxMax + 1
        End If

        If (LogY) Then
            ' y-Achse logarithmisch
            fyMin = System.Math.Log(fyMin)
            fyMax = System.Math.Log(fyMax)
        End If
        If (fyMin = fyMax) Then
            fyMin = fyMin - 1
            fyMax = fyMax + 1
        End If

        ' Only surfaces carry a z range, so curves skip this block.
        If (FigType = FigTypeConstants.FIG_FUNCXYZ) Then
            If (LogZ) Then
                ' z-Achse logarithmisch
                fzMin = System.Math.Log(fzMin)
                fzMax = System.Math.Log(fzMax)
            End If
            If (fzMin = fzMax) Then
                fzMin = fzMin - 1
                fzMax = fzMax + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the smallest x over this object's dxmin and the MinX of each object in the chain
    ''' that starts at MfHead and follows MfNext until Nothing.
    ''' </summary>
    Public Function [MinX2]() As Single

        Dim Temp1 As Single
        Dim Head As MfMake

        [MinX2] = dxmin

        Head = MfHead
        Do While Not Head Is Nothing
            Temp1 = Head.MinX()
            If [MinX2] > Temp1 Then
                [MinX2] = Temp1
            End If
            Head = Head.MfNext
        Loop

    End Function

    ''' <summary>
    ''' Uses the same chain walk as MinX2 but keeps the largest value, starting from this object's
    ''' dxmax.
    ''' </summary>
    Public Function [MaxX2]() As Single

        Dim Temp1 As Single
        Dim Head As MfMake


        [MaxX2] = dxmax
        Head = MfHead
        Do While Not Head Is Nothing
            Temp1 = Head.MaxX
            If [MaxX2] < Temp1 Then
                [MaxX2] = Temp1
            End If
            Head = Head.MfNext
        Loop
    End Function
    ''' <summary>
    ''' Uses the same chain walk as MinX2 on the y minimums, starting from dymin.
    ''' </summary>
    Public Function [MinY2]() As Single

        Dim Temp1 As Single
        Dim Head As MfMake

        [MinY2] = dymin

        Head = MfHead
        Do While Not Head Is Nothing
            Temp1 = Head.MinY()
            If [MinY2] > Temp1 Then
                [MinY2] = Temp1
            End If
            Head = Head.MfNext
        Loop

    End Function

    ''' <summary>
    ''' Uses the same chain walk as MaxX2 on the y maximums, starting from dymax.
    ''' </summary>
    Public Function [MaxY2]() As Single

        Dim Temp1 As Single
        Dim Head As MfMake


        [MaxY2] = dymax
        Head = MfHead
        Do While Not Head Is Nothing
            Temp1 = Head.MaxY
            If [MaxY2] < Temp1 Then
                [MaxY2] = Temp1
            End If
            Head = Head.MfNext
        Loop

    End Function
    ''' <summary>
    ''' Returns the width of the combined x extent of this object and the chain. For example,
    ''' minimums -2 and 0 with maximums 4 and 6 give 6 - (-2) = 8.
    ''' </summary>
    Public Function [SizeX2]() As Single
        Dim Min1 As Single
        Dim Max1 As Single
        Dim Temp1 As Single
        Dim Head As MfMake
        Min1 = dxmin
        Max1 = dxmax
        Head = MfHead
        Do While Not Head Is Nothing
            Temp1 = Head.MinX()
            If Min1 > Temp1 Then
                Min1 = Temp1
            End If
            Temp1 = Head.MaxX
            If Max1 < Temp1 Then
                Max1 = Temp1
            End If
            Head = Head.MfNext
        Loop
        [SizeX2] = Max1 - Min1
    End Function

    ''' <summary>
    ''' Returns the midpoint of the same combined x extent, so with the numbers above 0.5 * (-2 + 6)
    ''' = 2.
    ''' </summary>
    Public Function [CenterX2]() As Single
        Dim Min1 As Single
        Dim Max1 As Single
        Dim Temp1 As Single
        Dim Head As MfMake
        Min1 = dxmin
        Max1 = dxmax
        Head = MfHead
        Do While Not Head Is Nothing
            Temp1 = Head.MinX()
            If Min1 > Temp1 Then
                Min1 = Temp1
            End If
            Temp1 = Head.MaxX
            If Max1 < Temp1 Then
                Max1 = Temp1
            End If
            Head = Head.MfNext
        Loop
        [CenterX2] = 0.5 * (Min1 + Max1)
    End Function

    ''' <summary>
    ''' Returns the height of the combined y extent, folded the same way as SizeX2.
    ''' </summary>
    Public Function [SizeY2]() As Single
        Dim Min1 As Single
        Dim Max1 As Single
        Dim Temp1 As Single
        Dim Head As MfMake
        Min1 = dymin
        Max1 = dymax
        Head = MfHead
        Do While Not Head Is Nothing
            Temp1 = Head.MinY()
            If Min1 > Temp1 Then
                Min1 = Temp1
            End If
            Temp1 = Head.MaxY
            If Max1 < Temp1 Then
                Max1 = Temp1
            End If
            Head = Head.MfNext
        Loop
        [SizeY2] = Max1 - Min1
    End Function
    ''' <summary>
    ''' Returns the midpoint of the combined y extent, folded the same way as CenterX2.
    ''' </summary>
    Public Function [CenterY2]() As Single
        Dim Min1 As Single
        Dim Max1 As Single
        Dim Temp1 As Single
        Dim Head As MfMake

        Min1 = dymin
        Max1 = dymax
        Head = MfHead
        Do While Not Head Is Nothing
            Temp1 = Head.MinY()
            If Min1 > Temp1 Then
                Min1 = Temp1
            End If
            Temp1 = Head.MaxY
            If Max1 < Temp1 Then
                Max1 = Temp1
            End If
            Head = Head.MfNext
        Loop

        [CenterY2] = 0.5 * (Min1 + Max1)
    End Function

    ''' <summary>
    ''' These accessors return this object's own extents only, read straight from
    ''' dxmin/dxmax/dymin/dymax. The *2 variants fold the chain into them.
    ''' </summary>
    Public Function [MinX]() As Single
        [MinX] = dxmin
    End Function

    Public Function [SizeX]() As Single
        [SizeX] = dxmax - dxmin
    End Function

    Public Function [SizeY]() As Single
        [SizeY] = dymax - dymin
    End Function

    Public Function [MinY]() As Single
        [MinY] = dymin
    End Function

    Public Function MaxX() As Single
        MaxX = dxmax
    End Function

    Public Function MaxY() As Single
        MaxY = dymax
    End Function

    ''' <summary>
    ''' A group with an empty FundType returns True as soon as any child, searched depth first, uses
    ''' an arrow style. A group with any other FundType returns the default False, and other objects
    ''' test ArrowStyle &gt; 0.
    ''' </summary>
    Public Function ArrowStyleUsed() As Boolean

        If (FigType = FigTypeConstants.FIG_GROUP) Then
            If (FundType = "") Then
                For Each child As MfMake In Children
                    If (child.ArrowStyleUsed()) Then
                        ArrowStyleUsed = True
                        Exit Function
                    End If
                Next child
            End If
        Else
            ArrowStyleUsed = (ArrowStyle > 0)
        End If

    End Function

    ''' <summary>
    ''' Only groups can report an axis. An empty FundType searches the children recursively, and
    ''' FundType "axis" or "threed" counts directly. Non-group objects return the default False.
    ''' </summary>
    Public Function AxisUsed() As Boolean

        If (FigType = FigTypeConstants.FIG_GROUP) Then
            If (FundType = "") Then
                For Each child As MfMake In Children
                    If (child.AxisUsed()) Then
                        AxisUsed = True
                        Exit Function
                    End If
                Next child
            ElseIf (FundType = "axis" Or FundType = "threed") Then
                AxisUsed = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Copies this object's settings into mDestination field by field. RenderOffset is copied only
    ''' when bCopyOffset is set, and Caption is skipped when bNoCaptionCopy is set. Data and point
    ''' arrays go through CopyData/CopyPoints only when dn or zn is positive, so otherwise the
    ''' destination keeps whatever it already held.
    ''' </summary>
    Public Sub CopyObject(ByRef mDestination As MfMake, Optional bCopyOffset As Boolean = False, Optional bNoCaptionCopy As Boolean = False)

        ' With On Error Resume Next a failing assignment, such as cloning a missing font, is
        ' skipped and the remaining fields are still copied.
        On Error Resume Next

        With mDestination

            .ID = ID
            .FigType = FigType
            .FundType = FundType
            .MinStr = MinStr
            .MaxStr = MaxStr
            .XFuncStr = XFuncStr
            .YFuncStr = YFuncStr
            .LoopStr = LoopStr
            .PointStr = PointStr
            .DistanceStr = DistanceStr
            .PointMode = PointMode
            .LimX1Str = LimX1Str
            .LimX2Str = LimX2Str
            .LimY1Str = LimY1Str
            .LimY2Str = LimY2Str
            .LimZ1Str = LimZ1Str
            .LimZ2Str = LimZ2Str
            .KeepLimit = KeepLimit
            .CommentStr = CommentStr
            .ObjectName = ObjectName
            .Closed = Closed
            .ExchangeXY = ExchangeXY
            .LogX = LogX
            .LogY = LogY
            .LogZ = LogZ
            .Invisible = Invisible
            .Isotropic = Isotropic
            .GVAlign = GVAlign
            .Backmost = Backmost
            .IsLooped = IsLooped
            .IsBroken = IsBroken
            .IsLineMarker = IsLineMarker
            .AutoRange = AutoRange
            .WrapMode = WrapMode
            .WrapOption = WrapOption
            .BreakHeight = BreakHeight
            .m_LineColor = m_LineColor
            .m_LineStyle = m_LineStyle
            .m_LinePitch = m_LinePitch
            .m_PitchMode = m_PitchMode
            .m_LineAlphaInverse = m_LineAlphaInverse
            .m_FillColor = m_FillColor
            .m_FillStyle = m_FillStyle
            .m_FillPitch = m_FillPitch
            .m_FillWidth = m_FillWidth
            .m_FillAlpha = m_FillAlpha
            .m_PolyFillMode = m_PolyFillMode
            .m_BkColor = m_BkColor
            .m_BkMode = m_BkMode
            .m_LineWidth = m_LineWidth
            .NoPeriodic = NoPeriodic

            ' The arrays are handed over with UBound(dx) as their size together with the data
            ' extents, and the points go with the fx/fy range.
            If (dn > 0) Then
                .CopyData(dn, dnn, dx, dy, UBound(dx), dxmin, dymin, dxmax, dymax)
            End If
            If (zn > 0) Then
                .CopyPoints(zn, zpx, zpy, zpp, UBound(zpx), fxMin, fyMin, fxMax, fyMax)
            End If

            If (bNoCaptionCopy = False) Then
                .Caption = Caption
            End If

            ' The font is cloned so the two objects never share one Font instance, and disposing
            ' or changing one leaves the other intact.
            .m_Font = CType(m_Font.Clone(), System.Drawing.Font)
            .FontEscapement = FontEscapement
            .m_TextColor = m_TextColor
            .m_TextAlign = m_TextAlign
            .m_TextCharacterExtra = m_TextCharacterExtra
            .FontBaseline = FontBaseline
            .ClickCount = ClickCount
            .ClickTiming = ClickTiming
            .ClickAnimation = ClickAnimation
            .ClickAnimationTime = ClickAnimationTime
            .HideCount = HideCount
            .HideTiming = HideTiming
            .HideAnimation = HideAnimation
            .HideAnimationTime = HideAnimationTime
            .PicDirection = PicDirection
            .PicSizePercent = PicSizePercent
            .PicSizeClip = PicSizeClip
            .PicSizeMode = PicSizeMode
            .UseTrpColor = UseTrpColor
            .TrpColor = TrpColor
            .AlphaInverse = AlphaInverse
            .m_Locked = m_Locked
            .m_PosLocked = m_PosLocked
            .AllowSWBorder = AllowSWBorder
            .EchoNumEchos = EchoNumEchos
            .EchoX = EchoX
            .EchoY = EchoY
            .EchoSize = EchoSize
            .EchoRed = EchoRed
            .EchoGreen = EchoGreen
            .EchoBlue = EchoBlue
            .EchoLineMode = EchoLineMode
            .EchoBackword = EchoBackword
            .EchoSizeMode = EchoSizeMode
            .ArrowAngle = ArrowAngle
            .ArrowLength = ArrowLength
            .ArrowStyle = ArrowStyle
            .ArrowLineWidth = ArrowLineWidth
            .ArrowRotation = ArrowRotation
            .UseVector = UseVector
            .StartVector = StartVector
            .EndVector = EndVector
            .StartVecLength = StartVecLength
            .EndVecLength = EndVecLength

            If bCopyOffset Then
                .RenderOffsetX = RenderOffsetX
                .RenderOffsetY = RenderOffsetY
            End If

            .ThreeDDistance = ThreeDDistance
            .GeometricPen = GeometricPen
            .GradationMode = GradationMode
            .DropShadowMode = DropShadowMode
            .m_DropShadowWidth = m_DropShadowWidth
            .m_DropShadowColor = m_DropShadowColor
            .DropShadowDistance = DropShadowDistance
            .DropShadowAngle = DropShadowAngle
            .DropShadowFrame = DropShadowFrame

            .PictureName = PictureName
            .Selected = Selected

        End With

    End Sub

    ''' <summary>
    ''' Replaces MfDest's children with recursive copies of this object's children and rebuilds
    ''' their MfPrev/MfNext links among the copies. It then copies this object's own fields and
    ''' recalculates MfDest's points.
    ''' </summary>
    Public Sub CopyGroup(ByRef MfDest As MfMake)
        On Error GoTo CopyGroupError

        ' Existing children are removed first so the copies occupy indexes 1..nc, matching the
        ' source collection.
        If (MfDest.ChildrenCount() <> 0) Then
            MfDest.DeleteChildren(False)
        End If
        Dim i As Integer
        Dim nc As Integer = ChildrenCount()
        If (nc > 0) Then
            Dim MfHead As MfMake
            For i = 1 To nc Step 1
                With Children(i)
                    ' Each source child's ID is overwritten with its 1-based position, and the
                    ' second loop depends on this to find the copy of a linked sibling by index.
                    .ID = i
                    MfHead = New MfMake
                    ' The copy is recursive: the child's whole subtree is copied into the new
                    ' object before that object is added and parented to MfDest.
                    .CopyGroup(MfHead)
                    MfDest.Children.Add(MfHead, Nothing, Nothing, Nothing)
                    MfHead.MfParent = MfDest
                End With
            Next i
            ' The second pass runs only once all copies exist. For example, if source child 3 has
            ' MfPrev pointing at child 2 (now ID 2), copy 3's MfPrev becomes MfDest.Children(2).
            For i = 1 To nc Step 1
                With Children(i)
                    If (Not .MfPrev Is Nothing) Then
                        MfDest.Children(i).MfPrev = MfDest.Children(.MfPrev.ID)
                    End If
                    If (Not .MfNext Is Nothing) Then
                        MfDest.Children(i).MfNext = MfDest.Children(.MfNext.ID)
                    End If
                End With
            Next i
        End If
        If (FigType = FigTypeConstants.FIG_GROUP) Then
            MfDest.GroupComplete(0.0F, 0.0F, 0.0F, 0.0F)
        End If
        ' CopyObject runs after the children and links are in place. It copies ID, caption and
        ' data, but not the render offset.
        CopyObject(MfDest, False, False)

        ' Points are recalculated from the fields just copied.
        MfDest.CalcPoints(False)
        Exit Sub

' An error stops the copy where it occurs and is shown in a message box, so MfDest may then hold
' only some of the children.
CopyGroupError:

        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

End Class
