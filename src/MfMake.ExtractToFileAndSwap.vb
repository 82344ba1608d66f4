' Writes figure vertex data to a delimited text file and reverses the drawing direction of
' figures. A figure is either one object or a chain linked through MfPrev and MfNext.
' ExtractToFile reads either the raw vertices (dn, dx, dy) or the computed points (zn, zpx, zpy).
' It can rescale them from a plot range onto a target range with linear or log axes, and for a
' group it merges every child's data into one table. CanSwap and CanSwapEx report whether a
' reversal applies, and SwapEx uses the Operated flag to visit objects once, calls Swap on each
' chain member, relinks the chain backwards and recalculates points. UnionPrev merges an object
' into its predecessor, CalcArea gives a signed area, and the poly-polygon helpers reset shared
' buffer fields.
Partial Friend Class MfMake

    ''' <summary>
    ''' A delim of 2 selects a comma and any other value selects a tab. An empty or blank sRange
    ''' writes values unscaled, while bLogX and bLogY pick log mapping for each axis when a range is
    ''' given. The file is opened in Output mode, so an existing file of that name is replaced.
    ''' </summary>
    Public Sub ExtractToFile(FileName As String, delim As Integer,
                             Optional ByRef sRange As String = "",
                             Optional ByRef bLogX As Boolean = False, Optional ByRef bLogY As Boolean = False)
        Dim fn As Short, prtstr As String
        Dim minx As Double, maxx As Double, miny As Double, maxy As Double
        Dim minPx As Double, maxPx As Double, maxPy As Double, minPy As Double
        Dim hasdiffxy As Boolean, obj As MfMake = Nothing
        Dim xydiff As Boolean, db() As Single = Nothing
        Dim da(,) As Single = Nothing, idx As Integer, i As Integer, j As Integer
        Dim col() As Integer = Nothing, mx As Integer = Nothing, ofc As Integer
        Dim num As Integer, ip As Integer, mnstr As String

        ' Only a group with an empty FundType is merged here. A group with FundType set fails the
        ' ElseIf type test below and gets the message box.
        If FigType = FigTypeConstants.FIG_GROUP And FundType = "" Then
            ' A group with one child exports exactly as that child would, with the same arguments.
            If ChildrenCount() = 1 Then
                Children.Item(1).ExtractToFile(FileName, delim, sRange, bLogX, bLogY)
                Exit Sub
            End If
            num = ChildrenCount()
            ReDim col(num - 1)
            idx = 0
            ' col receives each child's DataCount and mx the largest of them. If any child is not
            ' a line, the sub returns before any file is opened and shows no message.
            For Each obj In Children
                If obj.FigType <> FigTypeConstants.FIG_LINE Then Exit Sub
                ofc = obj.DataCount
                If ofc > mx Then mx = ofc
                col(idx) = ofc
                idx = idx + 1
            Next obj
            i = 0
            ' i is zero only on the first child, which stores its count in i and copies its X
            ' values into db. Each later child is compared by count and by every X value, and the
            ' first mismatch sets xydiff.
            For Each obj In Children
                With obj
                    If i Then
                        If i <> .DataCount Then
                            xydiff = True : Exit For
                        Else
                            For j = 0 To i - 1
                                If db(j) <> .DataX(j) Then
                                    xydiff = True : Exit For
                                End If
                            Next j
                            If xydiff Then Exit For
                        End If
                    Else
                        i = .DataCount
                        ReDim db(i - 1)
                        For j = 0 To i - 1
                            db(j) = .DataX(j)
                        Next j
                    End If
                End With
            Next obj

            idx = 0
            ' With differing X data each child gets its own X and Y column pair. For example,
            ' children of 3 and 5 points give a 5-row table with columns X1, Y1, X2, Y2.
            If xydiff Then
                '異なる表計算データの結合
                ReDim da(mx - 1, 2 * num - 1)
                ip = 0
                For Each obj In Children
                    With obj
                        For i = 0 To col(ip) - 1
                            da(i, idx) = .DataX(i)
                            da(i, idx + 1) = .DataY(i)
                        Next i
                        ip += 1 : idx += 2
                    End With
                Next obj
            Else
                '共通表計算データの結合
                ReDim da(mx - 1, num)
                ' With shared X data, column 0 holds the first child's X values and column k holds
                ' child k's Y values, giving num+1 columns. All children have mx points here,
                ' because a count mismatch would have set xydiff.
                For Each obj In Children
                    With obj
                        If idx = 0 Then
                            For i = 0 To mx - 1
                                da(i, idx) = .DataX(i)
                            Next i
                            idx += 1
                        End If
                        For i = 0 To mx - 1
                            da(i, idx) = .DataY(i)
                        Next i
                        idx += 1
                    End With
                Next obj
            End If
        ElseIf FigType <> FigTypeConstants.FIG_LINE AndAlso FigType <> FigTypeConstants.FIG_CURVE AndAlso FigType <> FigTypeConstants.FIG_FUNC1 AndAlso FigType <> FigTypeConstants.FIG_FUNC2 Then
            GMsgBox("直線オブジェクト、曲線オブジェクト、関数オブジェクト以外の頂点データはファイルに出力できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        ' hasdiffxy True exports the vertex arrays or the merged table. When it stays False the
        ' computed zpx/zpy points are written, which is always the case for the function types.
        If (FigType = FigTypeConstants.FIG_LINE Or num > 0) Then
            hasdiffxy = True
        ElseIf FigType = FigTypeConstants.FIG_CURVE Then
            ' Cancel aborts before the file is opened. No exports the curve's vertices, and any
            ' other answer exports its computed points.
            Select Case CurveOutputMsgBox()
                Case vbCancel
                    Exit Sub
                Case vbNo
                    hasdiffxy = True
            End Select
        End If

        frmMain.WaitCursor(True)

        If delim = 2 Then
            mnstr = ","
        Else
            mnstr = vbTab
        End If

        fn = FreeFile()
        FileOpen(fn, FileName, OpenMode.Output)

        ' The range string is read as eight '|'-separated fields in order: plot x min, x max, y
        ' min, y max, then target x min, x max, y min, y max. maxx and maxy end up holding the
        ' plot spans, not the upper bounds.
        If Len(Trim(sRange)) <> 0 Then
            minx = GetParamLine(sRange, "|")
            maxx = GetParamLine(sRange, "|") - minx
            miny = GetParamLine(sRange, "|")
            maxy = GetParamLine(sRange, "|") - miny
            minPx = GetParamLine(sRange, "|")
            maxPx = GetParamLine(sRange, "|")
            minPy = GetParamLine(sRange, "|")
            maxPy = GetParamLine(sRange, "|")
            If hasdiffxy Then
                ' Each value maps linearly from the plot span onto the target span. Example: plot
                ' x 0..10 and target 100..200 turn maxPx into 100, so dx=5 gives 100+100*5/10=150.
                If Not bLogX And Not bLogY Then
                    maxPx -= minPx
                    maxPy -= minPy
                    ' num is zero whenever no group was merged, so the single object's dn/dx/dy
                    ' vertices are used.
                    If num = 0 Then
                        For idx = 0 To dn - 1
                            PrintLine(fn, CSng(minPx + maxPx * (dx(idx) - minx) / maxx) & mnstr & CSng(minPy + maxPy * (dy(idx) - miny) / maxy))
                        Next idx
                    Else
                        ' Rows run to the longest child. Each child contributes an X,Y pair per
                        ' row while idx is below its own count.
                        If xydiff Then
                            For idx = 0 To mx - 1
                                prtstr = ""
                                For j = 0 To num - 1
                                    If j > 0 Then prtstr = prtstr & mnstr
                                    If idx < col(j) Then
                                        prtstr = prtstr &
                                            CSng(minPx + maxPx * (da(idx, 2 * j) - minx) / maxx) & mnstr &
                                            CSng(minPy + maxPy * (da(idx, 2 * j + 1) - miny) / maxy)
                                    Else
                                        ' A child with no point in this row adds one delimiter
                                        ' here and the next child adds another, so the row holds
                                        ' an empty pair in that child's place.
                                        prtstr = prtstr & mnstr
                                    End If
                                Next j
                                PrintLine(fn, prtstr)
                            Next idx
                        Else
                            ' Each row is the shared X followed by one mapped Y per child.
                            For idx = 0 To mx - 1
                                prtstr = CSng(minPx + maxPx * (da(idx, 0) - minx) / maxx)
                                For j = 1 To num
                                    prtstr = prtstr &
                                        mnstr &
                                        CSng(minPy + maxPy * (da(idx, j) - miny) / maxy)
                                Next j
                                PrintLine(fn, prtstr)
                            Next idx
                        End If
                    End If
                ElseIf bLogX And Not bLogY Then
                    ' For a log X axis the target bounds become log10 values, the interpolation
                    ' runs in that space and the result is raised to the power of 10. Example:
                    ' target 1..100 becomes 0..2, so a point halfway across the plot span gives
                    ' 10^1=10. Non-positive bounds give -Infinity or NaN from Math.Log10.
                    minPx = Math.Log10(minPx)
                    maxPx = Math.Log10(maxPx)
                    maxPx -= minPx
                    maxPy -= minPy
                    If num = 0 Then
                        For idx = 0 To dn - 1
                            PrintLine(fn, CSng(10 ^ (minPx + maxPx * (dx(idx) - minx) / maxx)) & mnstr & CSng(minPy + maxPy * (dy(idx) - miny) / maxy))
                        Next idx
                    Else
                        If xydiff Then
                            For idx = 0 To mx - 1
                                prtstr = ""
                                For j = 0 To num - 1
                                    If j > 0 Then prtstr = prtstr & mnstr
                                    If idx < col(j) Then
                                        prtstr = prtstr &
                                            CSng(10 ^ (minPx + maxPx * (da(idx, 2 * j) - minx) / maxx)) & mnstr &
                                            CSng(minPy + maxPy * (da(idx, 2 * j + 1) - miny) / maxy)
                                    Else
                                        prtstr = prtstr & mnstr
                                    End If
                                Next j
                                PrintLine(fn, prtstr)
                            Next idx
                        Else
                            For idx = 0 To mx - 1
                                prtstr = CSng(10 ^ (minPx + maxPx * (da(idx, 0) - minx) / maxx))
                                For j = 1 To num
                                    prtstr = prtstr &
                                        mnstr &
                                        CSng(minPy + maxPy * (da(idx, j) - miny) / maxy)
                                Next j
                                PrintLine(fn, prtstr)
                            Next idx
                        End If
                    End If
                ElseIf Not bLogX And bLogY Then
                    ' Same scheme as the log X case, applied to the Y target bounds only.
                    minPy = Math.Log10(minPy)
                    maxPy = Math.Log10(maxPy)
                    maxPx -= minPx
                    maxPy -= minPy
                    If num = 0 Then
                        For idx = 0 To dn - 1
                            PrintLine(fn, CSng(minPx + maxPx * (dx(idx) - minx) / maxx) & mnstr & CSng(10 ^ (minPy + maxPy * (dy(idx) - miny) / maxy)))
                        Next idx
                    Else
                        If xydiff Then
                            For idx = 0 To mx - 1
                                prtstr = ""
                                For j = 0 To num - 1
                                    If j > 0 Then prtstr = prtstr & mnstr
                                    If idx < col(j) Then
                                        prtstr = prtstr &
                                            CSng(minPx + maxPx * (da(idx, 2 * j) - minx) / maxx) & mnstr &
                                            CSng(10 ^ (minPy + maxPy * (da(idx, 2 * j + 1) - miny) / maxy))
                                    Else
                                        prtstr = prtstr & mnstr
                                    End If
                                Next j
                                PrintLine(fn, prtstr)
                            Next idx
                        Else
                            For idx = 0 To mx - 1
                                prtstr = CSng(minPx + maxPx * (da(idx, 0) - minx) / maxx)
                                For j = 1 To num
                                    prtstr = prtstr &
                                        mnstr &
                                        CSng(10 ^ (minPy + maxPy * (da(idx, j) - miny) / maxy))
                                Next j
                                PrintLine(fn, prtstr)
                            Next idx
                        End If
                    End If
                Else
                    ' Both target ranges are converted to log10 and both outputs are
                    ' exponentiated.
                    minPx = Math.Log10(minPx)
                    maxPx = Math.Log10(maxPx)
                    minPy = Math.Log10(minPy)
                    maxPy = Math.Log10(maxPy)
                    maxPx -= minPx
                    maxPy -= minPy
                    If num = 0 Then
                        For idx = 0 To dn - 1
                            PrintLine(fn, CSng(10 ^ (minPx + maxPx * (dx(idx) - minx) / maxx)) & mnstr & CSng(10 ^ (minPy + maxPy * (dy(idx) - miny) / maxy)))
                        Next idx
                    Else
                        If xydiff Then
                            For idx = 0 To mx - 1
                                prtstr = ""
                                For j = 0 To num - 1
                                    If j > 0 Then prtstr = prtstr & mnstr
                                    If idx < col(j) Then
                                        prtstr = prtstr &
                                            CSng(10 ^ (minPx + maxPx * (da(idx, 2 * j) - minx) / maxx)) & mnstr &
                                            CSng(10 ^ (minPy + maxPy * (da(idx, 2 * j + 1) - miny) / maxy))
                                    Else
                                        prtstr = prtstr & mnstr
                                    End If
                                Next j
                                PrintLine(fn, prtstr)
                            Next idx
                        Else
                            For idx = 0 To mx - 1
                                prtstr = CSng(10 ^ (minPx + maxPx * (da(idx, 0) - minx) / maxx))
                                For j = 1 To num
                                    prtstr = prtstr &
                                        mnstr &
                                        CSng(10 ^ (minPy + maxPy * (da(idx, j) - miny) / maxy))
                                Next j
                                PrintLine(fn, prtstr)
                            Next idx
                        End If
                    End If
                End If
            Else
                ' When AdjustZn returns True, the last computed point is left out (upper bound
                ' zn-2 instead of zn-1).
                Dim kmx As Integer
                If AdjustZn() Then
                    kmx = zn - 2
                Else
                    kmx = zn - 1
                End If

                ' The four axis cases repeat the vertex formulas, with zpx/zpy in place of dx/dy.
                If Not bLogX And Not bLogY Then
                    maxPx -= minPx
                    maxPy -= minPy
                    For idx = 0 To kmx
                        PrintLine(fn, CSng(minPx + maxPx * (zpx(idx) - minx) / maxx) & mnstr & CSng(minPy + maxPy * (zpy(idx) - miny) / maxy))
                    Next idx
                ElseIf bLogX And Not bLogY Then
                    minPx = Math.Log10(minPx)
                    maxPx = Math.Log10(maxPx)
                    maxPx -= minPx
                    maxPy -= minPy
                    For idx = 0 To kmx
                        PrintLine(fn, CSng(10 ^ (minPx + maxPx * (zpx(idx) - minx) / maxx)) & mnstr & CSng(minPy + maxPy * (zpy(idx) - miny) / maxy))
                    Next idx
                ElseIf Not bLogX And bLogY Then
                    minPy = Math.Log10(minPy)
                    maxPy = Math.Log10(maxPy)
                    maxPx -= minPx
                    maxPy -= minPy
                    For idx = 0 To kmx
                        PrintLine(fn, CSng(minPx + maxPx * (zpx(idx) - minx) / maxx) & mnstr & CSng(10 ^ (minPy + maxPy * (zpy(idx) - miny) / maxy)))
                    Next idx
                Else
                    minPx = Math.Log10(minPx)
                    maxPx = Math.Log10(maxPx)
                    minPy = Math.Log10(minPy)
                    maxPy = Math.Log10(maxPy)
                    maxPx -= minPx
                    maxPy -= minPy
                    For idx = 0 To kmx
                        PrintLine(fn, CSng(10 ^ (minPx + maxPx * (zpx(idx) - minx) / maxx)) & mnstr & CSng(10 ^ (minPy + maxPy * (zpy(idx) - miny) / maxy)))
                    Next idx
                End If
            End If
        Else
            ' With no range string, values are written unscaled, converted to Single text.
            If hasdiffxy Then
                If num = 0 Then
                    For idx = 0 To dn - 1
                        PrintLine(fn, CSng(dx(idx)) & mnstr & CSng(dy(idx)))
                    Next idx
                Else
                    If xydiff Then
                        For idx = 0 To mx - 1
                            prtstr = ""
                            For j = 0 To num - 1
                                If j > 0 Then prtstr = prtstr & mnstr
                                If idx < col(j) Then
                                    ' da is already Single, so its values are concatenated without
                                    ' a CSng call.
                                    prtstr = prtstr & da(idx, 2 * j) & mnstr & da(idx, 2 * j + 1)
                                Else
                                    prtstr = prtstr & mnstr
                                End If
                            Next j
                            PrintLine(fn, prtstr)
                        Next idx
                    Else
                        For idx = 0 To mx - 1
                            prtstr = CSng(da(idx, 0))
                            For j = 1 To num
                                prtstr = prtstr & mnstr & da(idx, j)
                            Next j
                            PrintLine(fn, prtstr)
                        Next idx
                    End If
                End If
            Else
                ' The same AdjustZn rule decides whether the final computed point is written.
                If AdjustZn() Then
                    For idx = 0 To zn - 2
                        PrintLine(fn, CSng(zpx(idx)) & mnstr & CSng(zpy(idx)))
                    Next idx
                Else
                    For idx = 0 To zn - 1
                        PrintLine(fn, CSng(zpx(idx)) & mnstr & CSng(zpy(idx)))
                    Next idx
                End If
            End If
        End If
        ' The wait cursor is restored only after the file is closed. A failure before this line
        ' leaves both the file and the cursor state as they were.
        FileClose(fn)
        frmMain.WaitCursor(False)
    End Sub

    ''' <summary>
    ''' True only for a standalone line or curve that has neither a predecessor nor a successor.
    ''' </summary>
    Public Function CanSwap() As Boolean
        CanSwap = (MfPrev Is Nothing And MfNext Is Nothing And (FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE))
    End Function

    ''' <summary>
    ''' Returns False by default whenever it leaves through Exit Function. A group passes only if
    ''' every chain head among its children passes recursively, and a non-group passes if every
    ''' member of its chain is a line, curve or function.
    ''' </summary>
    Public Function CanSwapEx() As Boolean
        Dim obj As MfMake

        If FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each obj In Children
                    ' Children that have an MfPrev are skipped, because the check on a head walks
                    ' the chain from MfHead onward.
                    If obj.MfPrev Is Nothing AndAlso obj.CanSwapEx() = False Then Exit Function
                Next obj
                CanSwapEx = True
            Else
                ' A group with FundType set is never swappable.
                Exit Function
            End If
        Else
            obj = MfHead
            Do
                If Not (obj.FigType = FigTypeConstants.FIG_LINE Or obj.FigType = FigTypeConstants.FIG_CURVE Or obj.FigType = FigTypeConstants.FIG_FUNC1 Or obj.FigType = FigTypeConstants.FIG_FUNC2) Then Exit Function
                obj = obj.MfNext
            Loop Until obj Is Nothing
            CanSwapEx = True
        End If
    End Function

    ''' <summary>
    ''' Reverses the direction of this single object and leaves the links to its neighbours
    ''' unchanged. Data sources are left as they are.
    ''' </summary>
    Public Sub Swap()
        Dim work As String, sinus As Single, ss As Single, se As Single, st As Single
        Dim flg As Integer
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        ' Function objects are reversed by exchanging MinStr and MaxStr only. Their points are not
        ' touched.
        If FigType = FigTypeConstants.FIG_FUNC1 Or FigType = FigTypeConstants.FIG_FUNC2 Then
            work = MaxStr
            MaxStr = MinStr
            MinStr = work
            Exit Sub
        End If

        If FigType = FigTypeConstants.FIG_CURVE Then
            ' A two-point curve without vector bits toggles between VECTOR_NONE and
            ' VECTOR_BACKWARD and swaps its two points. It returns early because the general
            ' reversal below would swap the two points back.
            If dn = 2 AndAlso (UseVector And VectorStyleConstants.VECTOR_MASK) = 0 Then
                If UseVector = VectorStyleConstants.VECTOR_NONE Then
                    UseVector = VectorStyleConstants.VECTOR_BACKWARD
                Else
                    UseVector = VectorStyleConstants.VECTOR_NONE
                End If
                sinus = dx(0) : dx(0) = dx(1) : dx(1) = sinus
                sinus = dy(0) : dy(0) = dy(1) : dy(1) = sinus
                Exit Sub
            End If
            ' The start and end tangent settings change places. The old end length and an angle
            ' turned by 180 degrees become the start values, and the old start ones become the end
            ' values. A side that had neither of its two bits set passes a zero length and angle
            ' to the other side.
            If (UseVector And VectorStyleConstants.VECTOR_MASK) <> 0 Then
                If (UseVector And VectorStyleConstants.VECTOR_START) <> 0 Then
                    flg = flg Or 4
                    st = StartVecLength
                    se = LimitAngle(StartVector + 180)
                ElseIf (UseVector And VectorStyleConstants.VECTOR_FROMLINE) <> 0 Then
                    flg = flg Or 8
                    st = StartVecLength
                    se = 0
                End If
                If (UseVector And VectorStyleConstants.VECTOR_END) <> 0 Then
                    flg = flg Or 1
                    ss = EndVecLength
                    sinus = LimitAngle(EndVector + 180)
                ElseIf (UseVector And VectorStyleConstants.VECTOR_TOLINE) <> 0 Then
                    flg = flg Or 2
                    ss = EndVecLength
                    sinus = 0
                End If
                ' UseVector is replaced wholesale by the bits collected in flg, so any bit outside
                ' these four branches is dropped.
                UseVector = CType(flg, VectorStyleConstants)
                StartVector = sinus
                StartVecLength = ss
                EndVector = se
                EndVecLength = st
            End If
        End If

        ' The vertices are reversed through temporary copies and block-copied back, 4 bytes per
        ' Single. Example: dn=3 turns (a,b,c) into (c,b,a).
        Dim pos As Integer
        Dim idx As Integer = dn - 1

        Dim wrkx(idx) As Single
        Dim wrky(idx) As Single
        For pos = 0 To idx
            wrkx(pos) = dx(idx - pos)
            wrky(pos) = dy(idx - pos)
        Next pos

        RtlMoveMemorySS(dx(0), wrkx(0), 4 * dn)
        RtlMoveMemorySS(dy(0), wrky(0), 4 * dn)

    End Sub

    ''' <summary>
    ''' Reverses a whole chain or, for a plain group, every chain inside it. Operated is set here
    ''' and not cleared, so repeat calls on the same object do nothing until something else resets
    ''' it.
    ''' </summary>
    Public Sub SwapEx()
        Dim obj As MfMake, maxidx As Integer, i As Integer
        Dim mfoutline As MfPageObj, ts As Single, flg As Integer, st As Boolean

        If Operated Then Exit Sub

        ' Operated is set before the type checks, so data sources and groups are marked as visited
        ' too.
        Operated = True
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        If FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                ' Children already handled through an earlier chain member are skipped by their
                ' Operated flag.
                For Each obj In Children
                    If obj.Operated = False Then obj.SwapEx()
                Next obj
            End If
            Exit Sub
        End If
        If FigType <> FigTypeConstants.FIG_LINE And FigType <> FigTypeConstants.FIG_CURVE And FigType <> FigTypeConstants.FIG_FUNC1 And FigType <> FigTypeConstants.FIG_FUNC2 Then Exit Sub

        obj = MfHead
        mfoutline = New MfPageObj

        ' The walk runs from MfHead. It marks every member as visited, stores it in the 1-based
        ' mfoutline collection and reverses its points.
        Do
            obj.Operated = True
            mfoutline.Add(obj, Nothing, Nothing, Nothing)
            obj.Swap()
            obj = obj.MfNext
        Loop Until obj Is Nothing

        maxidx = mfoutline.Count
        ' A single-member chain needs no relinking.
        If maxidx > 1 Then
            ' The old head becomes the tail and the old tail becomes the head.
            mfoutline.Item(1).MfNext = Nothing
            mfoutline.Item(maxidx).MfPrev = Nothing

            ' Closed and the arrow length, angle and style are exchanged between the two ends,
            ' because those ends trade places.
            st = mfoutline.Item(1).Closed
            mfoutline.Item(1).Closed = mfoutline.Item(maxidx).Closed
            mfoutline.Item(maxidx).Closed = st

            ts = mfoutline.Item(1).m_ArrowLength
            mfoutline.Item(1).m_ArrowLength = mfoutline.Item(maxidx).m_ArrowLength
            mfoutline.Item(maxidx).m_ArrowLength = ts

            ts = mfoutline.Item(1).m_ArrowAngle
            mfoutline.Item(1).m_ArrowAngle = mfoutline.Item(maxidx).m_ArrowAngle
            mfoutline.Item(maxidx).m_ArrowAngle = ts

            flg = mfoutline.Item(1).m_ArrowStyle
            mfoutline.Item(1).m_ArrowStyle = mfoutline.Item(maxidx).m_ArrowStyle
            mfoutline.Item(maxidx).m_ArrowStyle = flg

            ' The line and fill colours and styles are copied one way, from the old head to the
            ' old tail. The old head keeps its own.
            mfoutline.Item(maxidx).LineColor = mfoutline.Item(1).LineColor
            mfoutline.Item(maxidx).FillColor = mfoutline.Item(1).FillColor
            mfoutline.Item(maxidx).LineStyle = mfoutline.Item(1).LineStyle
            mfoutline.Item(maxidx).FillStyle = mfoutline.Item(1).FillStyle

            ' Each link is reversed from the tail backwards. For members A, B, C this sets
            ' C.MfNext=B, B.MfPrev=C, B.MfNext=A and A.MfPrev=B, so the chain runs C, B, A.
            i = maxidx
            While i >= 2
                mfoutline.Item(i).MfNext = mfoutline.Item(i - 1)
                mfoutline.Item(i - 1).MfPrev = mfoutline.Item(i)
                i -= 1
            End While
        End If

        ' Points are recalculated only after every link and property has been rewritten.
        For i = 1 To maxidx
            mfoutline.Item(i).CalcPoints(False)
        Next i
    End Sub

    ''' <summary>
    ''' Appends this object's vertices to its predecessor and unlinks this object from the chain.
    ''' Nothing happens for a data source or for an object without a predecessor.
    ''' </summary>
    Public Sub UnionPrev()
        Dim idx As Integer, wobj As MfMake

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        If MfPrev IsNot Nothing Then
            wobj = MfPrev
            ' Index 0 is skipped, so only vertices 1 to dn-1 are appended.
            For idx = 1 To dn - 1
                wobj.AddData(dx(idx), dy(idx))
            Next idx
            wobj = Nothing
            ' The neighbours are joined around this object. This object's own MfPrev and MfNext
            ' are not cleared here.
            MfPrev.MfNext = MfNext
            If Not MfNext Is Nothing Then MfNext.MfPrev = MfPrev
        End If

    End Sub

    ''' <summary>
    ''' Shoelace sum over consecutive vertex pairs, without the term from the last vertex back to
    ''' the first. The result is signed: positive when the vertices run counterclockwise with y up.
    ''' Example: (0,0), (1,0), (0,1) gives terms 0 and 1, so 0.5.
    ''' </summary>
    Public Function CalcArea() As Double
        Dim idx As Integer, res As Double

        For idx = 0 To dn - 2
            res += (dx(idx) * dy(idx + 1) - dy(idx) * dx(idx + 1))
        Next idx

        CalcArea = 0.5 * res

    End Function

    ''' <summary>
    ''' Clears the four shared poly-polygon buffer fields and sets pubForPolyPolygon to True.
    ''' </summary>
    Private Sub InitPolypolygon()
        pubForPolyPolygon = True
        ptsPolyPolygon = Nothing
        nptPolyPolygon = Nothing
        ntpPolyPolygon = 0
        numPolyPolygon = 0
    End Sub

    ''' <summary>
    ''' Clears the same fields as InitPolypolygon and differs only in leaving pubForPolyPolygon
    ''' False.
    ''' </summary>
    Private Sub EndPolyPolygon()
        pubForPolyPolygon = False
        ptsPolyPolygon = Nothing
        nptPolyPolygon = Nothing
        ntpPolyPolygon = 0
        numPolyPolygon = 0
    End Sub

End Class
