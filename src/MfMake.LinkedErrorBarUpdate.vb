' Keeps figures linked to a worksheet table in step with that table, and exports function plots as
' text. LinkSDUpdate reads the cell range named in a group's XFuncStr into ptsTemp and pteTemp,
' and uses the flags in YFuncStr to work out which series hold data and which hold X or Y error
' amounts. It then checks that the group's children pair up as one error-bar group plus one line
' per data series, and redraws bars and line vertices through DataToAxis, or drops the link with
' LinkRemove when the table or the child layout does not match. LinkReplace rewrites the table
' name stored in a figure's link string so later updates find a renamed table, and CopyFuncValues
' samples a function figure onto the clipboard.
Imports System.Text

Partial Friend Class MfMake


    ''' <summary>
    ''' Returns True only when the link was removed through LinkRemove, and False after a successful
    ''' update or when the figure is not a group. The axis supplies the screen extents and limits
    ''' that map data to drawing coordinates; when it is not passed, FindAxis looks it up from this
    ''' figure.
    ''' </summary>
    Public Function LinkSDUpdate(ByVal iPage As Integer, Optional ByVal mAxis As MfMake = Nothing, Optional ByVal mTableBak As MfMake = Nothing) As Boolean
        Dim bRet As Boolean
        Dim mTable As MfMake
        Dim lTableRows As Integer, lTableCols As Integer
        ' Index of the first series taken from the table: 0 when the range's first row or column
        ' is X, 1 when series 0 is filled with generated point indices instead.
        Dim iOffset As Integer
        ' Offsets from a series' base index to its data, Y-error and X-error series; iGroupCnt is
        ' the number of data series when the range is stored in blocks.
        Dim iXErrOff As Integer, iYErrOff As Integer, iGroupCnt As Integer, iDataOff As Integer
        Dim bFail As Boolean
        Dim sngBaseX As Single
        ' sngBaseX is the left edge of the first series line; iShiftIdx counts series so that
        ' sngShift can hold each later line's horizontal offset from that edge.
        Dim iShiftIdx As Integer

        ' Only group figures carry this kind of link; any other figure type falls straight through
        ' and returns False.
        If FigType = FigTypeConstants.FIG_GROUP Then
            If mAxis Is Nothing Then
                mAxis = FindAxis(Me)
            End If

            Dim sngMinX As Single, sngMinY As Single, sngMaxX As Single, sngMaxY As Single
            Dim sngLimX1 As Single, sngLimX2 As Single, sngLimY1 As Single, sngLimY2 As Single
            Dim bLogX As Boolean, bLogY As Boolean
            Dim sXParams() As String, sYParams() As String
            Dim mObj As MfMake
            Dim iPnt As Integer, iSer As Integer
            Dim iCol1 As Integer, iRow1 As Integer, iCol2 As Integer, iRow2 As Integer
            Dim bGrouped As Boolean
            Dim iXErr As Integer, iYErr As Integer, iErrOrder As Integer
            Dim iMaxPnt As Integer, iMaxSer As Integer
            Dim sCell As String
            Dim bIsX() As Boolean, bIsY() As Boolean, bIsData() As Boolean
            Dim mGroup As MfMake
            Dim sngX As Single, sngXPlus As Single, sngXMinus As Single
            Dim sngY As Single, sngYPlus As Single, sngYMinus As Single
            Dim bHasData As Boolean
            Dim iChild As Integer, iSub As Integer
            Dim sngShift() As Single
            Dim sngGap As Single

            ' With an axis, its extents and evaluated limits drive the mapping, and its limit
            ' strings and log flags are copied onto this group so both agree; without one the
            ' group's own values are used.
            If mAxis IsNot Nothing Then
                With mAxis
                    sngMinX = .MinX()
                    sngMinY = .MinY()
                    sngMaxX = .MaxX()
                    sngMaxY = .MaxY()
                    sngLimX1 = CSng(Eval(.LimX1Str).Real)
                    sngLimX2 = CSng(Eval(.LimX2Str).Real)
                    sngLimY1 = CSng(Eval(.LimY1Str).Real)
                    sngLimY2 = CSng(Eval(.LimY2Str).Real)
                    bLogX = .LogX
                    bLogY = .LogY
                    LimX1Str = .LimX1Str
                    LimX2Str = .LimX2Str
                    LimY1Str = .LimY1Str
                    LimY2Str = .LimY2Str
                    LogX = .LogX
                    LogY = .LogY
                End With
            Else
                sngMinX = MinX()
                sngMinY = MinY()
                sngMaxX = MaxX()
                sngMaxY = MaxY()
                sngLimX1 = CSng(Eval(LimX1Str).Real)
                sngLimX2 = CSng(Eval(LimX2Str).Real)
                sngLimY1 = CSng(Eval(LimY1Str).Real)
                sngLimY2 = CSng(Eval(LimY2Str).Real)
                bLogX = LogX
                bLogY = LogY
            End If

            ' XFuncStr holds the table name, first column, first row, last column and last row;
            ' YFuncStr holds the has-X flag, grouped flag, gap, X-error flag, Y-error flag and
            ' error order, all separated by '|'.
            sXParams = Split(XFuncStr, "|")
            sYParams = Split(YFuncStr, "|")

            ' The stored name is compared against the upper-cased ObjectName as it stands, so it
            ' must already be upper case, which LinkReplace ensures; the first matching table on
            ' the page is used.
            For Each mObj In MfCollection(iPage)
                If mObj.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso mObj.FundType = "table" AndAlso UCase(mObj.ObjectName) = sXParams(0) Then
                    mTable = mObj
                    Exit For
                End If
            Next

            ' A missing table drops the link, and True tells the caller the group is no longer
            ' linked.
            If mTable Is Nothing Then
                LinkRemove()
                bRet = True
            Else
                ' Loads the table into the shared sheet control, whose cells are then read with
                ' CellTextEx, row first and column second.
                My.Forms.frmSheet.xs.TableMode = True
                GetTableData(mTable, lTableRows, lTableCols, My.Forms.frmSheet.xs)

                iCol1 = CInt(sXParams(1))
                iRow1 = CInt(sXParams(2))
                iCol2 = CInt(sXParams(3))
                iRow2 = CInt(sXParams(4))

                ' Val turns a missing or non-numeric flag into zero, whereas the CInt conversions
                ' below raise an exception on text that is not a number.
                Dim bHasX As Boolean = (Val(sYParams(0)) <> 0)
                bGrouped = (Val(sYParams(1)) <> 0)
                sngGap = CSng(Val(sYParams(2)))
                iXErr = CInt(sYParams(3))
                iYErr = CInt(sYParams(4))
                iErrOrder = CInt(sYParams(5))

                ' Without an X row or column, series 0 is filled below with point indices, so
                ' every table series moves up by one slot.
                If Not bHasX Then
                    iOffset = 1
                End If

                ' A non-zero LoopStr makes each table row a series and each column a point;
                ' otherwise columns are series and rows are points. Example: columns 2 to 5 and
                ' rows 3 to 4, by rows with no X, give iMaxSer 2 and iMaxPnt 3, with series 1 and
                ' 2 being rows 3 and 4.
                If Val(LoopStr) <> 0 Then
                    iMaxSer = iRow2 - iRow1 + iOffset
                    iMaxPnt = iCol2 - iCol1
                    ' ReDim without Preserve resets both arrays to zero, so a cell that is not
                    ' numeric keeps value 0 and presence flag 0. Later code multiplies pteTemp
                    ' flags to test that every needed value exists.
                    ReDim ptsTemp(iMaxSer, iMaxPnt)
                    ReDim pteTemp(iMaxSer, iMaxPnt)
                    With My.Forms.frmSheet.xs
                        For iSer = iRow1 To iRow2
                            For iPnt = iCol1 To iCol2
                                sCell = .CellTextEx(iSer, iPnt, True)
                                If IsNumeric(sCell) Then
                                    ptsTemp(iOffset + iSer - iRow1, iPnt - iCol1) = CSng(Val(sCell))
                                    pteTemp(iOffset + iSer - iRow1, iPnt - iCol1) = 1
                                End If
                            Next
                        Next
                        ' Synthetic X: point k gets the value k, from 0 to iMaxPnt, and is always
                        ' marked present.
                        If iOffset > 0 Then
                            For iPnt = iCol1 To iCol2
                                ptsTemp(0, iPnt - iCol1) = iPnt - iCol1
                                pteTemp(0, iPnt - iCol1) = 1
                            Next
                        End If
                    End With
                Else
                    ' Column-wise layout: the same fill as above with the roles of rows and
                    ' columns swapped.
                    iMaxSer = iCol2 - iCol1 + iOffset
                    iMaxPnt = iRow2 - iRow1
                    ReDim ptsTemp(iMaxSer, iMaxPnt)
                    ReDim pteTemp(iMaxSer, iMaxPnt)
                    With My.Forms.frmSheet.xs
                        For iPnt = iCol1 To iCol2
                            For iSer = iRow1 To iRow2
                                sCell = .CellTextEx(iSer, iPnt, True)
                                If IsNumeric(sCell) Then
                                    ptsTemp(iOffset + iPnt - iCol1, iSer - iRow1) = CSng(Val(sCell))
                                    pteTemp(iOffset + iPnt - iCol1, iSer - iRow1) = 1
                                End If
                            Next
                        Next
                        If iOffset > 0 Then
                            For iSer = iRow1 To iRow2
                                ptsTemp(0, iSer - iRow1) = iSer - iRow1
                                pteTemp(0, iSer - iRow1) = 1
                            Next
                        End If
                    End With
                End If

                ' From here on only ptsTemp and pteTemp are read, not the sheet.
                My.Forms.frmSheet.xs.Clear(1, 1, False)

                ' Role flags per series: bIsX marks X values and X errors, bIsY marks data and Y
                ' errors, and bIsData marks plotted data. Series 0 is always X.
                ReDim bIsX(iMaxSer)
                ReDim bIsY(iMaxSer)
                ReDim bIsData(iMaxSer)
                bIsX(0) = True

                ' Grouped ranges store all data series as one block and each error kind as a block
                ' of the same size. iErrOrder 0 orders them data, Y error, X error; 1 orders them
                ' data, X error, Y error; any other value orders them X error, data, Y error.
                If bGrouped Then
                    If iYErr > 0 AndAlso iXErr > 0 Then
                        ' Example: 7 series with both errors and order 0 give iGroupCnt 2, so data
                        ' is in series 1 and 2, Y errors in 3 and 4, and X errors in 5 and 6.
                        ' Series 7 is left over and ignored.
                        iGroupCnt = CInt2(Int(iMaxSer / 3))
                        If iErrOrder = 0 Then
                            iDataOff = 0
                            iYErrOff = iGroupCnt
                            iXErrOff = 2 * iGroupCnt
                        ElseIf iErrOrder = 1 Then
                            iDataOff = 0
                            iXErrOff = iGroupCnt
                            iYErrOff = 2 * iGroupCnt
                        Else
                            iXErrOff = 0
                            iDataOff = iGroupCnt
                            iYErrOff = 2 * iGroupCnt
                        End If
                        For iSer = 1 To iGroupCnt
                            If iSer + iDataOff <= iMaxSer Then
                                bIsData(iSer + iDataOff) = True
                                bIsY(iSer + iDataOff) = True
                            End If
                            If iSer + iYErrOff <= iMaxSer Then
                                bIsY(iSer + iYErrOff) = True
                            End If
                            If iSer + iXErrOff <= iMaxSer Then
                                bIsX(iSer + iXErrOff) = True
                            End If
                        Next
                    ElseIf iXErr > 0 Then
                        ' With one error kind the series split in half: data in 1 to iGroupCnt,
                        ' and the matching errors in the next iGroupCnt series.
                        iGroupCnt = CInt2(Int(iMaxSer / 2))
                        iXErrOff = iGroupCnt
                        For iSer = 1 To iGroupCnt
                            bIsData(iSer) = True
                            bIsY(iSer) = True
                            If iSer + iXErrOff <= iMaxSer Then
                                bIsX(iSer + iXErrOff) = True
                            End If
                        Next
                    ElseIf iYErr > 0 Then
                        iGroupCnt = CInt2(Int(iMaxSer / 2))
                        iYErrOff = iGroupCnt
                        For iSer = 1 To iGroupCnt
                            bIsData(iSer) = True
                            bIsY(iSer) = True
                            If iSer + iYErrOff <= iMaxSer Then
                                bIsY(iSer + iYErrOff) = True
                            End If
                        Next
                    Else
                        iGroupCnt = iMaxSer
                        For iSer = 1 To iGroupCnt
                            bIsData(iSer) = True
                            bIsY(iSer) = True
                        Next
                    End If
                ElseIf iYErr > 0 AndAlso iXErr > 0 Then
                    If iErrOrder = 0 Then
                        iDataOff = 0
                        iYErrOff = 1
                        iXErrOff = 2
                    ElseIf iErrOrder = 1 Then
                        iDataOff = 0
                        iXErrOff = 1
                        iYErrOff = 2
                    Else
                        iXErrOff = 0
                        iDataOff = 1
                        iYErrOff = 2
                    End If
                    ' The bounds checks keep an incomplete last triple from indexing past iMaxSer.
                    For iSer = 1 To iMaxSer Step 3
                        If iSer + iDataOff <= iMaxSer Then
                            bIsData(iSer + iDataOff) = True
                            bIsY(iSer + iDataOff) = True
                        End If
                        If iSer + iYErrOff <= iMaxSer Then
                            bIsY(iSer + iYErrOff) = True
                        End If
                        If iSer + iXErrOff <= iMaxSer Then
                            bIsX(iSer + iXErrOff) = True
                        End If
                    Next
                ElseIf iXErr > 0 Then
                    ' One error kind: the series alternate data, error, data, error.
                    iXErrOff = 1
                    For iSer = 1 To iMaxSer Step 2
                        bIsData(iSer) = True
                        bIsY(iSer) = True
                        If iSer + iXErrOff <= iMaxSer Then
                            bIsX(iSer + iXErrOff) = True
                        End If
                    Next
                ElseIf iYErr > 0 Then
                    iYErrOff = 1
                    For iSer = 1 To iMaxSer Step 2
                        bIsData(iSer) = True
                        bIsY(iSer) = True
                        If iSer + iYErrOff <= iMaxSer Then
                            bIsY(iSer + iYErrOff) = True
                        End If
                    Next
                Else
                    For iSer = 1 To iMaxSer
                        bIsData(iSer) = True
                        bIsY(iSer) = True
                    Next
                End If

                ' sngShift(0) stays 0 because the first line is the reference for all shifts.
                ReDim sngShift(iMaxSer)
                iSer = 1
                iChild = 1
                ' First pass only validates. The children must come in pairs, an error-bar group
                ' followed by a line, with one pair per data series, and every series needs at
                ' least one drawable bar and one data point. Nothing is changed unless the whole
                ' walk succeeds.
                Do
                    If iChild > ChildrenCount() Then
                        bFail = True
                        Exit Do
                    End If
                    mGroup = Children(iChild)
                    If Not mGroup.IsErrorBarGroup() Then
                        bFail = True
                        Exit Do
                    End If
                    iChild = iChild + 1
                    iSub = 1
                    ' iSub starts at 1 and grows by one for each bar that can be drawn. A point
                    ' qualifies only if X, the data value and the error value are all present,
                    ' which the product of presence flags tests: flags 1, 1 and 0 give 0, so that
                    ' point gets no bar.
                    If iXErr = 0 AndAlso iYErr > 0 AndAlso iSer + iYErrOff <= iMaxSer Then
                        For iPnt = 0 To iMaxPnt
                            If pteTemp(0, iPnt) * pteTemp(iSer, iPnt) * pteTemp(iSer + iYErrOff, iPnt) > 0 Then
                                iSub = iSub + 1
                            End If
                        Next
                    ElseIf iXErr > 0 AndAlso iYErr = 0 AndAlso iSer + iXErrOff <= iMaxSer Then
                        For iPnt = 0 To iMaxPnt
                            If pteTemp(0, iPnt) * pteTemp(iSer, iPnt) * pteTemp(iSer + iXErrOff, iPnt) > 0 Then
                                iSub = iSub + 1
                            End If
                        Next
                    ElseIf iXErr > 0 AndAlso iYErr > 0 AndAlso iSer + iXErrOff <= iMaxSer AndAlso iSer + iYErrOff <= iMaxSer Then
                        For iPnt = 0 To iMaxPnt
                            If pteTemp(0, iPnt) * pteTemp(iSer + iDataOff, iPnt) * pteTemp(iSer + iYErrOff, iPnt) > 0 Then
                                iSub = iSub + 1
                            End If
                            If pteTemp(0, iPnt) * pteTemp(iSer + iDataOff, iPnt) * pteTemp(iSer + iXErrOff, iPnt) > 0 Then
                                iSub = iSub + 1
                            End If
                        Next
                    End If
                    ' When no branch above counted a bar, for instance because the error series
                    ' lies beyond iMaxSer, the layout is rejected.
                    If iSub = 1 Then
                        bFail = True
                        Exit Do
                    End If

                    ' The data series needs at least one point with both X and value present to
                    ' build its line.
                    bHasData = False
                    For iPnt = 0 To iMaxPnt
                        If pteTemp(0, iPnt) * pteTemp(iSer + iDataOff, iPnt) > 0 Then
                            bHasData = True
                            Exit For
                        End If
                    Next
                    If Not bHasData Then
                        bFail = True
                        Exit Do
                    End If

                    ' The child after each error-bar group must be a line.
                    If iChild > ChildrenCount() Then
                        bFail = True
                        Exit Do
                    End If
                    mObj = Children(iChild)
                    If mObj.FigType <> FigTypeConstants.FIG_LINE Then
                        bFail = True
                        Exit Do
                    End If
                    ' Records each line's left edge relative to the first one. Example: lines
                    ' starting at 100, 112 and 124 give shifts 0, 12 and 24, which are added to
                    ' every X position in the second pass.
                    If iShiftIdx = 0 Then
                        sngBaseX = mObj.MinX()
                    Else
                        sngShift(iShiftIdx) = mObj.MinX() - sngBaseX
                    End If
                    iShiftIdx = iShiftIdx + 1
                    iChild = iChild + 1

                    ' Steps to the next data series: by 1 within a grouped block, otherwise by the
                    ' interleave stride of 3, 2 or 1 series.
                    If bGrouped Then
                        iSer = iSer + 1
                        If iSer > iGroupCnt Then Exit Do
                    Else
                        If iXErr > 0 And iYErr > 0 Then
                            iSer = iSer + 3
                        ElseIf iXErr > 0 Or iYErr > 0 Then
                            iSer = iSer + 2
                        Else
                            iSer = iSer + 1
                        End If
                        If iSer > iMaxSer Then Exit Do
                    End If
                Loop

                ' Any mismatch drops the link rather than leaving the children partly updated.
                If bFail Then
                    LinkRemove()
                    bRet = True
                Else
                    ' Second pass repeats exactly the same walk, so the bounds and type checks
                    ' from the first pass are not repeated. iXErr and iYErr are only overwritten
                    ' with values 1 to 3 here, which keeps the same branches and strides.
                    iSer = 1
                    iChild = 1
                    iShiftIdx = 0
                    Do
                        mGroup = Children(iChild)
                        iChild = iChild + 1
                        iSub = 1
                        If iXErr = 0 AndAlso iYErr > 0 AndAlso iSer + iYErrOff <= iMaxSer Then
                            For iPnt = 0 To iMaxPnt
                                If pteTemp(0, iPnt) * pteTemp(iSer, iPnt) * pteTemp(iSer + iYErrOff, iPnt) > 0 Then
                                    ' X positions include the series shift, while Y is mapped with
                                    ' MaxY and MinY swapped so that lim1 lands at MaxY. Example:
                                    ' MinY 100, MaxY 500 and limits 0 to 10 map the value 5 to 300
                                    ' and the value 10 to 100.
                                    sngX = DataToAxis(ptsTemp(0, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx)
                                    sngY = DataToAxis(ptsTemp(iSer, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY)
                                    sngYPlus = DataToAxis(ptsTemp(iSer, iPnt) + ptsTemp(iSer + iYErrOff, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY)
                                    sngYMinus = DataToAxis(ptsTemp(iSer, iPnt) - ptsTemp(iSer + iYErrOff, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY)
                                    ' Existing bars are reused in order, and the first one sets
                                    ' the direction for the whole series. A two-headed arrow gives
                                    ' 3 (minus to plus), DataY(0) less than DataY(1) gives 2
                                    ' (value to minus), and anything else gives 1 (value to plus).
                                    If iSub <= mGroup.ChildrenCount() Then
                                        mObj = mGroup.Children(iSub)
                                        If iSub = 1 Then
                                            If mObj.ArrowStyle = ArrowStyleConstants.ARROW_BOTH Then
                                                iYErr = 3
                                            ElseIf mObj.DataY(0) < mObj.DataY(1) Then
                                                iYErr = 2
                                            Else
                                                iYErr = 1
                                            End If
                                        End If
                                    Else
                                        ' When there are more points than bars, a new bar is
                                        ' cloned from the first child, attached to this error-bar
                                        ' group and registered through AddMfItemBefore relative to
                                        ' the group.
                                        mObj = New MfMake()
                                        mGroup.Children.First.CopyObject(mObj, False, False)
                                        mGroup.Children.Add(mObj, Nothing, Nothing, Nothing)
                                        mObj.MfParent = mGroup
                                        AddMfItemBefore(mObj, mGroup)
                                    End If
                                    iSub = iSub + 1
                                    With mObj
                                        ' Case 1 draws from the value to value plus error, case 2
                                        ' from the value to value minus error, and case 3 spans
                                        ' minus to plus.
                                        Select Case iYErr
                                            Case 1
                                                .SetDataXY(0, sngX, sngY)
                                                .SetDataXY(1, sngX, sngYPlus)
                                            Case 2
                                                .SetDataXY(0, sngX, sngY)
                                                .SetDataXY(1, sngX, sngYMinus)
                                            Case 3
                                                .SetDataXY(0, sngX, sngYMinus)
                                                .SetDataXY(1, sngX, sngYPlus)
                                        End Select
                                        .CalcPoints(False)
                                    End With
                                End If
                            Next
                        ElseIf iXErr > 0 AndAlso iYErr = 0 AndAlso iSer + iXErrOff <= iMaxSer Then
                            For iPnt = 0 To iMaxPnt
                                If pteTemp(0, iPnt) * pteTemp(iSer, iPnt) * pteTemp(iSer + iXErrOff, iPnt) > 0 Then
                                    sngX = DataToAxis(ptsTemp(0, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx)
                                    sngXPlus = DataToAxis(ptsTemp(0, iPnt) + ptsTemp(iSer + iXErrOff, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx)
                                    sngXMinus = DataToAxis(ptsTemp(0, iPnt) - ptsTemp(iSer + iXErrOff, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx)
                                    sngY = DataToAxis(ptsTemp(iSer, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY)
                                    If iSub <= mGroup.ChildrenCount() Then
                                        mObj = mGroup.Children(iSub)
                                        If iSub = 1 Then
                                            If mObj.ArrowStyle = ArrowStyleConstants.ARROW_BOTH Then
                                                iXErr = 3
                                            ElseIf mObj(0) < mObj(1) Then
                                                iXErr = 1
                                            Else
                                                iXErr = 2
                                            End If
                                        End If
                                    Else
                                        mObj = New MfMake()
                                        mGroup.Children.First.CopyObject(mObj, False, False)
                                        mGroup.Children.Add(mObj, Nothing, Nothing, Nothing)
                                        mObj.MfParent = mGroup
                                        AddMfItemBefore(mObj, mGroup)
                                    End If
                                    iSub = iSub + 1
                                    With mObj
                                        Select Case iXErr
                                            Case 1
                                                .SetDataXY(0, sngX, sngY)
                                                .SetDataXY(1, sngXPlus, sngY)
                                            Case 2
                                                .SetDataXY(0, sngX, sngY)
                                                .SetDataXY(1, sngXMinus, sngY)
                                            Case 3
                                                .SetDataXY(0, sngXMinus, sngY)
                                                .SetDataXY(1, sngXPlus, sngY)
                                        End Select
                                        .CalcPoints(False)
                                    End With
                                End If
                            Next
                        ElseIf iXErr > 0 AndAlso iYErr > 0 AndAlso iSer + iXErrOff <= iMaxSer AndAlso iSer + iYErrOff <= iMaxSer Then
                            For iPnt = 0 To iMaxPnt
                                If pteTemp(0, iPnt) * pteTemp(iSer + iDataOff, iPnt) * pteTemp(iSer + iYErrOff, iPnt) > 0 Then
                                    sngX = DataToAxis(ptsTemp(0, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx)
                                    sngY = DataToAxis(ptsTemp(iSer + iDataOff, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY)
                                    sngYPlus = DataToAxis(ptsTemp(iSer + iDataOff, iPnt) + ptsTemp(iSer + iYErrOff, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY)
                                    sngYMinus = DataToAxis(ptsTemp(iSer + iDataOff, iPnt) - ptsTemp(iSer + iYErrOff, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY)
                                    If iSub <= mGroup.ChildrenCount() Then
                                        mObj = mGroup.Children(iSub)
                                        If iSub = 1 Then
                                            If mObj.ArrowStyle = ArrowStyleConstants.ARROW_BOTH Then
                                                iYErr = 3
                                            ElseIf mObj.DataY(0) < mObj.DataY(1) Then
                                                iYErr = 2
                                            Else
                                                iYErr = 1
                                            End If
                                            ' The last child is read before any new bar is
                                            ' appended in this pass, so its style comes from the
                                            ' bars already in the group.
                                            Dim mLast As MfMake = mGroup.Children.Last
                                            If mLast.ArrowStyle = ArrowStyleConstants.ARROW_BOTH Then
                                                iXErr = 3
                                            ElseIf mLast(0) < mLast(1) Then
                                                iXErr = 1
                                            Else
                                                iXErr = 2
                                            End If
                                            mLast = Nothing
                                        End If
                                    Else
                                        mObj = New MfMake()
                                        mGroup.Children.First.CopyObject(mObj, False, False)
                                        mGroup.Children.Add(mObj, Nothing, Nothing, Nothing)
                                        mObj.MfParent = mGroup
                                        AddMfItemBefore(mObj, mGroup)
                                    End If
                                    iSub = iSub + 1
                                    With mObj
                                        Select Case iYErr
                                            Case 1
                                                .SetDataXY(0, sngX, sngY)
                                                .SetDataXY(1, sngX, sngYPlus)
                                            Case 2
                                                .SetDataXY(0, sngX, sngY)
                                                .SetDataXY(1, sngX, sngYMinus)
                                            Case 3
                                                .SetDataXY(0, sngX, sngYMinus)
                                                .SetDataXY(1, sngX, sngYPlus)
                                        End Select
                                        .CalcPoints(False)
                                    End With
                                End If
                                If pteTemp(0, iPnt) * pteTemp(iSer + iDataOff, iPnt) * pteTemp(iSer + iXErrOff, iPnt) > 0 Then
                                    sngX = DataToAxis(ptsTemp(0, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx)
                                    sngXPlus = DataToAxis(ptsTemp(0, iPnt) + ptsTemp(iSer + iXErrOff, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx)
                                    sngXMinus = DataToAxis(ptsTemp(0, iPnt) - ptsTemp(iSer + iXErrOff, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx)
                                    sngY = DataToAxis(ptsTemp(iSer + iDataOff, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY)
                                    If iSub <= mGroup.ChildrenCount() Then
                                        mObj = mGroup.Children(iSub)
                                    Else
                                        mObj = New MfMake()
                                        mGroup.Children.First.CopyObject(mObj, False, False)
                                        mGroup.Children.Add(mObj, Nothing, Nothing, Nothing)
                                        mObj.MfParent = mGroup
                                        AddMfItemBefore(mObj, mGroup)
                                    End If
                                    iSub = iSub + 1
                                    With mObj
                                        Select Case iXErr
                                            Case 1
                                                .SetDataXY(0, sngX, sngY)
                                                .SetDataXY(1, sngXPlus, sngY)
                                            Case 2
                                                .SetDataXY(0, sngX, sngY)
                                                .SetDataXY(1, sngXMinus, sngY)
                                            Case 3
                                                .SetDataXY(0, sngXMinus, sngY)
                                                .SetDataXY(1, sngXPlus, sngY)
                                        End Select
                                        .CalcPoints(False)
                                    End With
                                End If
                            Next
                        End If
                        ' Passes the number of bars placed in this update, iSub - 1, so the group
                        ' keeps only that many.
                        mGroup.LimitChildren(iSub - 1, True)

                        bHasData = False
                        For iPnt = 0 To iMaxPnt
                            If pteTemp(0, iPnt) * pteTemp(iSer + iDataOff, iPnt) > 0 Then
                                bHasData = True
                                Exit For
                            End If
                        Next

                        ' The line after each group is cleared and refilled from every point with
                        ' X and data present, using the same mapping and shift as the bars.
                        mObj = Children(iChild)
                        iChild = iChild + 1
                        If bHasData Then
                            With mObj
                                .ClearData()
                                For iPnt = 0 To iMaxPnt
                                    If pteTemp(0, iPnt) * pteTemp(iSer + iDataOff, iPnt) > 0 Then
                                        .ForceAddData(DataToAxis(ptsTemp(0, iPnt), sngMinX, sngMaxX, sngLimX1, sngLimX2, bLogX) + sngShift(iShiftIdx), DataToAxis(ptsTemp(iSer + iDataOff, iPnt), sngMaxY, sngMinY, sngLimY1, sngLimY2, bLogY))
                                    End If
                                Next
                                .CalcPoints(False)
                            End With
                        End If
                        iShiftIdx = iShiftIdx + 1

                        If bGrouped Then
                            iSer = iSer + 1
                            If iSer > iGroupCnt Then Exit Do
                        Else
                            If iXErr > 0 And iYErr > 0 Then
                                iSer = iSer + 3
                            ElseIf iXErr > 0 Or iYErr > 0 Then
                                iSer = iSer + 2
                            Else
                                iSer = iSer + 1
                            End If
                            If iSer > iMaxSer Then Exit Do
                        End If
                    Loop
                End If
            End If
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Maps a data value to a drawing position by linear interpolation, or on log scales by
    ''' interpolating natural logarithms, so that lim1 lands on pos1 and lim2 on pos2. Example:
    ''' positions 0 to 200 with limits 0 to 10 map 2.5 to 50; on a log scale, limits 1 to 100 map 10
    ''' to 100. Equal limits give a zero divisor, and a non-positive value has no real logarithm, so
    ''' the result is infinity or NaN rather than an exception.
    ''' </summary>
    Private Function DataToAxis(ByVal din As Single, ByVal pos1 As Single, ByVal pos2 As Single, ByVal lim1 As Single, ByVal lim2 As Single, ByVal bLogConv As Boolean) As Single
        Dim sngResult As Single
        If bLogConv Then
            sngResult = CSng(pos1 + (pos2 - pos1) * (Math.Log(din) - Math.Log(lim1)) / (Math.Log(lim2) - Math.Log(lim1)))
        Else
            sngResult = pos1 + (pos2 - pos1) * (din - lim1) / (lim2 - lim1)
        End If
        Return sngResult
    End Function

    ''' <summary>
    ''' Points a linked figure at a renamed table by replacing the first '|' field of its link
    ''' string with the new name in upper case, which is the form LinkSDUpdate compares against.
    ''' Lines change XFuncStr and YFuncStr only when both are set. linksd groups change only
    ''' XFuncStr, because their YFuncStr holds flags. bargraph and bunpu groups keep the name in
    ''' LimZ1Str.
    ''' </summary>
    Public Sub LinkReplace(ByVal s As String)
        Dim sXParts() As String, sYParts() As String
        Select Case FigType
            Case FigTypeConstants.FIG_LINE
                If Len(XFuncStr) > 0 AndAlso Len(YFuncStr) > 0 Then
                    sXParts = Split(XFuncStr, "|")
                    sYParts = Split(YFuncStr, "|")
                    sXParts(0) = UCase(s)
                    sYParts(0) = UCase(s)
                    XFuncStr = Join(sXParts, "|")
                    YFuncStr = Join(sYParts, "|")
                End If
            Case FigTypeConstants.FIG_GROUP
                Select Case FundType
                    Case "linksd"
                        Dim sParts() As String = Split(XFuncStr, "|")
                        sParts(0) = UCase(s)
                        XFuncStr = Join(sParts, "|")
                    Case "bargraph", "bunpu"
                        If Len(LimZ1Str) > 0 Then
                            Dim sZParts() As String = Split(LimZ1Str, "|")
                            sZParts(0) = UCase(s)
                            LimZ1Str = Join(sZParts, "|")
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Hands back the stored extents dxmin, dymin, dxmax and dymax through the ByRef arguments.
    ''' </summary>
    Public Sub GetPosition(ByRef lx As Single, ByRef ly As Single, ByRef ux As Single, ByRef uy As Single)
        lx = dxmin
        ly = dymin
        ux = dxmax
        uy = dymax
    End Sub

    ''' <summary>
    ''' Samples a function figure and puts the results on the clipboard as lines of tab-separated x
    ''' and y, each rounded to Single before formatting. Returns False for other figure types, for
    ''' any pass with fewer than two points or equal range ends, and when ClearClipboard fails;
    ''' returns True once the text is set.
    ''' </summary>
    Public Function CopyFuncValues() As Boolean
        Dim bRet As Boolean
        Dim sLoopVar As String
        If FigType <> FigTypeConstants.FIG_FUNC1 AndAlso FigType <> FigTypeConstants.FIG_FUNC2 Then
            bRet = False
        Else
            ' Variables are reset and the before-loop script runs once, before the main loop
            ' script is parsed.
            VarClear()
            Dim sBefore As String = BeforeLoop()
            Dim sMain As String = MainLoop()
            Dim sAfter As String = AfterLoop()
            If Len(sBefore) <> 0 Then
                Eval(sBefore)
            End If

            ' Bounds of 1 to 1 with step 1 make the outer loop run exactly once when there is no
            ' main loop script.
            Dim bLoop As Boolean
            Dim dStart As Double = 1
            Dim dStep As Double
            Dim dEnd As Double = 1
            dStep = 1
            If Len(sMain) <> 0 Then
                bLoop = GetLoop(sMain, sLoopVar, dStart, dStep, dEnd)
            Else
                bLoop = False
            End If

            Dim dLoop As Double
            Dim sb As New StringBuilder()
            Dim sXFunc As String, sYFunc As String
            Dim dX As Double, dY As Double
            Dim iPoints As Integer

            If FigType = FigTypeConstants.FIG_FUNC1 Then
                ' For the one-variable type, the y expression is built from XFuncStr by
                ' ModifyFuncStr and evaluated after x is set.
                sYFunc = ModifyFuncStr(XFuncStr, "y")
                Dim dMin As Double, dMax As Double
                ' Each pass sets the loop variable, runs the after-loop script and re-evaluates
                ' MinStr, MaxStr and PointStr, so each pass can sample a different range. Points
                ' from all passes are appended to one text.
                For dLoop = dStart To dEnd Step dStep
                    If bLoop Then
                        NumSet(sLoopVar, dLoop)
                    End If
                    If Len(sAfter) <> 0 Then
                        Eval(sAfter)
                    End If
                    dMin = Eval(MinStr).Real
                    dMax = Eval(MaxStr).Real
                    iPoints = CInt(Eval(PointStr).Real)
                    ' Returns at once and leaves the clipboard untouched, even if earlier passes
                    ' already produced text.
                    If iPoints <= 1 OrElse dMin = dMax Then
                        Return False
                    End If
                    ' Evenly spaced samples that include both ends. Example: the range 0 to 1 with
                    ' 5 points gives x values 0, 0.25, 0.5, 0.75 and 1.
                    For iIdx As Integer = 0 To iPoints - 1
                        dX = dMin + (dMax - dMin) * iIdx / (iPoints - 1)
                        NumSet("x", dX)
                        dY = Eval(sYFunc).Real
                        sb.AppendLine(CStr(CSng(dX)) & vbTab & CStr(CSng(dY)))
                    Next
                Next
            ElseIf FigType = FigTypeConstants.FIG_FUNC2 Then
                ' Parametric type: t runs over the range, and x and y are each evaluated from
                ' their own expression.
                sXFunc = ModifyFuncStr(XFuncStr, "x")
                sYFunc = ModifyFuncStr(YFuncStr, "y")
                Dim dMin As Double, dMax As Double, dT As Double
                For dLoop = dStart To dEnd Step dStep
                    If bLoop Then
                        NumSet(sLoopVar, dLoop)
                    End If
                    If Len(sAfter) <> 0 Then
                        Eval(sAfter)
                    End If
                    dMin = Eval(MinStr).Real
                    dMax = Eval(MaxStr).Real
                    iPoints = CInt(Eval(PointStr).Real)
                    If iPoints <= 1 OrElse dMin = dMax Then
                        Return False
                    End If
                    For iIdx As Integer = 0 To iPoints - 1
                        dT = dMin + (dMax - dMin) * iIdx / (iPoints - 1)
                        NumSet("t", dT)
                        dX = Eval(sXFunc).Real
                        dY = Eval(sYFunc).Real
                        sb.AppendLine(CStr(CSng(dX)) & vbTab & CStr(CSng(dY)))
                    Next
                Next
            End If

            ' The clipboard is written only when ClearClipboard reports success; otherwise the
            ' result stays False.
            If ClearClipboard(ClipboardConstants.Text) Then
                Clipboard.SetText(sb.ToString())
                bRet = True
            End If
        End If
        Return bRet
    End Function
End Class
