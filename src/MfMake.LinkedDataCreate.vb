' Builds the drawing objects for a linked-data figure. It reads a rectangular range from a named
' table object on page iPage into the numeric arrays ptsTemp and pteTemp. Each curve in that data
' becomes a polyline child of this object, and its vertical and horizontal error-bar lines are
' collected in a group. Axis ranges, limits and log flags come from the associated axis object and
' are also copied onto this object. The table name and range come from XFuncStr, the column layout
' and error-bar settings from YFuncStr, and whether X and Y are swapped from LoopStr. The table
' passes through frmSheet's sheet control, which is cleared once the values have been copied out.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class MfMake
	
	'Set for CreateErrorBar
	
	'Set for function Y=f(X)
	'Set for parametric function Y=g(t), X=f(t)
	
	'Set for line and FreeHand
	
	'Axis limit and LogScale
	
	'Line Marker
	

	'Fundamental figure type
	

	'Pen
	
	'Group


    Public Function LinkSDCreate(ByVal iPage As Integer, Optional ByVal mAxis As MfMake = Nothing, Optional ByVal mTableBak As MfMake = Nothing) As Boolean

        ' Only objects whose FundType is "linksd" are built; for any other type the function
        ' returns without doing anything.
        If FundType = "linksd" Then
            If mAxis Is Nothing Then
                mAxis = FindAxis(Me)
                ' With neither an axis nor mTableBak the function leaves before building anything.
                ' With mTableBak but no axis it carries on, and the axis range variables keep
                ' their default of 0 and False.
                If mAxis Is Nothing And mTableBak Is Nothing Then Exit Function
            End If

            ' Axis minimum and maximum, limits and log flags are held in locals so that every
            ' DataToAxis call below maps data through the same axis.
            Dim msX As Single
            Dim msY As Single
            Dim meX As Single
            Dim meY As Single

            Dim LX1 As Single
            Dim LX2 As Single
            Dim LY1 As Single
            Dim LY2 As Single
            Dim LogX As Boolean
            Dim LogY As Boolean

            Dim varray() As String
            Dim varray2() As String
            If mAxis IsNot Nothing Then
                With mAxis
                    msX = .MinX()
                    msY = .MinY()
                    meX = .MaxX()
                    meY = .MaxY()
                    ' The limit strings are converted implicitly to Single, which Option Strict
                    ' Off allows; the same values and log flags are also written onto this
                    ' object's own fields.
                    LX1 = .LimX1Str
                    LX2 = .LimX2Str
                    LY1 = .LimY1Str
                    LY2 = .LimY2Str
                    LogX = .LogX
                    LogY = .LogY

                    LimX1Str = .LimX1Str
                    LimX2Str = .LimX2Str
                    LimY1Str = .LimY1Str
                    LimY2Str = .LimY2Str
                    Me.LogX = .LogX
                    Me.LogY = .LogY
                End With
            End If

            ' XFuncStr holds the table name and the four range bounds, separated by "|". YFuncStr
            ' holds the column layout and error-bar settings that are read further down.
            varray = Split(XFuncStr, "|")
            varray2 = Split(YFuncStr, "|")

            Dim mTable As MfMake = Nothing
            ' Takes the first fundamental "table" object on this page whose upper-cased ObjectName
            ' equals field 0. Field 0 is not upper-cased, so it matches only if it is stored in
            ' upper case.
            For Each mTemp As MfMake In MfCollection(iPage)
                If mTemp.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    If mTemp.FundType = "table" Then
                        If UCase(mTemp.ObjectName) = varray(0) Then
                            mTable = mTemp
                            Exit For
                        End If
                    End If
                End If
            Next
            ' GetTableData puts the table's cells into frmSheet.xs, and CellTextEx reads them back
            ' from there below. If no table matched, nothing further is built.
            If mTable IsNot Nothing Then
                With frmSheet
                    .xs.TableMode = True
                    GetTableData(mTable, 0, 0, .xs)
                End With
            End If

            Dim c As Integer
            Dim r As Integer
            Dim ubSeries As Integer
            Dim ubPoints As Integer
            Dim xc As Integer
            Dim yc As Integer
            Dim xu As Integer
            Dim yu As Integer
            If mTable IsNot Nothing Then
                ' Fields 1 to 4 are range bounds: yc..yu run over the second argument of
                ' CellTextEx and xc..xu over the first. CInt throws if a field is not numeric, and
                ' a missing field raises an index error.
                yc = CInt(varray(1))
                xc = CInt(varray(2))
                yu = CInt(varray(3))
                xu = CInt(varray(4))

                ' The rendering depends on the current state of this checkbox on frmLinkedLine; it
                ' is not stored in the object.
                Dim sameXY As Boolean = frmLinkedLine.chkUseSettings.Checked
                ' YFuncStr fields: 0 lets the first series serve as X, 1 selects block layout of
                ' error columns, 3 and 4 are the X and Y error-bar kinds, and 5 orders the columns
                ' within a curve. Val turns any nonzero number into True.
                Dim useuy As Boolean = Val(varray2(0))
                Dim usely As Boolean = Val(varray2(1))
                Dim Error_pitch As Single = Val(varray2(2))
                Dim Error_point As Integer = varray2(3)
                Dim Error_type As Integer = varray2(4)
                Dim Error_nline As Integer = varray2(5)

                Dim nshift As Integer = 0
                ' When the first series is not used as X, every series moves up one slot. Slot 0
                ' is then filled with the point indexes 0, 1, 2, … as X values.
                If Not useuy Then nshift = 1
                If Val(LoopStr) <> 0 Then   '1=X and Y are swapped
                    ' Swapped mode: series run along xc..xu and points along yc..yu. Example:
                    ' xc=1, xu=4, yc=1, yu=20 and nshift 0 give ubSeries 3 and ubPoints 19, so
                    ' four series of 20 points each.
                    ubSeries = xu - xc + nshift
                    ubPoints = yu - yc
                    ' ptsTemp(series, point) holds values and pteTemp holds 1 where the cell was
                    ' numeric. ReDim without Preserve clears both arrays, so blank or text cells
                    ' stay 0 with flag 0 and are skipped when drawing.
                    ReDim ptsTemp(xu - xc + nshift, yu - yc)
                    ReDim pteTemp(xu - xc + nshift, yu - yc)
                    With frmSheet.xs
                        For r = xc To xu
                            For c = yc To yu
                                Dim tmp As String = .CellTextEx(r, c, True)
                                If IsNumeric(tmp) Then
                                    ptsTemp(nshift + r - xc, c - yc) = Val(tmp)
                                    pteTemp(nshift + r - xc, c - yc) = 1
                                End If
                            Next
                        Next
                        ' The index series gets a flag of 1 at every point, so these X values are
                        ' never missing.
                        If nshift > 0 Then
                            For c = yc To yu
                                ptsTemp(0, c - yc) = c - yc
                                pteTemp(0, c - yc) = 1
                            Next
                        End If
                    End With
                Else
                    ' Normal mode: series run along yc..yu and points along xc..xu. Example: yc=2,
                    ' yu=4, xc=1, xu=10 and nshift 1 give ubSeries 3, with slot 0 as the index
                    ' series, and ubPoints 9.
                    ubSeries = yu - yc + nshift
                    ubPoints = xu - xc
                    ReDim ptsTemp(yu - yc + nshift, xu - xc)
                    ReDim pteTemp(yu - yc + nshift, xu - xc)
                    With frmSheet.xs
                        For c = yc To yu
                            For r = xc To xu
                                Dim tmp As String = .CellTextEx(r, c, True)
                                If IsNumeric(tmp) Then
                                    ptsTemp(nshift + c - yc, r - xc) = Val(tmp)
                                    pteTemp(nshift + c - yc, r - xc) = 1
                                End If
                            Next
                        Next
                        If nshift > 0 Then
                            For r = xc To xu
                                ptsTemp(0, r - xc) = r - xc
                                pteTemp(0, r - xc) = 1
                            Next
                        End If
                    End With
                End If

                ' The sheet is emptied once the values are in the arrays; everything below reads
                ' only ptsTemp and pteTemp.
                frmSheet.xs.Clear(1, 1, False)

                Dim ptef(ubSeries) As Boolean
                Dim ptef2(ubSeries) As Boolean
                Dim ptef3(ubSeries) As Boolean
                Dim i As Integer
                Dim id As Integer
                Dim ipy As Integer
                Dim ipyp As Integer
                Dim ipym As Integer
                ptef(0) = True
                ' The branches below decide where each curve's columns sit. ipy, ipym and ipyp are
                ' the offsets from series i to its Y values, Y errors and X errors. With usely the
                ' columns come in blocks of one kind each; otherwise each curve's columns are
                ' adjacent.
                If usely Then
                    If Error_point > 0 And Error_type > 0 Then
                        ' Block layout with both error kinds: id is the number of curves,
                        ' ubSeries/3 rounded down. Example: ubSeries 6 and Error_nline 0 give id
                        ' 2, with Y in 1-2, Y errors in 3-4 and X errors in 5-6. Curve i=1
                        ' therefore uses series 1, 3 and 5.
                        id = CInt2(VB.Int(ubSeries / 3))
                        ' Error_nline sets the block order. 0 gives Y, Y error, X error; 1 gives
                        ' Y, X error, Y error; any other value gives X error, Y, Y error.
                        Select Case Error_nline
                            Case 0
                                ipy = 0
                                ipym = id
                                ipyp = 2 * id
                            Case 1
                                ipy = 0
                                ipyp = id
                                ipym = 2 * id
                            Case Else
                                ipyp = 0
                                ipy = id
                                ipym = 2 * id
                        End Select
                        For i = 1 To id
                            If i + ipy <= ubSeries Then
                                ptef2(i + ipy) = True
                                ptef3(i + ipy) = True
                            End If
                            If i + ipym <= ubSeries Then
                                ptef3(i + ipym) = True
                            End If
                            If i + ipyp <= ubSeries Then
                                ptef(i + ipyp) = True
                            End If
                        Next
                    ElseIf Error_point > 0 Then
                        ' Only X errors: the first half of the series are Y values and the second
                        ' half their X errors, at offset id. Example: ubSeries 4 gives id 2, so Y
                        ' 1 pairs with error 3.
                        id = CInt2(VB.Int(ubSeries / 2))
                        ipyp = id
                        For i = 1 To id
                            ptef2(i) = True
                            ptef3(i) = True
                            If i + ipyp <= ubSeries Then
                                ptef(i + ipyp) = True
                            End If
                        Next
                    ElseIf Error_type > 0 Then
                        ' Only Y errors: the same halving, with the second half holding Y errors
                        ' at offset id.
                        id = CInt2(VB.Int(ubSeries / 2))
                        ipym = id
                        For i = 1 To id
                            ptef2(i) = True
                            ptef3(i) = True
                            If i + ipym <= ubSeries Then
                                ptef3(i + ipym) = True
                            End If
                        Next
                    Else
                        ' No error columns: each series after slot 0 is its own curve, and the
                        ' loop runs up to id = ubSeries.
                        id = ubSeries
                        For i = 1 To id
                            ptef2(i) = True
                            ptef3(i) = True
                        Next
                    End If
                ElseIf Error_point > 0 And Error_type > 0 Then
                    ' Adjacent layout with both error kinds: each curve takes three consecutive
                    ' series, and Error_nline orders them as in the block case. The offsets are
                    ' therefore 0, 1 or 2 instead of multiples of id.
                    Select Case Error_nline
                        Case 0
                            ipy = 0
                            ipym = 1
                            ipyp = 2
                        Case 1
                            ipy = 0
                            ipyp = 1
                            ipym = 2
                        Case Else
                            ipyp = 0
                            ipy = 1
                            ipym = 2
                    End Select
                    ' Curves start at i = 1, 4, 7, … Example: ubSeries 6 and Error_nline 1 put Y
                    ' at 1, X error at 2 and Y error at 3 for the first curve.
                    For i = 1 To ubSeries Step 3
                        If i + ipy <= ubSeries Then
                            ptef2(i + ipy) = True
                            ptef3(i + ipy) = True
                        End If
                        If i + ipym <= ubSeries Then
                            ptef3(i + ipym) = True
                        End If
                        If i + ipyp <= ubSeries Then
                            ptef(i + ipyp) = True
                        End If
                    Next
                ElseIf Error_point > 0 Then
                    ' Adjacent pairs: each curve is a Y series followed by its X-error series.
                    ipyp = 1
                    For i = 1 To ubSeries Step 2
                        ptef2(i) = True
                        ptef3(i) = True
                        If i + ipyp <= ubSeries Then
                            ptef(i + ipyp) = True
                        End If
                    Next
                ElseIf Error_type > 0 Then
                    ' Adjacent pairs: each curve is a Y series followed by its Y-error series.
                    ipym = 1
                    For i = 1 To ubSeries Step 2
                        ptef2(i) = True
                        ptef3(i) = True
                        If i + ipym <= ubSeries Then
                            ptef3(i + ipym) = True
                        End If
                    Next
                Else
                    ' No error columns: every series 1..ubSeries is a separate curve, and all
                    ' three offsets stay 0.
                    For i = 1 To ubSeries
                        ptef2(i) = True
                        ptef3(i) = True
                    Next
                End If

                ' nseries counts curves from 0, and i is the first series of the current curve.
                ' The body runs at least once; when ubSeries is 0 no curve has data, so nothing is
                ' added.
                Dim nseries As Integer
                i = 1
                Do
                    ' frmSeries style slots repeat every 10 curves, so the 11th curve reuses the
                    ' settings of the first slot.
                    Dim itmp_series As Integer = nseries Mod 10

                    Dim color_temp As Integer
                    Dim width_temp As Single
                    ' When a slot has a marker or a line color of -1, error bars take the marker's
                    ' color (passed through ColorColor) and width. Otherwise they take the slot's
                    ' line color and width.
                    If sameXY Then
                        With frmSeries
                            If .SeriesMarker(itmp_series) > 0 Or .SeriesColor(itmp_series) = -1 Then
                                color_temp = ColorColor(.SeriesMarkerColor(itmp_series))
                                width_temp = Eval(.SeriesMarkerWidth(itmp_series)).Real
                            Else
                                color_temp = .SeriesColor(itmp_series)
                                width_temp = Eval(.SeriesWidth(itmp_series)).Real
                            End If
                        End With
                    Else
                        ' Without the checkbox, error bars use the main template's line color and
                        ' width.
                        color_temp = frmMain.MfTemplate.LineColor
                        width_temp = frmMain.MfTemplate.LineWidth
                    End If

                    ' Collects this curve's error-bar lines. The group is attached to Me only if
                    ' the curve line ends up with at least two points.
                    Dim grp_temp As New MfMake
                    grp_temp.FigType = FigTypeConstants.FIG_GROUP
                    CopyStyle(grp_temp, frmMain.MfTemplate)

                    ' Y errors only: one vertical line at each point's X, running from Y towards Y
                    ' plus or minus the value in series i+ipym.
                    If Error_point = 0 And Error_type > 0 And (i + ipym <= ubSeries) Then
                        For cr As Integer = 0 To ubPoints
                            ' pteTemp flags are 0 or 1, so the product is positive only when the
                            ' X, Y and error cells of this point were all numeric.
                            If CShort(pteTemp(0, cr) * pteTemp(i, cr)) * pteTemp(i + ipym, cr) > 0 Then
                                Dim obj_temp1 As New MfMake
                                CopyStyle(obj_temp1, frmMain.MfTemplate)
                                With obj_temp1
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_RECT
                                    .LineColor = color_temp
                                    .LineWidth = width_temp
                                    .LineStyle = modMain.LineStyleConstants.Solid
                                    .PointStr = frmLine.txtPoints.Text
                                    .DistanceStr = frmLine.txtDistance.Text
                                    .PointMode = InterpolateConstants.INTP_BYPOINTS
                                    ' DataToAxis maps a data value into the axis range using the
                                    ' axis minimum and maximum, limits and log flag. The Y calls
                                    ' pass the maximum before the minimum, so Y is mapped in the
                                    ' opposite direction to X.
                                    Dim x0 As Single = DataToAxis(ptsTemp(0, cr), msX, meX, LX1, LX2, LogX)
                                    Dim y1 As Single = DataToAxis(ptsTemp(i, cr), meY, msY, LY1, LY2, LogY)
                                    ' The error is added and subtracted in data units before
                                    ' mapping. Example: Y 10 and error 5 give ends at 15 and 5,
                                    ' which on a log axis are drawn at unequal distances.
                                    Dim yp As Single = DataToAxis((ptsTemp(i, cr) + ptsTemp(i + ipym, cr)), meY, msY, LY1, LY2, LogY)
                                    Dim ym As Single = DataToAxis((ptsTemp(i, cr) - ptsTemp(i + ipym, cr)), meY, msY, LY1, LY2, LogY)
                                    ' Error_type 1 runs from the value to value+error and 2 to
                                    ' value-error, both with an end stop. 3 spans value-error to
                                    ' value+error with stops at both ends; any other value adds no
                                    ' points.
                                    Select Case Error_type
                                        Case 1
                                            .AddData(x0, y1)
                                            .AddData(x0, yp)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_STOP_END
                                        Case 2
                                            .AddData(x0, y1)
                                            .AddData(x0, ym)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_STOP_END
                                        Case 3
                                            .AddData(x0, ym)
                                            .AddData(x0, yp)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_BOTH
                                    End Select
                                    .CalcPoints((False))
                                    ' Arrow length is read and evaluated from frmErrorBar's text
                                    ' box for every bar, after the points have been calculated.
                                    .ArrowLength = Eval(frmErrorBar.txtLength.Text).Real
                                    .IsLineMarker = True
                                End With
                                ' Each bar is registered with AddMfItem and also kept as a child
                                ' of the group.
                                AddMfItem(obj_temp1)
                                grp_temp.Children.Add(obj_temp1, Nothing, Nothing, Nothing)
                            End If
                        Next
                    ElseIf Error_point > 0 And Error_type = 0 And (i + ipyp <= ubSeries) Then
                        ' X errors only: horizontal lines at the point's Y, from X towards X plus
                        ' or minus the value in series i+ipyp. Error_point chooses the form the
                        ' same way Error_type does for vertical bars.
                        For cr As Integer = 0 To ubPoints
                            If CShort(pteTemp(0, cr) * pteTemp(i, cr)) * pteTemp(i + ipyp, cr) > 0 Then
                                Dim obj_temp1 As New MfMake
                                CopyStyle(obj_temp1, frmMain.MfTemplate)
                                With obj_temp1
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_RECT
                                    .LineColor = color_temp
                                    .LineWidth = width_temp
                                    .LineStyle = modMain.LineStyleConstants.Solid
                                    .PointStr = frmLine.txtPoints.Text
                                    .DistanceStr = frmLine.txtDistance.Text
                                    .PointMode = InterpolateConstants.INTP_BYPOINTS
                                    Dim x0 As Single = DataToAxis(ptsTemp(0, cr), msX, meX, LX1, LX2, LogX)
                                    ' Example: X 2 and error 0.5 make xp the mapped 2.5 and xm the
                                    ' mapped 1.5.
                                    Dim xp As Single = DataToAxis((ptsTemp(0, cr) + ptsTemp(i + ipyp, cr)), msX, meX, LX1, LX2, LogX)
                                    Dim xm As Single = DataToAxis((ptsTemp(0, cr) - ptsTemp(i + ipyp, cr)), msX, meX, LX1, LX2, LogX)
                                    Dim y1 As Single = DataToAxis(ptsTemp(i, cr), meY, msY, LY1, LY2, LogY)
                                    Select Case Error_point
                                        Case 1
                                            .AddData(x0, y1)
                                            .AddData(xp, y1)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_STOP_END
                                        Case 2
                                            .AddData(x0, y1)
                                            .AddData(xm, y1)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_STOP_END
                                        Case 3
                                            .AddData(xm, y1)
                                            .AddData(xp, y1)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_BOTH
                                    End Select
                                    .CalcPoints((False))
                                    .ArrowLength = Eval(frmErrorBar.txtLength.Text).Real
                                    .IsLineMarker = True
                                End With
                                AddMfItem(obj_temp1)
                                grp_temp.Children.Add(obj_temp1, Nothing, Nothing, Nothing)
                            End If
                        Next
                    ElseIf Error_point > 0 And Error_type > 0 AndAlso i + ipym <= ubSeries AndAlso i + ipyp <= ubSeries Then
                        ' Both error kinds: each point can get a vertical bar from series i+ipym
                        ' and a horizontal bar from series i+ipyp, both centred on the Y values of
                        ' series i+ipy. Both offsets must lie within ubSeries for either bar to be
                        ' drawn.
                        For cr As Integer = 0 To ubPoints
                            ' The vertical bar needs numeric X, Y and Y-error cells; the
                            ' horizontal bar below is tested separately against its own X-error
                            ' cell.
                            If CShort(pteTemp(0, cr) * pteTemp(i + ipy, cr)) * pteTemp(i + ipym, cr) > 0 Then
                                Dim obj_temp1 As New MfMake
                                CopyStyle(obj_temp1, frmMain.MfTemplate)
                                With obj_temp1
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_RECT
                                    .LineColor = color_temp
                                    .LineWidth = width_temp
                                    .LineStyle = modMain.LineStyleConstants.Solid
                                    .PointStr = frmLine.txtPoints.Text
                                    .DistanceStr = frmLine.txtDistance.Text
                                    .PointMode = InterpolateConstants.INTP_BYPOINTS
                                    Dim x0 As Single = DataToAxis(ptsTemp(0, cr), msX, meX, LX1, LX2, LogX)
                                    Dim y1 As Single = DataToAxis(ptsTemp(i + ipy, cr), meY, msY, LY1, LY2, LogY)   'errorbar mode use line marker coordinates
                                    Dim yp As Single = DataToAxis((ptsTemp(i + ipy, cr) + ptsTemp(i + ipym, cr)), meY, msY, LY1, LY2, LogY)   'errorbar mode use line marker coordinates
                                    Dim ym As Single = DataToAxis((ptsTemp(i + ipy, cr) - ptsTemp(i + ipym, cr)), meY, msY, LY1, LY2, LogY)   'errorbar mode use line marker coordinates
                                    Select Case Error_type
                                        Case 1
                                            .AddData(x0, y1)
                                            .AddData(x0, yp)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_STOP_END
                                        Case 2
                                            .AddData(x0, y1)
                                            .AddData(x0, ym)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_STOP_END
                                        Case 3
                                            .AddData(x0, ym)
                                            .AddData(x0, yp)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_BOTH
                                    End Select
                                    .CalcPoints((False))
                                    .ArrowLength = Eval(frmErrorBar.txtLength.Text).Real
                                    .IsLineMarker = True
                                End With
                                AddMfItem(obj_temp1)
                                grp_temp.Children.Add(obj_temp1, Nothing, Nothing, Nothing)
                            End If
                            ' Horizontal bar for the same point, drawn only when the X-error cell
                            ' is numeric.
                            If CShort(pteTemp(0, cr) * pteTemp(i + ipy, cr)) * pteTemp(i + ipyp, cr) > 0 Then
                                Dim obj_temp1 As New MfMake
                                CopyStyle(obj_temp1, frmMain.MfTemplate)
                                With obj_temp1
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .GeometricPen = GeometricPenConstants.GPEN_RECT
                                    .LineColor = color_temp
                                    .LineWidth = width_temp
                                    .LineStyle = modMain.LineStyleConstants.Solid
                                    .PointStr = frmLine.txtPoints.Text
                                    .DistanceStr = frmLine.txtDistance.Text
                                    .PointMode = InterpolateConstants.INTP_BYPOINTS
                                    Dim x0 As Single = DataToAxis(ptsTemp(0, cr), msX, meX, LX1, LX2, LogX)
                                    Dim xp As Single = DataToAxis((ptsTemp(0, cr) + ptsTemp(i + ipyp, cr)), msX, meX, LX1, LX2, LogX)
                                    Dim xm As Single = DataToAxis((ptsTemp(0, cr) - ptsTemp(i + ipyp, cr)), msX, meX, LX1, LX2, LogX)
                                    Dim y1 As Single = DataToAxis(ptsTemp(i + ipy, cr), meY, msY, LY1, LY2, LogY)   'errorbar mode use line marker coordinates
                                    Select Case Error_point
                                        Case 1
                                            .AddData(x0, y1)
                                            .AddData(xp, y1)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_STOP_END
                                        Case 2
                                            .AddData(x0, y1)
                                            .AddData(xm, y1)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_STOP_END
                                        Case 3
                                            .AddData(xm, y1)
                                            .AddData(xp, y1)
                                            .ArrowStyle = ArrowStyleConstants.ARROW_BOTH
                                    End Select
                                    .CalcPoints((False))
                                    .ArrowLength = Eval(frmErrorBar.txtLength.Text).Real
                                    .IsLineMarker = True
                                End With
                                AddMfItem(obj_temp1)
                                grp_temp.Children.Add(obj_temp1, Nothing, Nothing, Nothing)
                            End If
                        Next
                    End If

                    ' Looks for at least one point with numeric X and Y. A curve without one adds
                    ' no line, and its error bars were already skipped by the same test.
                    Dim ch As Boolean = False
                    For cr As Integer = 0 To ubPoints
                        If i + ipy <= ubSeries AndAlso CShort(pteTemp(0, cr) * pteTemp(i + ipy, cr)) > 0 Then
                            ch = True
                            Exit For
                        End If
                    Next
                    If ch Then
                        Dim obj_temp As New MfMake
                        CopyStyle(obj_temp, frmMain.MfTemplate)
                        With obj_temp
                            ' With the checkbox set, the line's style, pitch, color and width come
                            ' from the frmSeries slot. Otherwise they stay as CopyStyle took them
                            ' from the template.
                            If sameXY Then
                                Dim stm As Integer = frmSeries.SeriesMarker(itmp_series)
                                ' A slot color of -1 gives a solid line with pitch 2 and color 0
                                ' when there is no marker. When there is a marker, the line is
                                ' made invisible so only the markers show.
                                If frmSeries.SeriesColor(itmp_series) = -1 Then
                                    If stm = 0 Then
                                        .LineStyle = modMain.LineStyleConstants.Solid
                                    Else
                                        .LineStyle = modMain.LineStyleConstants.Invisible
                                    End If
                                    .LinePitch = 2
                                    .LineColor = 0
                                Else
                                    .LineStyle = frmSeries.SeriesStyle(itmp_series)
                                    .LinePitch = frmSeries.SeriesPitch(itmp_series)
                                    .LineColor = frmSeries.SeriesColor(itmp_series)
                                End If
                                .LineWidth = Eval(frmSeries.SeriesWidth(itmp_series)).Real
                                ' The marker object from CreateMarker is registered, attached as a
                                ' child of the line, and linked back to the line as its parent.
                                If stm > 0 Then
                                    Dim mf_temp2 As MfMake = frmSeries.CreateMarker(itmp_series, False)
                                    AddMfItem(mf_temp2)
                                    .Children.Add(mf_temp2, Nothing, Nothing, Nothing)
                                    mf_temp2.MfParent = obj_temp
                                End If
                            End If
                            .FigType = FigTypeConstants.FIG_LINE
                            .PointStr = frmLine.txtPoints.Text
                            .DistanceStr = frmLine.txtDistance.Text
                            .PointMode = InterpolateConstants.INTP_BYPOINTS
                            ' Only points with numeric X and Y go into the line, so a missing cell
                            ' is bridged by joining its neighbours.
                            For cr As Integer = 0 To ubPoints
                                If CShort(pteTemp(0, cr) * pteTemp(i + ipy, cr)) > 0 Then
                                    .ForceAddData(DataToAxis(ptsTemp(0, cr), msX, meX, LX1, LX2, LogX), DataToAxis(ptsTemp(i + ipy, cr), meY, msY, LY1, LY2, LogY))
                                End If
                            Next
                            .CalcPoints(False)
                        End With
                        ' A curve with one valid point is not drawn. With two or more, the group
                        ' is attached first and then the line, so the group comes before the line
                        ' in Me.Children.
                        If obj_temp.DataCount() >= 2 Then
                            grp_temp.GroupComplete(0, 0, 0, 0)
                            AddMfItem(grp_temp)
                            Me.Children.Add(grp_temp, Nothing, Nothing, Nothing)
                            AddMfItem(obj_temp)
                            Me.Children.Add(obj_temp, Nothing, Nothing, Nothing)
                        End If
                    End If

                    ' In block layout the loop steps one curve at a time up to id. In adjacent
                    ' layout it jumps over the current curve's error series, three or two at a
                    ' time, until it passes ubSeries.
                    If usely Then
                        i = i + 1
                        If i > id Then Exit Do
                    Else
                        If Error_point > 0 And Error_type > 0 Then
                            i = i + 3
                        ElseIf Error_type > 0 Or Error_point > 0 Then
                            i = i + 2
                        Else
                            i = i + 1
                        End If
                        If i > ubSeries Then Exit Do
                    End If
                    ' nseries grows only once per curve, which moves the style selection to the
                    ' next frmSeries slot.
                    nseries += 1
                Loop
                ' Every direct child of Me, however it was added, gets Me as its parent. Markers
                ' stay linked to their line because they are children of the line, not of Me.
                For Each mTemp As MfMake In Me.Children
                    mTemp.MfParent = Me
                Next
            End If
        End If
    End Function

End Class
