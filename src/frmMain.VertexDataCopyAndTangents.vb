' Implements several commands of the main form: copying values sampled from grouped line objects
' on a coordinate axis to the clipboard as tab-separated text, drawing the two common tangent
' lines between two selected closed figures, and listing or activating other windows whose titles
' match from the Others menu. CopyVertexData visits the selected grouped lines from top to bottom
' and left to right, reads the sampling settings from a dialog once, and converts each child
' line's page coordinates into axis units. It writes one text column per line and draws temporary
' blue and red markers at each sampled range. DoMenuTangentBetween builds GDI regions for the two
' figures and calls TangentLine on them in turn until the endpoints stop moving. TangentLine
' bisects ray angles using hits that LineDDA records in the shared DDAIntersect fields.
' ListWindows fills up to five menu slots, and MenuWindowList_Click later matches those slots by
' their title text.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Math

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enabled in MenuOthers_DropDownOpening only when the current page has objects.
    ''' </summary>
    Friend WithEvents MenuSpellCheck_ThisPage As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Enabled in MenuOthers_DropDownOpening only when MfPageMax is above zero.
    ''' </summary>
    Friend WithEvents MenuSpellCheck_AllPages As System.Windows.Forms.ToolStripMenuItem


    ''' <summary>
    ''' Needs MfActive to be a grouped line that sits on an axis; otherwise it shows help and exits.
    ''' In the output, each row is one sample window and each column is one child line, in the order
    ''' the lines were visited. An optional X column comes first and is taken only from the first
    ''' line.
    ''' </summary>
    Private Sub CopyVertexData()
        'データの頂点ごとの値を計算してクリップボードにコピー
        Dim bNoGroup As Boolean
        ' AverageCount stays zero until the dialog has been read, so it also marks whether the
        ' settings are already known.
        Dim StartIndex, AverageCount, StepLength, MaxRepeat, Offset, DataType As Integer
        Dim aveY As Double
        ' MaxLine is the length of the longest column so far. nLine counts the columns already
        ' written; zero means the current column creates the row strings.
        Dim MaxLine, nLine As Integer
        Dim sLine() As String = Nothing
        Dim CopyX As Boolean
        Dim i2 As Integer

        If MfActive Is Nothing Then Exit Sub
        If MfActive.IsGroupLine = False Then bNoGroup = True
        Dim MfWork As MfMake
        Dim pAxis As MfMake = FindAxis(MfActive)
        If pAxis Is Nothing Then bNoGroup = True
        If bNoGroup Then
            frmMsgBox.SetHtmlHelp("yvaluecopy")
            GMsgBox("このコマンドは座標軸上に配置されたグループ化された直線オブジェクトから頂点の数を指定して値を計算し、クリップボードにコピーします。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        ' Runs before the search loop, which uses each object's Operated flag to skip objects it
        ' has already handled.
        ClearOperation()
        ' MfTop holds the marker lines. They are shown once and then removed, so they never stay
        ' in the document.
        Dim MfTop As New MfPageObj
        ' TimeSpan is the current upper bound of sLine. It starts at -1, so the first row grows
        ' the array to indices 0..9, and each later growth adds 10 more.
        Dim TimeSpan As Integer = -1
        Dim MfMarker As MfMake

        ' Each pass picks the unhandled selected grouped line nearest the top, and breaks ties by
        ' its left edge. Int truncation makes objects with MinY 10.4 and 10.9 count as equal, so
        ' the one with the smaller MinX wins.
        Do
            Dim fNearX, fNearY As Single
            Dim MfNear As MfMake = Nothing

            ' These huge starting values make sure the first candidate always replaces them.
            fNearX = CSng(1.0E+33)
            fNearY = CSng(1.0E+33)
            For Each MfWork In MfCollection(MfPage)
                If MfWork.Selected And Not MfWork.Operated AndAlso _
                        MfWork.IsGroupLine AndAlso FindAxis(MfWork) IsNot Nothing Then
                    If Int(MfWork.MinY) < fNearY Then
                        fNearY = Int(MfWork.MinY)
                        fNearX = Int(MfWork.MinX)
                        MfNear = MfWork
                    ElseIf Int(MfWork.MinY) = fNearY AndAlso Int(MfWork.MinX) < fNearX Then
                        fNearX = Int(MfWork.MinX)
                        MfNear = MfWork
                    End If
                End If
            Next

            ' The loop ends once every matching object has been marked Operated.
            If MfNear Is Nothing Then Exit Do
            MfNear.Operated = True

            ' The dialog appears only for the first object, and its settings apply to every later
            ' object. Cancel exits before the clipboard is touched.
            If AverageCount = 0 Then
                CenterAlign(frmCopyVertexData, DLG_VERTPOS.DVP_Center)
                Dim dlg As frmCopyVertexData
                dlg = frmCopyVertexData
                If dlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                StartIndex = CInt2(dlg.txtStartIndex.Value())
                AverageCount = CInt2(dlg.txtNumAverage.Value())
                StepLength = CInt2(dlg.txtStepLength.Value())
                MaxRepeat = CInt2(dlg.txtMaxRepeat.Value())
                Offset = CInt2(dlg.txtOffset.Value())
                ' DataType codes: 0 average, 1 maximum value, 2 minimum value, 3 index of the
                ' maximum, 4 index of the minimum, and 5, the fallback, the sample standard
                ' deviation computed in Case 5.
                If dlg.optAverage.Checked Then
                    DataType = 0
                ElseIf dlg.optMaxValue.Checked Then
                    DataType = 1
                ElseIf dlg.optMinValue.Checked Then
                    DataType = 2
                ElseIf dlg.optMaxIndex.Checked Then
                    DataType = 3
                ElseIf dlg.optMinIndex.Checked Then
                    DataType = 4
                Else
                    DataType = 5
                End If
                CopyX = dlg.chkCopyX.Checked
                dlg = Nothing
            End If

            ' The axis is looked up again for each object, because different groups can sit on
            ' different axes.
            pAxis = FindAxis(MfNear)
            With pAxis
                Dim fLeft, fRight As Single
                Dim dfLeft, dfRight As Double
                Dim bLogX As Boolean
                ' fLeft and fRight are the page X coordinates of the axis box; dfLeft and dfRight
                ' are its limits parsed by Eval. On a log axis the limits become log10 values, so
                ' interpolation runs in decades: limits 1 and 1000 become 0 and 3, and the box
                ' midpoint maps to 10^1.5, about 31.6.
                fLeft = .MinX() : fRight = .MaxX()
                dfLeft = Eval(.LimX1Str).Real : dfRight = Eval(.LimX2Str).Real
                bLogX = .LogX
                If bLogX Then
                    dfLeft = Log(dfLeft) / Log(10)
                    dfRight = Log(dfRight) / Log(10)
                End If

                Dim fBottom, fTop As Single
                Dim dfBottom, dfTop As Double
                Dim bLogY As Boolean
                ' The top of the box is MinY, so page Y grows downward. Example: with fTop 100,
                ' fBottom 500 and limits 0..10, DataY 300 gives 0 + (300-500)*10/(100-500) = 5.
                fTop = .MinY() : fBottom = .MaxY()
                dfBottom = Eval(.LimY1Str).Real : dfTop = Eval(.LimY2Str).Real
                bLogY = .LogY
                If bLogY Then
                    dfBottom = Log(dfBottom) / Log(10)
                    dfTop = Log(dfTop) / Log(10)
                End If

                ' Only FIG_LINE children produce a column; other child types are skipped and add
                ' nothing to nLine.
                For Each MfWork In MfNear.Children
                    If MfWork.FigType = FigTypeConstants.FIG_LINE Then
                        Dim bNoMfBox As Boolean = False

                        ' Markers are suppressed when more than 100 windows would be drawn. That
                        ' count comes from MaxRepeat, or otherwise is estimated as (DataCount -
                        ' 2*Offset)/StepLength: 1000 points, Offset 0 and step 5 give 200, so no
                        ' markers are drawn.
                        If MaxRepeat > 0 Then
                            If MaxRepeat > 100 Then bNoMfBox = True
                        Else
                            If ((MfWork.DataCount() - Offset - Offset) / StepLength) > 100 Then bNoMfBox = True
                        End If

                        Dim RowCount As Integer = 0
                        ' x counts from Offset. Each window starts at xs = x + StartIndex and
                        ' covers AverageCount consecutive points.
                        Dim x As Integer = Offset
                        Do
                            ' Stops before a window would run past the last point. With DataCount
                            ' 10, StartIndex 2 and AverageCount 3, x = 5 still fits (5+2+3 = 10),
                            ' but x = 6 exits.
                            If x + StartIndex + AverageCount > MfWork.DataCount() Then
                                Exit Do
                            End If
                            Dim xs As Integer
                            Dim dfSum As Double
                            xs = x + StartIndex

                            With MfWork
                                Select Case DataType
                                    Case 0
                                        dfSum = 0
                                        For i2 = 0 To AverageCount - 1
                                            Dim Y2 As Double
                                            ' Maps page Y to axis units with the formula above,
                                            ' then undoes the log10 on a log axis, so averages are
                                            ' taken over real values.
                                            Y2 = dfBottom + (.DataY(xs + i2) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                            If bLogY Then Y2 = 10 ^ Y2
                                            dfSum += Y2
                                        Next
                                        aveY = dfSum / AverageCount

                                    Case 1
                                        ' Seeded with the first point of the window; the loop then
                                        ' rechecks that point, which changes nothing.
                                        dfSum = dfBottom + (.DataY(xs) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                        If bLogY Then dfSum = 10 ^ dfSum
                                        For i2 = 0 To AverageCount - 1
                                            Dim Y2 As Double
                                            Y2 = dfBottom + (.DataY(xs + i2) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                            If bLogY Then Y2 = 10 ^ Y2
                                            If Y2 > dfSum Then dfSum = Y2
                                        Next
                                        aveY = dfSum

                                    Case 2
                                        dfSum = dfBottom + (.DataY(xs) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                        If bLogY Then dfSum = 10 ^ dfSum
                                        For i2 = 0 To AverageCount - 1
                                            Dim Y2 As Double
                                            Y2 = dfBottom + (.DataY(xs + i2) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                            If bLogY Then Y2 = 10 ^ Y2
                                            If Y2 < dfSum Then dfSum = Y2
                                        Next
                                        aveY = dfSum

                                    Case 3
                                        dfSum = dfBottom + (.DataY(xs) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                        If bLogY Then dfSum = 10 ^ dfSum
                                        ' Cases 3 and 4 output the data index of the extreme, not
                                        ' its value. Because the comparison is strict, ties keep
                                        ' the earliest index.
                                        aveY = xs
                                        For i2 = 0 To AverageCount - 1
                                            Dim Y2 As Double
                                            Y2 = dfBottom + (.DataY(xs + i2) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                            If bLogY Then Y2 = 10 ^ Y2
                                            If Y2 > dfSum Then
                                                dfSum = Y2
                                                aveY = xs + i2
                                            End If
                                        Next

                                    Case 4
                                        dfSum = dfBottom + (.DataY(xs) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                        If bLogY Then dfSum = 10 ^ dfSum
                                        aveY = xs
                                        For i2 = 0 To AverageCount - 1
                                            Dim Y2 As Double
                                            Y2 = dfBottom + (.DataY(xs + i2) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                            If bLogY Then Y2 = 10 ^ Y2
                                            If Y2 < dfSum Then
                                                dfSum = Y2
                                                aveY = xs + i2
                                            End If
                                        Next

                                    ' The first loop finds the mean and the second sums squared
                                    ' deviations. For the values 1, 2, 3: mean 2, sum 2, 2/(3-1) =
                                    ' 1, result 1.
                                    Case 5
                                        dfSum = 0
                                        For i2 = 0 To AverageCount - 1
                                            Dim Y2 As Double
                                            Y2 = dfBottom + (.DataY(xs + i2) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                            If bLogY Then Y2 = 10 ^ Y2
                                            dfSum += Y2
                                        Next
                                        aveY = dfSum / AverageCount
                                        dfSum = 0
                                        For i2 = 0 To AverageCount - 1
                                            Dim Y2 As Double
                                            Y2 = dfBottom + (.DataY(xs + i2) - fBottom) * (dfTop - dfBottom) / (fTop - fBottom)
                                            If bLogY Then Y2 = 10 ^ Y2
                                            dfSum += (Y2 - aveY) ^ 2
                                        Next
                                        aveY = Sqrt(dfSum / (AverageCount - 1))
                                End Select
                            End With

                            ' Draws a blue vertical line at the X of the window's first point and
                            ' a red one at its last, both spanning the axis height. MfWork(index)
                            ' serves as the page X coordinate, both here and in the X column
                            ' below.
                            If bNoMfBox = False Then
                                MfMarker = New MfMake
                                With MfMarker
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .LineColor = RGBColor.Blue
                                    .LineStyle = LineStyleConstants.Solid
                                    .LineWidth = 1
                                    .AddData(MfWork(xs), pAxis.MinY)
                                    .AddData(MfWork(xs), pAxis.MaxY)
                                    .CalcPoints(False)
                                End With
                                MfTop.Add(MfMarker, Nothing, Nothing, Nothing)

                                MfMarker = New MfMake
                                With MfMarker
                                    .FigType = FigTypeConstants.FIG_LINE
                                    .LineColor = RGBColor.Red
                                    .LineStyle = LineStyleConstants.Solid
                                    .LineWidth = 1
                                    .AddData(MfWork(xs + AverageCount - 1), pAxis.MinY)
                                    .AddData(MfWork(xs + AverageCount - 1), pAxis.MaxY)
                                    .CalcPoints(False)
                                End With
                                MfTop.Add(MfMarker, Nothing, Nothing, Nothing)
                            End If

                            ' Grows sLine in steps of 10 before row RowCount is written, so
                            ' indexing past the bound is avoided.
                            If RowCount > TimeSpan Then
                                TimeSpan += 10
                                ReDim Preserve sLine(TimeSpan)
                            End If
                            ' The first column creates each row string, optionally preceded by the
                            ' window's average X in axis units and a tab. Later columns append a
                            ' tab and their value. All values are formatted at Single precision.
                            If nLine = 0 Then
                                If CopyX Then
                                    dfSum = 0
                                    For i2 = 0 To AverageCount - 1
                                        Dim X2 As Double
                                        X2 = dfLeft + (MfWork(xs + i2) - fLeft) * (dfRight - dfLeft) / (fRight - fLeft)
                                        If bLogX Then X2 = 10 ^ X2
                                        dfSum += X2
                                    Next
                                    sLine(RowCount) = CStr(CSng(dfSum / AverageCount)) & Chr(&H9) & CStr(CSng(aveY))
                                Else
                                    sLine(RowCount) = CStr(CSng(aveY))
                                End If
                            Else
                                sLine(RowCount) &= Chr(&H9) & CStr(CSng(aveY))
                            End If
                            RowCount += 1
                            ' StepLength 0 produces exactly one row per line, and a positive
                            ' MaxRepeat caps the number of rows.
                            If StepLength = 0 OrElse _
                                    (MaxRepeat > 0 AndAlso RowCount >= MaxRepeat) Then Exit Do
                            x += StepLength
                        Loop
                        ' A column shorter than the longest so far gets a tab added to each of its
                        ' missing rows, which keeps later columns aligned. Example: with MaxLine 5
                        ' and this column at 3 rows, rows 3 and 4 each receive a tab.
                        If RowCount >= MaxLine Then
                            MaxLine = RowCount
                        Else
                            Do
                                sLine(RowCount) &= Chr(&H9)
                                RowCount += 1
                            Loop While RowCount <> MaxLine
                        End If
                        nLine += 1
                    End If
                Next
            End With
        Loop

        ' Joins the rows with line breaks, in row order.
        With New System.Text.StringBuilder
            For y = 0 To MaxLine - 1
                .AppendLine(sLine(y))
            Next
            ' All of this happens only when the clipboard could be cleared. The markers are added,
            ' drawn in a single redraw, and removed before the text is placed, so they give visual
            ' feedback without staying in the page.
            If ClearClipboard(ClipboardConstants.Text) Then
                For Each MfMarker In MfTop
                    AddMfItem(MfMarker)
                Next
                ' Automatic thumbnail sync is turned off around this redraw and then restored to
                ' its earlier setting.
                Dim bOnce As Boolean = bAutoSyncThumbnail
                bAutoSyncThumbnail = False
                Redraw(False)
                bAutoSyncThumbnail = bOnce
                For Each MfMarker In MfTop
                    RemoveMfItem(MfMarker, False)
                Next
                Clipboard.SetText(.ToString)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Every exception from the command is caught, so EndMenu is always reached after StartMenuF2.
    ''' </summary>
    Private Sub MenuTangentBetween_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTangentBetween.Click
        StartMenuF2(sender, "")
        'メニュー： [オブジェクト(J)] -> [その他(O)] -> [2図形間の接線(P)]
        Try
            DoMenuTangentBetween()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub

    Private Sub DoMenuTangentBetween()
        ' Static, so it keeps its value between calls. Once the user ticks the box in the final
        ' hint dialog, the hint is not shown again.
        Static bHelpTangentOK As Boolean
        Dim fig1, fig2 As MfMake
        Dim fig As MfMake
        ' The Do loop exists only to allow Exit Do from inside For Each. It needs exactly two
        ' selected top-level figures; finding a third clears fig1, which triggers the message.
        Do
            fig1 = Nothing : fig2 = Nothing
            For Each fig In MfCollection(MfPage)
                If fig.NoParent = False OrElse _
                        fig.Selected = False Then Continue For
                If fig1 Is Nothing Then
                    fig1 = fig
                ElseIf fig2 Is Nothing Then
                    fig2 = fig
                Else
                    fig1 = Nothing
                    Exit Do
                End If
            Next fig
            Exit Do
        Loop
        If fig1 Is Nothing OrElse fig2 Is Nothing Then
            GMsgBox("このコマンドは選択された2つの図形に対する接線を引きます。<BR>ただし、図形の配置によっては接線を決定できないことがあります。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        ' Scaling turns page coordinates into integer units for the regions while keeping the
        ' canvas within 32000, capped at 10. A 6400-wide canvas gives 5; an 800 by 1000 canvas
        ' gives 32, which is capped to 10.
        Dim Scaling As Single = 32000 / CanvasWidth
        If Scaling > 32000 / CanvasHeight Then
            Scaling = 32000 / CanvasHeight
        End If
        If Scaling > 10 Then
            Scaling = 10
        End If
        ' These render settings are set before the regions are built. Every integer point below is
        ' in scaled units and is divided by Scaling when the lines are created.
        pubRenderMetafile = False
        pubRenderScaling = Scaling

        Dim RgnHdl1, RgnHdl2 As Integer
        ' The device context is borrowed only while the regions are built, and it is released
        ' before the Graphics is disposed.
        Using g As Graphics = picWork.CreateGraphics()
            Dim hdc As Integer = g.GetHdc.ToInt32
            RgnHdl1 = fig1.MfHead.MakeRegion(hdc)
            RgnHdl2 = fig2.MfHead.MakeRegion(hdc)
            g.ReleaseHdc()
        End Using
        ' A zero handle means that figure could not form a closed region. Any handle that was
        ' created is deleted before exit.
        If RgnHdl1 = Nothing OrElse RgnHdl2 = Nothing Then
            GMsgBox("選択されたオブジェクトで領域（閉鎖図形）を作れないので、接線は引けません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            If RgnHdl1 <> Nothing Then DeleteObject(RgnHdl1)
            If RgnHdl2 <> Nothing Then DeleteObject(RgnHdl2)
            Exit Sub
        End If

        ' The wait cursor stays on for the whole computation and is restored after the redraw.
        Dim OldCursor As Cursor = Cursor
        Cursor = Cursors.WaitCursor

        Dim pageobj As New MfPageObj
        Dim x, y, dx, dy, TangentX1, TangentY1, TangentX2, TangentY2 As Integer
        Dim BackX1, BackY1, BackX2, BackY2 As Integer
        Dim fSpanX, fSpanY As Single

        ' (x, y) and (dx, dy) are the scaled centers of the two figures' bounding boxes.
        x = CInt2((fig1.MinX2 + fig1.MaxX2) * Scaling / 2)
        y = CInt2((fig1.MinY2 + fig1.MaxY2) * Scaling / 2)
        dx = CInt2((fig2.MinX2 + fig2.MaxX2) * Scaling / 2)
        dy = CInt2((fig2.MinY2 + fig2.MaxY2) * Scaling / 2)
        fSpanX = dx - x
        fSpanY = dy - y
        ' Starting from fig1's center, this steps 100 units at a time away from fig2 until it
        ' leaves region 1. The result is a start point outside fig1, behind it on the line through
        ' the two centers.
        Dim CharLength As Single = CSng(Sqrt(fSpanX * fSpanX + fSpanY * fSpanY))
        Dim TangentX, TangentY As Integer
        TangentX = x : TangentY = y
        Do
            TangentX = CInt2(TangentX - 100 * fSpanX / CharLength)
            TangentY = CInt2(TangentY - 100 * fSpanY / CharLength)
        Loop While PtInRegion(RgnHdl1, TangentX, TangentY) <> 0

        Dim ret As Integer

        ' Mode 1 finds the first side's contact with fig1. The new point lies three times as far
        ' from the start as that contact, along the same ray: start (0,0) and contact (10,4) give
        ' (30,12).
        ret = TangentLine(TangentX, TangentY, RgnHdl1, TangentX1, TangentY1, TangentX2, TangentY2, 1)
        x = TangentX + 3 * (TangentX1 - TangentX)
        y = TangentY + 3 * (TangentY1 - TangentY)
        If ret > 0 Then
            Dim retry As Integer = 1
            ' Refines the line by alternating: it takes the tangent from the current point to
            ' fig2, then the tangent from that contact back to fig1 with the opposite mode. It
            ' stops when no tangent is found, when both endpoints stay unchanged, or after 10
            ' passes.
            Do
                Dim x3, y3, dx3, dy3 As Integer
                x3 = x : y3 = y : dx3 = dx : dy3 = dy
                If TangentLine(x, y, RgnHdl2, TangentX1, TangentY1, TangentX2, TangentY2, 1) = 0 Then
                    Exit Do
                End If
                dx = TangentX1 : dy = TangentY1
                If TangentLine(dx, dy, RgnHdl1, BackX1, BackY1, BackX2, BackY2, 2) = 0 Then
                    Exit Do
                End If
                x = BackX2 : y = BackY2
                If x = x3 AndAlso y = y3 AndAlso dx = dx3 AndAlso dy = dy3 Then Exit Do
                retry += 1
                If retry > 10 Then Exit Do
            Loop
            ' The line takes the template style, with Invisible replaced by Solid, and its
            ' endpoints are converted back to page units.
            fig = New MfMake
            CopyStyle(fig, MfTemplate)
            With fig
                .FigType = FigTypeConstants.FIG_LINE
                If .LineStyle = LineStyleConstants.Invisible Then
                    .LineStyle = LineStyleConstants.Solid
                End If
                .AddData(x / Scaling, y / Scaling)
                .AddData(dx / Scaling, dy / Scaling)
                .CalcPoints(False)
            End With
            pageobj.Add(fig, Nothing, Nothing, Nothing)
        End If

        ' Repeats the same process for the other side, with the modes and contact slots swapped.
        ret = TangentLine(TangentX, TangentY, RgnHdl1, TangentX1, TangentY1, TangentX2, TangentY2, 2)
        x = TangentX + 3 * (TangentX2 - TangentX)
        y = TangentY + 3 * (TangentY2 - TangentY)
        If ret > 0 Then
            Dim retry As Integer = 1
            Do
                Dim x3, y3, dx3, dy3 As Integer
                x3 = x : y3 = y : dx3 = dx : dy3 = dy
                If TangentLine(x, y, RgnHdl2, TangentX1, TangentY1, TangentX2, TangentY2, 2) = 0 Then
                    Exit Do
                End If
                dx = TangentX2 : dy = TangentY2
                If TangentLine(dx, dy, RgnHdl1, BackX1, BackY1, BackX2, BackY2, 1) = 0 Then
                    Exit Do
                End If
                x = BackX1 : y = BackY1
                If x = x3 AndAlso y = y3 AndAlso dx = dx3 AndAlso dy = dy3 Then Exit Do
                retry += 1
                If retry > 10 Then Exit Do
            Loop
            fig = New MfMake
            CopyStyle(fig, MfTemplate)
            With fig
                .FigType = FigTypeConstants.FIG_LINE
                If .LineStyle = LineStyleConstants.Invisible Then
                    .LineStyle = LineStyleConstants.Solid
                End If
                .AddData(x / Scaling, y / Scaling)
                .AddData(dx / Scaling, dy / Scaling)
                .CalcPoints(False)
            End With
            pageobj.Add(fig, Nothing, Nothing, Nothing)
        End If

        ' Both regions are deleted on every path that reaches this point.
        DeleteObject(RgnHdl1) : DeleteObject(RgnHdl2)
        ' An undo point is recorded only when at least one tangent was made; the lines are then
        ' added and the page is marked as edited.
        If pageobj.Count() > 0 Then
            SetUndo(Nothing)
            For Each fig In pageobj
                AddMfItem(fig)
            Next
            bEditFlag = True
            Redraw(False)
        End If
        Cursor = OldCursor

        If bHelpTangentOK Then Return
        frmMsgBox.SetFeedback()
        GMsgBox("接線の終点を延長するには、メニューの<Blue>[頂点]→[直線の延長]</Col>を利用してください。", MsgBoxStyle.Information, "", Nothing, 0)
        bHelpTangentOK = frmMsgBox.Checked()
    End Sub

    ''' <summary>
    ''' Returns bit flags: 1 when a tangent on the positive-angle side was stored in TangentX1/Y1, 2
    ''' for the negative side in TangentX2/Y2. It returns 0 when nothing is found or when the start
    ''' point lies inside the region, in which case a message is shown. nMode 0 searches both sides,
    ''' 1 only the first, 2 only the second.
    ''' </summary>
    Private Function TangentLine(ByVal x As Integer, ByVal y As Integer, ByVal hRgn As Integer, ByRef TangentX1 As Integer, ByRef TangentY1 As Integer, ByRef TangentX2 As Integer, ByRef TangentY2 As Integer, Optional ByVal nMode As Integer = 0) As Integer
        Dim xx(3), w, h, r, cent As Integer

        If PtInRegion(hRgn, x, y) Then
            GMsgBox("接線の始点が閉鎖図形の領域内にあるので、接線は引けません。", MsgBoxStyle.Information, "", Nothing, 0)
            Return 0
        End If

        ' GetRgnBox fills xx with left, top, right and bottom. r reaches the farthest box corner
        ' from (x, y), so a ray of that length always passes the region.
        GetRgnBox(hRgn, xx(0))
        w = Abs(xx(0) - x)
        If Abs(xx(2) - x) > w Then w = Abs(xx(2) - x)
        h = Abs(xx(1) - y)
        If Abs(xx(3) - y) > h Then h = Abs(xx(3) - y)
        r = CInt2(Sqrt(w * w + h * h))
        cent = CInt2((xx(0) + xx(2)) / 2)
        Dim charang As Double
        ' charang is the direction from the start point to the center of the box.
        charang = Atan2(CInt2((xx(1) + xx(3)) / 2) - y, cent - x)
        With New MfPageObj
            Dim minang, maxang, ang, minang0, maxang0 As Double
            Dim bFound As Boolean
            ' Bisects the offset from charang between 0 and π/2. When a ray hits the region the
            ' lower bound moves out; when it misses, the upper bound moves in. The loop repeats
            ' until neither bound changes in Double precision, which leaves the edge ray, and the
            ' contact is read from DDAIntersectX/Y.
            If nMode = 0 OrElse nMode = 1 Then
                bFound = False
                minang = 0
                maxang = PI / 2
                Do
                    ang = 0.5 * (minang + maxang)
                    DDAIntersect = 0
                    LineDDA(x, y, CInt2(x + r * Cos(charang + ang)), CInt2(y + r * Sin(charang + ang)), AddressOf LineDDAPtInRegion, hRgn)
                    minang0 = minang : maxang0 = maxang
                    If DDAIntersect = 0 Then
                        maxang = ang
                    Else
                        minang = ang
                        bFound = True
                    End If
                Loop While minang <> minang0 OrElse maxang <> maxang0

                If bFound Then
                    TangentX1 = DDAIntersectX
                    TangentY1 = DDAIntersectY
                    TangentLine = 1
                End If
            End If

            ' Mirrors the search on the other side, using offsets from 0 down to -π/2.
            If nMode = 0 OrElse nMode = 2 Then
                bFound = False
                minang = 0
                maxang = -PI / 2
                Do
                    ang = 0.5 * (minang + maxang)
                    DDAIntersect = 0
                    LineDDA(x, y, CInt2(x + r * Cos(charang + ang)), CInt2(y + r * Sin(charang + ang)), AddressOf LineDDAPtInRegion, hRgn)
                    minang0 = minang : maxang0 = maxang
                    If DDAIntersect = 0 Then
                        maxang = ang
                    Else
                        minang = ang
                        bFound = True
                    End If
                Loop While minang <> minang0 OrElse maxang <> maxang0

                If bFound Then
                    TangentX2 = DDAIntersectX
                    TangentY2 = DDAIntersectY
                    TangentLine = TangentLine Or 2
                End If
            End If

        End With
    End Function

    ''' <summary>
    ''' Walks the top-level windows, from the desktop's first child through each next sibling, and
    ''' reads each title into a 128-character buffer. It looks for one of three title suffixes and
    ''' skips this form's own title. It fills MenuWindowList_1..5 and hides any unused slots.
    ''' </summary>
    Private Sub ListWindows()
        Dim w As Integer
        Dim buf As System.Text.StringBuilder, WindowText As String
        Dim n, p As Integer

        w = GetWindow(GetDesktopWindow(), 5)   'GW_CHILD = 5
        Do While w <> Nothing
            'ウインドウのキャプションを取得
            buf = New System.Text.StringBuilder(128)
            GetWindowTextA(w, buf, 128)
            WindowText = buf.ToString()
            If Len(WindowText) > 0 Then
                'メタファイルコンポーザのウインドウの場合
                p = InStr(WindowText, "- ﾒﾀﾌｧｲﾙ ｺﾝﾎﾟｰｻﾞ", CompareMethod.Binary)
                If p = 0 Then p = InStr(WindowText, "- メタファイルコンポーザ", CompareMethod.Binary)
                If p = 0 Then p = InStr(WindowText, "- Metafile Composer", CompareMethod.Binary)
                If p > 0 Then
                    If Text <> WindowText Then
                        n += 1
                        With MenuOthers.DropDownItems("MenuWindowList_" & CStr(n))
                            .Text = Strings.Left(WindowText, p - 1)
                            .Visible = True
                        End With
                        ' Only five menu slots exist, so the walk stops once they are full.
                        If n = 5 Then Exit Do
                    End If
                End If
            End If
            w = GetWindow(w, 2) 'GW_HWNDNEXT = 2
        Loop
        ' The leading MenuWindowList_0 item is shown only when at least one window was listed.
        MenuWindowList_0.Visible = (n > 0)
        Do While n < 5
            n += 1
            MenuOthers.DropDownItems("MenuWindowList_" & CStr(n)).Visible = False
        Loop
    End Sub

    ''' <summary>
    ''' Echo and drop-shadow commands need an active object, and the window list is rebuilt each
    ''' time the menu opens. Exceptions are caught, so the menu still opens.
    ''' </summary>
    Private Sub MenuOthers_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOthers.DropDownOpening
        'メニュー[オブジェクト(J)]-[その他(O)]
        Try
            Dim b As Boolean = (Not MfActive Is Nothing)
            MenuEcho.Enabled = b
            MenuEchoSettings.Enabled = b
            MenuDropShadow.Enabled = b
            MenuDropShadowSettings.Enabled = b
            MenuSpellCheck_ThisPage.Enabled = (MfCollection(MfPage).Count() > 0)
            MenuSpellCheck_AllPages.Enabled = (MfPageMax > 0)
            ListWindows()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks the windows again and activates the first one whose title, before the suffix, equals
    ''' the clicked label. A minimized window is also restored with ShowWindow.
    ''' </summary>
    Private Sub MenuWindowList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuWindowList_1.Click, MenuWindowList_2.Click, MenuWindowList_3.Click, MenuWindowList_4.Click, MenuWindowList_5.Click
        Try
            Dim title As String = DirectCast(sender, ToolStripMenuItem).Text
            Dim w As Integer
            Dim buf As System.Text.StringBuilder, WindowText As String
            Dim p As Integer

            w = GetWindow(GetDesktopWindow(), 5)   'GW_CHILD = 5
            Do While w <> Nothing
                'ウインドウのキャプションを取得
                buf = New System.Text.StringBuilder(128)
                GetWindowTextA(w, buf, 128)
                WindowText = buf.ToString()
                If Len(WindowText) > 0 Then
                    'メタファイルコンポーザのウインドウの場合
                    p = InStr(WindowText, "- ﾒﾀﾌｧｲﾙ ｺﾝﾎﾟｰｻﾞ", CompareMethod.Binary)
                    If p = 0 Then p = InStr(WindowText, "- メタファイルコンポーザ", CompareMethod.Binary)
                    If p = 0 Then p = InStr(WindowText, "- Metafile Composer", CompareMethod.Binary)
                    If p > 0 Then
                        If Strings.Left(WindowText, p - 1) = title Then
                            SetForegroundWindow(w)
                            If IsIconic(w) = 0 Then Exit Do
                            ShowWindow(w, 1)    'SW_SHOWNORMAL = 1
                            Exit Do
                        End If
                    End If
                End If
                w = GetWindow(w, 2)     'GW_HWNDNEXT = 2
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the tangent command: every exception is caught, so EndMenu
    ''' always runs.
    ''' </summary>
    Private Sub DoMenuRoundEdge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoMenuRoundEdge.Click
        StartMenuF2(sender, "")
        'メニュー： [オブジェクト(J)] -> [その他(O)] -> [図形の角を丸くする(D)]
        Try
            DoRoundEdge()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub

End Class
