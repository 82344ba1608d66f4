' Re-synchronises a linked figure on page iPage with its source data. Group figures are handed by
' FundType to their own refresh routine, while a line re-reads its points from a table object on
' the same page. A line's mapping from data to drawing coordinates comes from an axis (passed in
' or found from the parent) or from limits the parent stored earlier. Without either, it is
' learned by linear regression of the backup table mTableBak against the points currently drawn.
' Cells pass through the shared grids frmSheet.xs and xs2 into dx/dy and then CalcPoints, and a
' line that cannot be rebuilt from at least two numeric rows is deleted along with a group it
' leaves empty.
Imports System.Runtime.InteropServices

Partial Friend Class MfMake



    ''' <summary>
    ''' iPage selects the page collection searched for the source table, and mAxis is looked up from
    ''' the parent when omitted. For lines, True means the link target or a mapping could not be
    ''' found; success and deletion leave the result unassigned, so they return False.
    ''' </summary>
    Public Function LinkUpdate(ByVal iPage As Integer, Optional ByVal mAxis As MfMake = Nothing, Optional ByVal mTableBak As MfMake = Nothing) As Boolean
        Select Case FigType
            Case modMain.FigTypeConstants.FIG_GROUP
                ' Only three group kinds are refreshed here; any other group is left untouched and
                ' reports False.
                Select Case FundType
                    Case "linksd"
                        ' "linksd" groups pass back whatever LinkSDUpdate returns for the same
                        ' page, axis and backup table.
                        LinkUpdate = LinkSDUpdate(iPage, mAxis, mTableBak)
                    Case "bargraph"
                        modMain.UpdateBarGraph(Me)
                        LinkUpdate = False
                    Case "bunpu"
                        modMain.UpdateBunpuGraph(Me, False, 0, 0)
                        LinkUpdate = False
                    Case Else
                        LinkUpdate = False
                End Select
            Case modMain.FigTypeConstants.FIG_LINE
                Dim mData As MfMake
                Dim mNewData As MfMake
                Dim mParent As MfMake

                Dim dx1 As Single, dy1 As Single, dx2 As Single, dy2 As Single
                Dim RealX1 As Single, RealX2 As Single, RealY1 As Single, RealY2 As Single
                Dim LogX As Boolean, LogY As Boolean
                Dim UseTableBak As Boolean
                Dim XIntercept As Double, XSlope As Double, YIntercept As Double, YSlope As Double
                Dim IsLogX As Boolean, IsLogY As Boolean
                ' With no axis given and no parent to search from, there is nothing to map
                ' against, so True is returned and the points stay as they are.
                If mAxis Is Nothing Then
                    If MfParent Is Nothing Then
                        LinkUpdate = True
                        Exit Function
                    End If
                    mAxis = modMain.FindAxis(MfParent)
                End If
                ' MinX to MaxY are the axis drawing bounds, and the evaluated Lim strings are its
                ' data range.
                If Not mAxis Is Nothing Then
                    With mAxis
                        dx1 = .MinX
                        dy1 = .MinY
                        dx2 = .MaxX
                        dy2 = .MaxY
                        RealX1 = modMain.Eval(.LimX1Str).Real
                        RealX2 = modMain.Eval(.LimX2Str).Real
                        RealY1 = modMain.Eval(.LimY1Str).Real
                        RealY2 = modMain.Eval(.LimY2Str).Real
                        LogX = .LogX
                        LogY = .LogY
                        ' Copying the axis limits and log flags onto the parent gives a later call
                        ' that finds no axis the stored copy read in the next branch.
                        If Not MfParent Is Nothing Then
                            MfParent.LimX1Str = .LimX1Str
                            MfParent.LimX2Str = .LimX2Str
                            MfParent.LimY1Str = .LimY1Str
                            MfParent.LimY2Str = .LimY2Str
                            MfParent.LogX = .LogX
                            MfParent.LogY = .LogY
                        End If
                    End With
                ElseIf Not MfParent Is Nothing Then
                    ' An empty LimX1Str means the parent never received limits, so only the
                    ' backup-table regression path remains.
                    If Len(MfParent.LimX1Str) > 0 Then
                        With MfParent
                            dx1 = .MinX
                            dy1 = .MinY
                            dx2 = .MaxX
                            dy2 = .MaxY
                            RealX1 = modMain.Eval(.LimX1Str).Real
                            RealX2 = modMain.Eval(.LimX2Str).Real
                            RealY1 = modMain.Eval(.LimY1Str).Real
                            RealY2 = modMain.Eval(.LimY2Str).Real
                            LogX = .LogX
                            LogY = .LogY
                        End With
                    Else
                        If mTableBak Is Nothing Then
                            LinkUpdate = True
                            Exit Function
                        End If
                        ' UseTableBak switches the rebuild from DataToAxis to the regression
                        ' mapping, and makes the routine load and later clear xs2 as well.
                        UseTableBak = True
                    End If
                Else
                    If mTableBak Is Nothing Then
                        LinkUpdate = True
                        Exit Function
                    End If
                    UseTableBak = True
                End If
                ' Both link strings are "|"-separated: element 0 is the table name and elements 1
                ' to 4 give the first (ix, iy) and last (jx, jy) cell. For example "T1|2|1|2|10"
                ' is column 2, rows 1 to 10, since CellTextEx takes the y index first.
                Dim FuncStrArray() As String
                FuncStrArray = Split(XFuncStr, "|")
                Dim YFuncStrArray() As String
                YFuncStrArray = Split(YFuncStr, "|")
                For Each mData In MfCollection(iPage)
                    With mData
                        If .FigType = modMain.FigTypeConstants.FIG_FUNDAMENTAL Then
                            If .FundType = "table" Then
                                ' Only the object name is uppercased, so element 0 must already be
                                ' uppercase to match, and the first matching table wins.
                                ' YFuncStr's element 0 is never read, so both series come from
                                ' this one table.
                                If UCase(.ObjectName) = FuncStrArray(0) Then
                                    mNewData = mData
                                    Exit For
                                End If
                            End If
                        End If
                    End With
                Next mData
                ' With no matching table, both link strings are blanked and True returned without
                ' touching the points.
                If mNewData Is Nothing Then
                    XFuncStr = ""
                    YFuncStr = ""
                    LinkUpdate = True
                Else
                    Dim Row1 As Integer, Col1 As Integer
                    ' TableMode is set before GetTableData fills the shared grid xs; every later
                    ' exit clears the grid again.
                    frmSheet.xs.TableMode = True
                    modMain.GetTableData(mNewData, Row1, Col1, frmSheet.xs)
                    Dim Row2 As Integer, Col2 As Integer
                    If UseTableBak Then
                        frmSheet.xs2.TableMode = True
                        modMain.GetTableData(mTableBak, Row2, Col2, frmSheet.xs2)
                    End If
                    Dim s As String, t As String
                    Dim ix As Integer, iy As Integer, jx As Integer, jy As Integer
                    Dim kx As Integer, ky As Integer, lx As Integer, ly As Integer
                    Dim n As Integer, i As Integer
                    Dim DataIsNumber As Boolean
                    ' CInt raises an error on a non-numeric field, and fewer than five fields put
                    ' these indexes out of range.
                    ix = CInt(FuncStrArray(1))
                    iy = CInt(FuncStrArray(2))
                    jx = CInt(FuncStrArray(3))
                    jy = CInt(FuncStrArray(4))
                    kx = CInt(YFuncStrArray(1))
                    ky = CInt(YFuncStrArray(2))
                    lx = CInt(YFuncStrArray(3))
                    ly = CInt(YFuncStrArray(4))
                    ' A negative start index means there is no X column: each row's X value is its
                    ' 0-based position i, so rows 1 to 10 plot at x = 0 to 9.
                    DataIsNumber = (ix < 0 OrElse iy < 0)
                    Dim dx0() As Single, dy0() As Single
                    If dn > 0 Then
                        Dim dn2 As Integer
                        dn2 = dn
                        ReDim dx0(dn - 1)
                        ReDim dy0(dn - 1)
                        RtlMoveMemorySS(dx0(0), dx(0), 4 * dn)
                        RtlMoveMemorySS(dy0(0), dy(0), 4 * dn)
                    End If
                    Dim m8 As New MfMake, m9 As New MfMake
                    ' Column mode needs both ranges vertical and row mode both horizontal. A mixed
                    ' or rectangular shape, or fewer than two cells, falls through to label 500
                    ' and deletes the line. The Y range reuses the X length n.
                    If ix = jx AndAlso kx = lx Then
                        n = jy - iy + 1
                        If n >= 2 Then
                            ' Old data values from the backup grid xs2 are paired with the points
                            ' currently drawn, so dx and dy must hold at least as many points as
                            ' rows kept here.
                            If UseTableBak Then
                                With frmSheet.xs2
                                    For i = 0 To n - 1
                                        If DataIsNumber Then
                                            s = CStr(i)
                                        Else
                                            s = .CellTextEx(iy + i, ix, True)
                                        End If
                                        t = .CellTextEx(ky + i, kx, True)
                                        ' Only rows where both cells are numeric are kept. dn
                                        ' counts those rows, so it can be less than n, and the
                                        ' k-th kept row pairs with point k.
                                        If IsNumeric(s) AndAlso IsNumeric(t) Then
                                            m8.AddData(CSng(Val(s)), dx(m8.DataCount))
                                            m9.AddData(CSng(Val(t)), dy(m9.DataCount))
                                        End If
                                    Next i
                                End With
                                If m8.DataCount < 2 Then
                                    GoTo 500
                                End If
                                ' Each fit is applied below as slope * value + intercept; if it
                                ' gives slope 10 and intercept 100, a new value 5 lands at 150.
                                m8.GetLinReg(XIntercept, XSlope, IsLogX)
                                m9.GetLinReg(YIntercept, YSlope, IsLogY)
                                ' ReDim without Preserve discards the old points, which is why
                                ' both fits are taken first; BIN99 adds spare slots beyond n.
                                ReDim dx(n + BIN99)
                                ReDim dy(n + BIN99)
                                dn = 0
                                With frmSheet.xs
                                    ' Same walk over the current table in xs, so the new values go
                                    ' through the fits learned from the backup.
                                    For i = 0 To n - 1
                                        If DataIsNumber Then
                                            s = CStr(i)
                                        Else
                                            s = .CellTextEx(iy + i, ix, True)
                                        End If
                                        t = .CellTextEx(ky + i, kx, True)
                                        If IsNumeric(s) AndAlso IsNumeric(t) Then
                                            If IsLogX Then
                                                dx(dn) = CSng(XSlope)
                                            Else
                                                dx(dn) = CSng(XSlope * Val(s) + XIntercept)
                                            End If
                                            If IsLogY Then
                                                dy(dn) = CSng(YSlope)
                                            Else
                                                dy(dn) = CSng(YSlope * Val(t) + YIntercept)
                                            End If
                                            dn = dn + 1
                                        End If
                                    Next i
                                End With
                                ' Fewer than two usable rows cannot form a line, so it is deleted
                                ' at label 500.
                                If dn < 2 Then
                                    GoTo 500
                                End If
                                ' CalcPoints rebuilds the line from the new dx/dy, and both grids
                                ' are emptied before returning False.
                                CalcPoints(False)
                                frmSheet.xs.Clear(1, 1, False)
                                frmSheet.xs2.Clear(1, 1, False)
                                Exit Function
                            Else
                                ' Without a backup, each value is mapped straight from the data
                                ' range onto the drawing bounds by DataToAxis.
                                ReDim dx(n + BIN99)
                                ReDim dy(n + BIN99)
                                dn = 0
                                With frmSheet.xs
                                    For i = 0 To n - 1
                                        If DataIsNumber Then
                                            s = CStr(i)
                                        Else
                                            s = .CellTextEx(iy + i, ix, True)
                                        End If
                                        t = .CellTextEx(ky + i, kx, True)
                                        If IsNumeric(s) AndAlso IsNumeric(t) Then
                                            ' CSng parses with the current culture, as IsNumeric
                                            ' does, while Val in the regression path only accepts
                                            ' a period as decimal separator.
                                            dx(dn) = DataToAxis(CSng(s), dx1, dx2, RealX1, RealX2, LogX)
                                            ' The Y bounds go in as MaxY then MinY, the reverse of
                                            ' the X call's order.
                                            dy(dn) = DataToAxis(CSng(t), dy2, dy1, RealY1, RealY2, LogY)
                                            dn = dn + 1
                                        End If
                                    Next i
                                End With
                                If dn < 2 Then
                                    GoTo 500
                                End If
                                CalcPoints(False)
                                frmSheet.xs.Clear(1, 1, False)
                                Exit Function
                            End If
                        End If
                    ElseIf iy = jy AndAlso ky = ly Then
                        ' Row mode mirrors column mode with the varying index moved to the column,
                        ' so n counts cells from column ix to jx.
                        n = jx - ix + 1
                        If n >= 2 Then
                            If UseTableBak Then
                                With frmSheet.xs2
                                    For i = 0 To n - 1
                                        If DataIsNumber Then
                                            s = CStr(i)
                                        Else
                                            s = .CellTextEx(iy, ix + i, True)
                                        End If
                                        t = .CellTextEx(ky, kx + i, True)
                                        If IsNumeric(s) AndAlso IsNumeric(t) Then
                                            ' As in column mode, the k-th kept cell pairs with
                                            ' current point k.
                                            m8.AddData(CSng(Val(s)), dx(m8.DataCount))
                                            m9.AddData(CSng(Val(t)), dy(m9.DataCount))
                                        End If
                                    Next i
                                End With
                                If m8.DataCount < 2 Then
                                    GoTo 500
                                End If
                                ' The fits use the row-mode pairs just collected, before the old
                                ' points are discarded below.
                                m8.GetLinReg(XIntercept, XSlope, IsLogX)
                                m9.GetLinReg(YIntercept, YSlope, IsLogY)
                                ReDim dx(n + BIN99)
                                ReDim dy(n + BIN99)
                                dn = 0
                                With frmSheet.xs
                                    For i = 0 To n - 1
                                        If DataIsNumber Then
                                            s = CStr(i)
                                        Else
                                            s = .CellTextEx(iy, ix + i, True)
                                        End If
                                        t = .CellTextEx(ky, kx + i, True)
                                        If IsNumeric(s) AndAlso IsNumeric(t) Then
                                            ' Mapping through the fits mirrors the column-mode
                                            ' loop, with cells addressed as (iy, ix + i) and (ky,
                                            ' kx + i).
                                            If IsLogX Then
                                                dx(dn) = CSng(XSlope)
                                            Else
                                                dx(dn) = CSng(XSlope * Val(s) + XIntercept)
                                            End If
                                            If IsLogY Then
                                                dy(dn) = CSng(YSlope)
                                            Else
                                                dy(dn) = CSng(YSlope * Val(t) + YIntercept)
                                            End If
                                            dn = dn + 1
                                        End If
                                    Next i
                                End With
                                If dn < 2 Then
                                    GoTo 500
                                End If
                                CalcPoints(False)
                                frmSheet.xs.Clear(1, 1, False)
                                frmSheet.xs2.Clear(1, 1, False)
                                Exit Function
                            Else
                                ' DataToAxis path for a row range, matching the column version
                                ' including the reversed Y bounds.
                                ReDim dx(n + BIN99)
                                ReDim dy(n + BIN99)
                                dn = 0
                                With frmSheet.xs
                                    For i = 0 To n - 1
                                        If DataIsNumber Then
                                            s = CStr(i)
                                        Else
                                            s = .CellTextEx(iy, ix + i, True)
                                        End If
                                        t = .CellTextEx(ky, kx + i, True)
                                        If IsNumeric(s) AndAlso IsNumeric(t) Then
                                            dx(dn) = DataToAxis(CSng(s), dx1, dx2, RealX1, RealX2, LogX)
                                            dy(dn) = DataToAxis(CSng(t), dy2, dy1, RealY1, RealY2, LogY)
                                            dn = dn + 1
                                        End If
                                    Next i
                                End With
                                ' Under two numeric column pairs, the line is deleted below
                                ' instead of being redrawn.
                                If dn < 2 Then
                                    GoTo 500
                                End If
                                CalcPoints(False)
                                frmSheet.xs.Clear(1, 1, False)
                                Exit Function
                            End If
                        End If
                    End If
500:
                    ' Every failed rebuild ends here: the grids are emptied first so no table data
                    ' lingers in the shared sheet for the next caller.
                    frmSheet.xs.Clear(1, 1, False)
                    If UseTableBak Then
                        frmSheet.xs2.Clear(1, 1, False)
                    End If
                    ' The line is detached from its parent before ChildrenCount is checked, so a
                    ' group whose last member was this line is removed too.
                    mParent = MfParent
                    If mParent Is Nothing Then
                        modMain.RemoveMfItem(Me, False)
                    Else
                    With mParent
                        .DeleteChild(Me)
                        modMain.RemoveMfItem(Me, False)
                        If .ChildrenCount = 0 Then
                            modMain.RemoveMfItem(mParent, False)
                        End If
                    End With
                    End If
                End If
        End Select
    End Function
End Class
