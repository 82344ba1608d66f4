' Style, geometry and text helpers for figure objects that form a tree. Groups hold children in a
' 1-based Children collection, lines keep their vertices in dx/dy with count dn, and FUNC1 figures
' keep markers under a data-source first child. Style copying runs from PasteStyle, which looks
' for a marker in the source, into ApplyStyle and then ApplyFillStyle, while PasteGroupStyle walks
' two trees side by side by index. Group-wide edits recurse through children, several of them only
' into groups whose FundType is empty. Slim, RemoveInsideOf and AddIntersectionWith edit the
' vertex arrays and then call CalcPoints(False); Intersect and AddIntersectionWith share the same
' segment-crossing test.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Friend Class MfMake

    ''' <summary>
    ''' Appends a closed, four-arc cubic Bezier approximation of a circle of radius r centred at
    ''' (cx, cy) as 13 points: a start anchor, then two control points and an end anchor for each
    ''' quarter, ending where it began. k is r times the usual cubic-circle constant, so for r = 10
    ''' each control point sits 5.52 units from its anchor along the tangent.
    ''' </summary>
    Sub AddBezierCircle(ByVal cx As Single, ByVal cy As Single, ByVal r As Single)
        Dim k As Double = 0.5522847498 * r
        AddData(cx + r, cy)
        AddData(cx + r, cy + k)
        AddData(cx + k, cy + r)
        AddData(cx, cy + r)
        AddData(cx - k, cy + r)
        AddData(cx - r, cy + k)
        AddData(cx - r, cy)
        AddData(cx - r, cy - k)
        AddData(cx - k, cy - r)
        AddData(cx, cy - r)
        AddData(cx + k, cy - r)
        AddData(cx + r, cy - k)
        AddData(cx + r, cy)
        ' Marks the figure closed so that closed-only logic, such as the fill copy in ApplyStyle,
        ' treats it as a shape.
        Closed = True
    End Sub

    ''' <summary>
    ''' Saves the current offset in a single slot before replacing it, so only one level can be
    ''' undone: a second StoreRenderOffset before RestoreRenderOffset overwrites the saved pair.
    ''' </summary>
    Sub StoreRenderOffset(ByVal X As Single, ByVal Y As Single)
        pRenderOffsetX = RenderOffsetX
        pRenderOffsetY = RenderOffsetY
        RenderOffsetX = X
        RenderOffsetY = Y
    End Sub

    ''' <summary>
    ''' Puts back the pair saved by the last StoreRenderOffset; calling it twice restores the same
    ''' values again.
    ''' </summary>
    Sub RestoreRenderOffset()
        RenderOffsetX = pRenderOffsetX
        RenderOffsetY = pRenderOffsetY
    End Sub

    ''' <summary>
    ''' Passes mSrc's line style to ApplyStyle, plus its marker when mSrc holds exactly one line
    ''' marker in the layout its type uses: a FUNC1 with one data-source child holding one marker
    ''' child, or a LINE with one marker child. Any other layout falls through to ApplyStyle with no
    ''' marker, which for LINE and FUNC1 targets deletes their marker children without adding a new
    ''' one.
    ''' </summary>
    Sub PasteStyle(ByVal mSrc As MfMake)
        With mSrc
            If .FigType = FigTypeConstants.FIG_FUNC1 Then
                If .ChildrenCount = 1 Then
                    If .Children(1).FigType = FigTypeConstants.FIG_DATASOURCE Then
                        With .Children(1)
                            If .ChildrenCount = 1 Then
                                If .Children(1).IsLineMarker Then
                                    ApplyStyle(mSrc, .Children(1))
                                    Exit Sub
                                End If
                            End If
                        End With
                    End If
                End If
            ElseIf .FigType = FigTypeConstants.FIG_LINE Then
                If .ChildrenCount = 1 Then
                    If .Children(1).IsLineMarker Then
                        ApplyStyle(mSrc, .Children(1))
                        Exit Sub
                    End If
                End If
            End If
        End With
        ApplyStyle(mSrc, Nothing)
    End Sub

    ''' <summary>
    ''' Structural equality rather than style: figure type, line-marker flag and, except for
    ''' FIG_FUNDAMENTAL figures, FundType must match. For groups, the child counts must also match,
    ''' and each pair of children at the same 1-based index must match recursively. Coordinates,
    ''' colours and captions are not compared.
    ''' </summary>
    Function IsSameContents(ByVal mSrc As MfMake) As Boolean
        Dim I As Integer
        With mSrc
            If FigType <> .FigType Then
                Return False
            Else
                If FigType <> FigTypeConstants.FIG_FUNDAMENTAL Then
                    If FundType <> .FundType Then
                        Return False
                    End If
                End If
            End If
            If IsLineMarker <> .IsLineMarker Then
                Return False
            End If
            If FigType = FigTypeConstants.FIG_GROUP Then
                If ChildrenCount() <> .ChildrenCount() Then
                    Return False
                Else
                    For I = 1 To ChildrenCount()
                        If Children(I).IsSameContents(.Children(I)) = False Then
                            Return False
                        End If
                    Next I
                End If
            End If
        End With
        Return True

    End Function

    ''' <summary>
    ''' Copies style from mSrc onto this figure, then onto each child paired by index with mSrc's
    ''' child, so mSrc needs at least as many children at every level. CalcPoints runs once, and
    ''' only if line style, pitch or width actually changed.
    ''' </summary>
    Sub PasteGroupStyle(ByVal mSrc As MfMake)
        With mSrc
            Dim bRecalc As Boolean
            Dim I As Integer
            ' FundType is copied only onto fundamental line markers, so the marker kind follows
            ' the source while every other figure keeps its own FundType.
            If IsLineMarker = True Then
                If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    FundType = .FundType
                End If
            End If
            If LineStyle <> .LineStyle Then
                LineStyle = .LineStyle
                bRecalc = True
            End If
            LineColor = .LineColor
            If LinePitch <> .LinePitch Then
                LinePitch = .LinePitch
                bRecalc = True
            End If
            If LineWidth <> .LineWidth Then
                LineWidth = .LineWidth
                bRecalc = True
            End If
            If bRecalc = True Then
                CalcPoints(False)
            End If
            FillStyle = .FillStyle
            FillColor = .FillColor
            FillPitch = .FillPitch
            FillWidth = .FillWidth
            BkColor = .BkColor
            BkMode = .BkMode
            GeometricPen = .GeometricPen
            GradationMode = .GradationMode
            ' The BG settings are taken only from a "bunpu" source; with any other source this
            ' figure keeps its own, even if it is itself "bunpu".
            If .FundType = "bunpu" Then
                BGMark = .BGMark
                BGMarkPos = .BGMarkPos
                BGStdWidth = .BGStdWidth
                BGStyle = .BGStyle
            End If
            If ChildrenCount() <> 0 Then
                For I = 1 To ChildrenCount()
                    Children(I).PasteGroupStyle(.Children(I))
                Next I
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies fill and background settings. Transparent and solid fills ignore the source pattern
    ''' values and reset to pitch 4, width 1 and no gradation, so a later switch to a patterned fill
    ''' starts from those values rather than leftovers.
    ''' </summary>
    Sub ApplyFillStyle(ByVal mSrc As MfMake)
        With mSrc
            FillStyle = .FillStyle
            ' A transparent source stores colour 0 instead of whatever fill colour it still
            ' carries.
            If .FillStyle = FillStyleConstants.FSTransparent Then
                FillColor = 0
            Else
                FillColor = .FillColor
            End If
            If (FillStyle = FillStyleConstants.FSTransparent) Or (FillStyle = FillStyleConstants.FSSolid) Then
                FillPitch = 4
                FillWidth = 1
                GradationMode = 0
            Else
                FillPitch = .FillPitch
                FillWidth = .FillWidth
                GradationMode = .GradationMode
            End If
            FillAlpha = .FillAlpha
            BkMode = .BkMode
            BkColor = .BkColor
        End With
    End Sub

    ''' <summary>
    ''' Applies line style from mSrcLineStyle and, if a marker source is given and visible, attaches
    ''' a copy of it as the single marker. Only LINE, CURVE, FUNC1 and FUNC2 targets change; other
    ''' types return untouched. CURVE and FUNC2 get line and fill settings only and return before
    ''' any marker handling.
    ''' </summary>
    Sub ApplyStyle(ByVal mSrcLineStyle As MfMake, ByVal mSrcMarkerStyle As MfMake)
        Dim bRecalc As Boolean
        If (FigType <> FigTypeConstants.FIG_LINE) And (FigType <> FigTypeConstants.FIG_CURVE) And _
            (FigType <> FigTypeConstants.FIG_FUNC1) And (FigType <> FigTypeConstants.FIG_FUNC2) Then
            Exit Sub
        End If

        With mSrcLineStyle
            If LineStyle <> .LineStyle Then
                bRecalc = True
            End If
            LineStyle = .LineStyle
            ' Invisible lines take black instead of the source colour, and below they also get the
            ' fixed pitch 2.
            If LineStyle = LineStyleConstants.Invisible Then
                LineColor = ColorTranslator.ToOle(Color.Black)
            Else
                LineColor = .LineColor
            End If
            LineWidth = .LineWidth
            ' For solid, inside-solid and invisible styles the pitch is pinned to 2 without
            ' triggering a recalc. Dashed styles take the source pitch and recalc if it differs.
            If (LineStyle = LineStyleConstants.Solid) Or (LineStyle = LineStyleConstants.InsideSolid) Or (LineStyle = LineStyleConstants.Invisible) Then
                LinePitch = 2
            Else
                If LinePitch <> .LinePitch Then
                    bRecalc = True
                End If
                LinePitch = .LinePitch
            End If
            If PitchMode <> .PitchMode Then
                bRecalc = True
            End If
            PitchMode = .PitchMode
        End With
        ' Fill is copied only between two closed figures; if either the source or the target is
        ' open, the target keeps its fill.
        If Closed And mSrcLineStyle.Closed Then
            ApplyFillStyle(mSrcLineStyle)
        End If
        ' Recalculation waits until every line setting is in place, so CalcPoints runs at most
        ' once per call.
        If bRecalc Then
            CalcPoints(False)
        End If

        If (FigType = FigTypeConstants.FIG_CURVE) Or (FigType = FigTypeConstants.FIG_FUNC2) Then
            Exit Sub
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
            ' All children of a LINE are deleted, so afterwards it holds at most the one marker
            ' inserted below.
            If ChildrenCount() Then
                DeleteChildren(False)
            End If
        Else
            ' For FUNC1, only the children of a data-source first child are cleared; if the first
            ' child is some other type, nothing is deleted.
            If ChildrenCount() Then
                If Children(1).FigType = FigTypeConstants.FIG_DATASOURCE Then
                    If Children(1).ChildrenCount() <> 0 Then
                        Children(1).DeleteChildren(False)
                    End If
                End If
            End If
        End If

        Dim mChange As MfMake = Nothing

        ' A null or invisible marker source leaves the figure with no markers after the deletions
        ' above.
        If mSrcMarkerStyle IsNot Nothing Then
            If Not mSrcMarkerStyle.Invisible Then
                Dim mInsertMarker As New MfMake
                ' The marker is copied into a new MfMake through CopyGroup, and that copy, not the
                ' source marker, is attached.
                mSrcMarkerStyle.CopyGroup(mInsertMarker)
                If FigType = FigTypeConstants.FIG_LINE Then
                    mChange = Me
                Else
                    If ChildrenCount() Then
                        If Children(1).FigType = FigTypeConstants.FIG_DATASOURCE Then
                            mChange = Children(1)
                        End If
                    End If
                End If
                ' mChange stays Nothing for a FUNC1 without a data-source first child, and in that
                ' case the copy is dropped.
                If mChange IsNot Nothing Then
                    AddGroupBefore(mInsertMarker, mChange)
                    mChange.Children.Add(mInsertMarker)
                    mInsertMarker.MfParent = mChange
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Simplifies a polyline by removing interior vertices one at a time, as long as the total path
    ''' length stays within vlimit percent of the original. Groups with an empty FundType pass the
    ''' call to each child, and other figure types return unchanged.
    ''' </summary>
    Sub Slim(ByVal vlimit As Single)
        Dim i, j As Integer
        Dim r, dxx, dyy, D, dtmp As Double
        Dim J0 As Integer
        Dim dm As Double
        If FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    m.Slim(vlimit)
                Next
            End If
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
        Else
            Exit Sub
        End If
        ' r is the original path length. Every candidate is measured against it rather than
        ' against the current length, so removals add up and the total change stays within vlimit
        ' percent.
        For i = 0 To dn - 2
            dxx = dx(i + 1) - dx(i)
            dyy = dy(i + 1) - dy(i)
            r += Math.Sqrt(dxx * dxx + dyy * dyy)
        Next
        ' Stops when only the two end points remain, or when no vertex can be removed within the
        ' limit.
        Do Until dn = 2
            dm = vlimit
            J0 = -1
            ' Indices 0 and dn-1 are never candidates, so the path keeps its start and end.
            For j = 1 To dn - 2
                D = 0
                For i = 0 To dn - 2
                    ' D is the length with vertex j removed. Segments not touching j are summed,
                    ' and the two that touch it (i = j-1 and i = j) are replaced by one shortcut
                    ' from j-1 to j+1, added at i = j. Example: for (0,0),(1,0),(2,0) and j = 1, D
                    ' = 2, which equals r.
                    If i > j Or i + 1 < j Then
                        dxx = dx(i + 1) - dx(i)
                        dyy = dy(i + 1) - dy(i)
                        D = D + Math.Sqrt(dxx * dxx + dyy * dyy)
                    ElseIf i = j Then
                        dxx = dx(i + 1) - dx(i - 1)
                        dyy = dy(i + 1) - dy(i - 1)
                        D = D + Math.Sqrt(dxx * dxx + dyy * dyy)
                    End If
                Next i
                ' Percentage change in length. An exact 0, from a collinear or duplicated point,
                ' is removed at once; otherwise the smallest change not above vlimit wins, with
                ' ties going to the later vertex.
                dtmp = 100 * Math.Abs(r - D) / r
                If dtmp = 0 Then
                    J0 = j
                    Exit For
                ElseIf dtmp <= dm Then
                    dm = dtmp
                    J0 = j
                End If
            Next j
            If J0 < 0 Then
                Exit Do
            Else
                ' Shifts the Singles after J0 down one place, at 4 bytes each. Example: dn = 5 and
                ' J0 = 2 give dn = 4 and move 8 bytes, so points 3 and 4 land at 2 and 3.
                dn -= 1
                RtlMoveMemorySS(dx(J0), dx(J0 + 1), 4 * (dn - J0))
                RtlMoveMemorySS(dy(J0), dy(J0 + 1), 4 * (dn - J0))
            End If
        Loop
        CalcPoints(False)
    End Sub

    ''' <summary>
    ''' True when Slim would find a polyline to work on: a LINE, or a group with an empty FundType
    ''' that contains one at any depth. It says nothing about whether any vertex would actually be
    ''' removed.
    ''' </summary>
    Function CanSlim() As Boolean
        If FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    If m.CanSlim() Then
                        Return True
                    End If
                Next
            End If
        ElseIf FigType = FigTypeConstants.FIG_LINE Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns the linked object's ID, or 0 (the Integer default) when there is no link; MfNextID
    ''' and MfPrevID follow the same rule.
    ''' </summary>
    Function MfParentID() As Integer
        If MfParent IsNot Nothing Then
            Return MfParent.ID
        End If
    End Function

    Function MfNextID() As Integer
        If MfNext IsNot Nothing Then
            Return MfNext.ID
        End If
    End Function

    Function MfPrevID() As Integer
        If MfPrev IsNot Nothing Then
            Return MfPrev.ID
        End If
    End Function

    ''' <summary>
    ''' Draws a red 1-pixel rectangle with both diagonals on a GDI device context, giving a
    ''' crossed-out box over the given area.
    ''' </summary>
    Sub DrawMissingBox(ByVal hdcTarget As Integer, ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nRight As Integer, ByVal nBottom As Integer)
        Dim hPen As Integer = CreatePen(PS_SOLID, 1, ColorTranslator.ToOle(Color.Red))
        Dim iOld As Integer = SelectObject(hdcTarget, hPen)
        MoveToEx(hdcTarget, nLeft, nTop, 0)
        LineTo(hdcTarget, nRight, nTop)
        LineTo(hdcTarget, nRight, nBottom)
        LineTo(hdcTarget, nLeft, nBottom)
        LineTo(hdcTarget, nLeft, nTop)
        LineTo(hdcTarget, nRight, nBottom)
        MoveToEx(hdcTarget, nRight, nTop, 0)
        LineTo(hdcTarget, nLeft, nBottom)
        ' The old pen is selected back before DeleteObject, because GDI does not delete a pen that
        ' is still selected into a device context.
        SelectObject(hdcTarget, iOld)
        DeleteObject(hPen)
    End Sub

    ''' <summary>
    ''' Sets the offset directly without saving the previous pair, so this call gives
    ''' RestoreRenderOffset nothing to restore.
    ''' </summary>
    Sub SetRenderOffset(ByVal xofs As Single, ByVal yofs As Single)
        RenderOffsetX = xofs
        RenderOffsetY = yofs
    End Sub

    ''' <summary>
    ''' Replaces tx with txr. On "draw" groups it works on CommentStr, split into lines on
    ''' "&lt;BR&gt;" and fields on "|" so that no replacement spans a separator; on other figures it
    ''' works on Caption. bEval replaces the whole text, or every field, with txr; bCheckStrict
    ''' matches case-sensitively; otherwise matching ignores case.
    ''' </summary>
    Sub ReplaceCaption(ByVal tx As String, ByVal txr As String, ByVal bCheckStrict As Boolean, ByVal bEval As Boolean)
        If (FigType = FigTypeConstants.FIG_GROUP) AndAlso FundType = "draw" Then
            ' Double quotes in either string are passed through DbqEncode before matching against
            ' CommentStr.
            If InStr(tx, ChrW(34)) Then tx = DbqEncode(tx)
            If InStr(txr, ChrW(34)) Then txr = DbqEncode(txr)

            ' If tx or txr contains "|", a "draw" group is left unchanged, and its Caption is not
            ' touched either.
            If InStr(tx, "|") = 0 AndAlso InStr(txr, "|") = 0 Then
                Dim ln() As String = Split(CommentStr, "<BR>")
                Dim i, j As Integer
                For i = 0 To UBound(ln)
                    Dim ln2() As String = Split(ln(i), "|")
                    For j = 0 To UBound(ln2)
                        ' Example: CommentStr "a|b<BR>c" with bEval set and txr "x" becomes
                        ' "x|x<BR>x".
                        If bEval Then
                            ln2(j) = txr
                        ElseIf bCheckStrict Then
                            ln2(j) = Replace(ln2(j), tx, txr)
                        Else
                            ln2(j) = Replace(ln2(j), tx, txr, , , CompareMethod.Text)
                        End If
                    Next j
                    ln(i) = Join(ln2, "|")
                Next i
                CommentStr = Join(ln, "<BR>")
                Exit Sub
            End If
        Else
            If bEval Then
                Caption = txr
            ElseIf bCheckStrict Then
                Caption = Replace(Caption, tx, txr)
            Else
                Caption = Replace(Caption, tx, txr, , , CompareMethod.Text)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Multiplies ArrowLength by k on figures with a positive ArrowStyle. It recurses only into
    ''' groups whose FundType is empty; other groups and their children are skipped.
    ''' </summary>
    Sub ArrowResize(ByVal k As Single)
        If FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    m.ArrowResize(k)
                Next
            End If
        ElseIf ArrowStyle > 0 Then
            ArrowLength = ArrowLength * k
        End If
    End Sub

    ''' <summary>
    ''' Scales axis settings by kx and ky. Groups with an empty FundType pass the call down, "axis"
    ''' groups rewrite GAXData and GAYData, and other figures are unchanged.
    ''' </summary>
    Sub AxisResize(ByVal kx As Single, ByVal ky As Single)
        If FigType = FigTypeConstants.FIG_GROUP Then
            If FundType = "" Then
                For Each m As MfMake In Children
                    m.AxisResize(kx, ky)
                Next
            ElseIf FundType = "axis" Then
                Dim strX As String
                Dim strY As String

                ' Negative rotations are brought up by adding 360. At exactly 90 or 270 the X and
                ' Y data swap roles, so kx scales GAYData and ky scales GAXData. A value of 360 or
                ' more, such as 450, is not reduced and takes the unswapped path.
                Dim t As Single = FontEscapement
                While t < 0
                    t = t + 360
                End While
                Select Case t
                    Case 90, 270
                        strX = GAYData
                        strY = GAXData
                    Case Else
                        strX = GAXData
                        strY = GAYData
                End Select

                ' Eight fields are read from each string in order. The third, fifth and seventh
                ' are evaluated and multiplied by the factor, and the rest stay as text. Example:
                ' with kx = 2, a third field that evaluates to 10 is written back as 20.
                Dim minx As String = GetParam(strX)
                Dim miny As String = GetParam(strX)
                Dim minxx As String = Eval(GetParam(strX)).Real * kx
                Dim minxv As String = GetParam(strX)
                Dim maxxx As String = Eval(GetParam(strX)).Real * kx
                Dim maxxv As String = GetParam(strX)
                Dim tickx As String = Eval(GetParam(strX)).Real * kx
                Dim tickv As String = GetParam(strX)

                Dim miny2 As String = GetParam(strY)
                Dim maxy As String = GetParam(strY)
                Dim minyy As String = Eval(GetParam(strY)).Real * ky
                Dim minyv As String = GetParam(strY)
                Dim maxyy As String = Eval(GetParam(strY)).Real * ky
                Dim maxyv As String = GetParam(strY)
                Dim ticky As String = Eval(GetParam(strY)).Real * ky
                Dim tickyv As String = GetParam(strY)

                ' The fields are joined back with "|" in the same order and stored under the same
                ' swap used when reading.
                strX = minx & "|" & miny & "|" & minxx & "|" & minxv & "|" & maxxx & "|" & maxxv & "|" & tickx & "|" & tickv
                strY = miny2 & "|" & maxy & "|" & minyy & "|" & minyv & "|" & maxyy & "|" & maxyv & "|" & ticky & "|" & tickyv

                Select Case t
                    Case 90, 270
                        GAYData = strX
                        GAXData = strY
                    Case Else
                        GAXData = strX
                        GAYData = strY

                End Select

            End If

        End If

    End Sub

    ''' <summary>
    ''' Shifts the colour property named ColorPropName on every leaf figure, reached through all
    ''' groups regardless of FundType, by kRed, kGreen and kBlue. The property is read and written
    ''' by name with CallByName, so every leaf must expose it as a readable and writable Integer
    ''' colour.
    ''' </summary>
    Sub GroupColorEcho(ByVal ColorPropName As String, ByVal kRed As Single, ByVal kGreen As Single, ByVal kBlue As Single)
        If FigType = FigTypeConstants.FIG_GROUP Then
            If ChildrenCount() Then
                For Each m As MfMake In Children
                    m.GroupColorEcho(ColorPropName, kRed, kGreen, kBlue)
                Next
            End If
        Else
            Dim vx(3) As Byte
            Dim vy As Integer
            vy = CallByName(Me, ColorPropName, CallType.Get)
            ' Copies the colour's 4 bytes into vx; in an RGB colour value, byte 0 is red, 1 is
            ' green and 2 is blue.
            RtlMoveMemoryBI(vx(0), vy, 4)
            ' Each channel is recomputed the same way and clamped, so an out-of-range offset
            ' saturates at 0 or 255 instead of spilling into another channel.
            kRed = ((BIN100 * vx(0) / 255) + kRed) * 2.55
            If kRed < 0 Then
                kRed = 0
            ElseIf kRed > 255 Then
                kRed = 255
            End If
            kGreen = ((BIN100 * vx(1) / 255) + kGreen) * 2.55
            If kGreen < 0 Then
                kGreen = 0
            ElseIf kGreen > 255 Then
                kGreen = 255
            End If
            kBlue = ((BIN100 * vx(2) / 255) + kBlue) * 2.55
            If kBlue < 0 Then
                kBlue = 0
            ElseIf kBlue > 255 Then
                kBlue = 255
            End If
            CallByName(Me, ColorPropName, CallType.Let, RGB(kRed, kGreen, kBlue))
        End If

    End Sub

    ''' <summary>
    ''' Copies FillColor into LineColor on every leaf, recursing into all groups regardless of
    ''' FundType.
    ''' </summary>
    Sub GroupLineColorFromFill()
        If FigType = FigTypeConstants.FIG_GROUP Then
            If ChildrenCount() Then
                For Each m As MfMake In Children
                    m.GroupLineColorFromFill()
                Next
            End If
        Else
            LineColor = FillColor
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the vertex nearest (X, Y) whose squared distance is below 0.001, which
    ''' is within about 0.0316 units, or -1 if there is none. On equal distances the earlier vertex
    ''' is kept.
    ''' </summary>
    Function AdjacentPoint(ByVal X As Single, ByVal Y As Single) As Integer
        Const CAPTURE_POINT_RANGE As Double = 0.001
        Dim i As Integer
        Dim r2min As Double = CAPTURE_POINT_RANGE
        Dim iSel As Integer = -1
        Dim ddx, ddy, r2 As Double
        For i = 0 To dn - 1
            ddx = dx(i) - X
            ddy = dy(i) - Y
            r2 = ddx * ddx + ddy * ddy
            If r2 < r2min Then
                r2min = r2
                iSel = i
            End If
        Next i
        Return iSel
    End Function

    ''' <summary>
    ''' Looks for another vertex lying on vertex iPoint, skipping iPoint and its direct neighbours,
    ''' with the same threshold and -1 result as AdjacentPoint. Example: dn = 5 and iPoint = 0 test
    ''' vertices 2, 3 and 4, so a closing point 4 equal to point 0 returns 4.
    ''' </summary>
    Function AdjacentPoint2(ByVal iPoint As Integer) As Integer
        Const CAPTURE_POINT_RANGE As Double = 0.001
        Dim i As Integer
        Dim r2min As Double = CAPTURE_POINT_RANGE
        Dim iSel As Integer = -1
        Dim ddx, ddy, r2 As Double
        For i = 0 To dn - 1
            If Math.Abs(i - iPoint) > 1 Then
                ddx = dx(i) - dx(iPoint)
                ddy = dy(i) - dy(iPoint)
                r2 = ddx * ddx + ddy * ddy
                If r2 < r2min Then
                    r2min = r2
                    iSel = i
                End If
            End If
        Next i
        Return iSel
    End Function

    ''' <summary>
    ''' Finds where two polylines cross and steps through the hits. Passing the last returned point
    ''' in posx and posy yields the next hit, wrapping round to the first; a point not in the list
    ''' yields the first. Returns False, with posx and posy unchanged, when either figure is not a
    ''' LINE or there is no crossing.
    ''' </summary>
    Function Intersect(ByVal mRef As MfMake, ByRef posx As Single, ByRef posy As Single) As Boolean
        If FigType = FigTypeConstants.FIG_LINE AndAlso mRef.FigType = FigTypeConstants.FIG_LINE Then
            Dim px(100) As Single, py(100) As Single, px2(100) As Single, py2(100) As Single
            Dim jx, i, j As Integer
            IntersectSub(mRef, px, py, jx)
            If jx Then
                ' Only consecutive duplicates are merged, so a repeated point that is not adjacent
                ' in the list stays. Example: hits A, A, B become A, B.
                px2(0) = px(0)
                py2(0) = py(0)
                j = 0
                For i = 1 To jx - 1
                    If px(i) <> px2(j) OrElse py(i) <> py2(j) Then
                        j += 1
                        px2(j) = px(i)
                        py2(j) = py(i)
                    End If
                Next i
                j += 1

                jx = 0
                For i = 0 To j - 1
                    If px2(i) = posx AndAlso py2(i) = posy Then
                        ' Example: with unique hits A, B, C and posx/posy at C, the index is (2 +
                        ' 1) Mod 3 = 0, so A comes back.
                        jx = (i + 1) Mod j
                        Exit For
                    End If
                Next i

                posx = px2(jx)
                posy = py2(jx)

                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Appends to posx/posy each crossing between a segment of mRef and a segment of this figure,
    ''' advancing k and skipping zero-length segments. A crossing at a shared vertex of this figure
    ''' is found by both segments that meet there, so it can appear twice in a row.
    ''' </summary>
    Private Sub IntersectSub(ByVal mRef As MfMake, ByRef posx() As Single, ByRef posy() As Single, ByRef k As Integer)
        Dim r0x, r0y, r1x, r1y As Single
        Dim r2x, r2y, r3x, r3y As Single
        Dim dptx, dpty As Single
        Dim a1, b1, a2, b2 As Double
        Dim i, j, cn As Integer

        Dim m As MfMake = mRef
        cn = m.DataCount()
        For i = 0 To cn - 2
            ' m(i) is used as the x coordinate paired with m.dy(i).
            r0x = m(i)
            r0y = m.dy(i)
            r1x = m(i + 1)
            r1y = m.dy(i + 1)
            If (r0x <> r1x) OrElse (r0y <> r1y) Then
                For j = 0 To dn - 2
                    r2x = dx(j)
                    r2y = dy(j)
                    r3x = dx(j + 1)
                    r3y = dy(j + 1)
                    If (r2x <> r3x) OrElse (r2y <> r3y) Then
                        ' Vertical segments are handled separately so a slope is never computed
                        ' from a zero x difference. When both segments are vertical, nothing is
                        ' recorded.
                        If r0x = r1x Then
                            ' The product of the two signed differences is at most 0 exactly when
                            ' the value lies between them, endpoints included; the same test
                            ' bounds every candidate point.
                            If (r2x <> r3x) AndAlso (((r2x - r0x) * (r3x - r0x)) <= 0) Then
                                a2 = (r3y - r2y) / (r3x - r2x)
                                b2 = r2y - a2 * r2x
                                dpty = b2 + a2 * r0x
                                If ((r2y - dpty) * (r3y - dpty) <= 0) Then
                                    If ((r0y - dpty) * (r1y - dpty) <= 0) Then
                                        posx(k) = r0x
                                        posy(k) = dpty
                                        k += 1
                                        If k > BIN100 Then
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf r2x = r3x Then
                            If (r0x <> r1x) AndAlso (((r0x - r2x) * (r1x - r2x)) <= 0) Then
                                a1 = (r1y - r0y) / (r1x - r0x)
                                b1 = r0y - a1 * r0x
                                dpty = b1 + a1 * r2x
                                If ((r0y - dpty) * (r1y - dpty) <= 0) Then
                                    If ((r2y - dpty) * (r3y - dpty) <= 0) Then
                                        posx(k) = r2x
                                        posy(k) = dpty
                                        k += 1
                                        If k > BIN100 Then
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Both segments are written as y = a*x + b. Equal slopes, meaning
                            ' parallel or overlapping segments, give no point; otherwise x = (b1 -
                            ' b2)/(a2 - a1). Example: y = x and y = -x + 2 meet at x = 1, y = 1.
                            a1 = (r1y - r0y) / (r1x - r0x)
                            b1 = r0y - a1 * r0x
                            a2 = (r3y - r2y) / (r3x - r2x)
                            b2 = r2y - a2 * r2x
                            If a1 <> a2 Then
                                dptx = -(b2 - b1) / (a2 - a1)
                                dpty = b2 - a2 * (b2 - b1) / (a2 - a1)
                                If ((r0x - dptx) * (r1x - dptx) <= 0) Then
                                    If ((r0y - dpty) * (r1y - dpty) <= 0) Then
                                        If ((r2x - dptx) * (r3x - dptx) <= 0) Then
                                            If ((r2y - dpty) * (r3y - dpty) <= 0) Then
                                                posx(k) = dptx
                                                posy(k) = dpty
                                                k += 1
                                                ' This leaves the whole scan, not just the current
                                                ' segment, so crossings after the limit are not
                                                ' reported.
                                                If k > BIN100 Then
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next j
            End If
        Next i
    End Sub

    ''' <summary>
    ''' True when (px, py) lies on the segment within TOL. The cross product of the segment and
    ''' point vectors must be near 0, and the point must fall inside the bounding box widened by
    ''' TOL. The cross product grows with segment length, so the effective distance tolerance is TOL
    ''' divided by that length.
    ''' </summary>
    Private Function IsPointOnSegment(ByVal px As Single, ByVal py As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As Boolean
        Const TOL As Double = 0.0001
        Dim xmin As Double = If(x1 < x2, x1, x2)
        Dim xmax As Double = If(x1 > x2, x1, x2)
        Dim ymin As Double = If(y1 < y2, y1, y2)
        Dim ymax As Double = If(y1 > y2, y1, y2)

        Dim ax As Double = x2 - x1
        Dim ay As Double = y2 - y1
        Dim bx As Double = px - x1
        Dim by As Double = py - y1
        If Math.Abs(ax * by - ay * bx) <= TOL Then
            If px >= xmin - TOL AndAlso px <= xmax + TOL AndAlso py >= ymin - TOL AndAlso py <= ymax + TOL Then Return True
        End If
    End Function

    ''' <summary>
    ''' Point-in-polygon test for a LINE treated as closed. Returns 2 on an edge, 1 inside, and 0
    ''' outside or for any other figure type.
    ''' </summary>
    Function PointInside(ByVal X As Single, ByVal Y As Single) As Integer
        If FigType <> FigTypeConstants.FIG_LINE Then Return 0
        Dim n As Integer = dn
        Dim i, j As Integer
        Dim xi, yi, xj, yj As Single
        Dim c As Boolean
        ' A repeated closing vertex is dropped so the wrap-around edge from the last point to the
        ' first is not counted twice.
        If dx(0) = dx(dn - 1) AndAlso dy(0) = dy(dn - 1) Then n -= 1

        For i = 0 To n - 1
            j = (i + 1) Mod n
            xi = dx(i)
            yi = dy(i)
            xj = dx(j)
            yj = dy(j)
            If IsPointOnSegment(X, Y, xi, yi, xj, yj) Then Return 2
            ' Even-odd ray cast toward +x: an edge counts when it straddles Y and crosses at or to
            ' the right of X. The straddle test runs first through AndAlso, so the division by yj
            ' - yi only happens when the two differ.
            If (yi > Y) <> (yj > Y) AndAlso (xi + (Y - yi) * (xj - xi) / (yj - yi) > X - 0.000000001) Then c = Not c
        Next i
        If c Then Return 1
    End Function

    ''' <summary>
    ''' Drops vertices lying strictly inside mRef (PointInside = 1), keeping those on its edge or
    ''' outside in their original order. Nothing changes unless at least one vertex is dropped.
    ''' </summary>
    Sub RemoveInsideOf(ByVal mRef As MfMake)
        Dim jx(dn - 1) As Single
        Dim jy(dn - 1) As Single
        Dim m As MfMake
        Dim onclose As Boolean
        Dim i, j As Integer

        onclose = (dx(0) = dx(dn - 1) AndAlso dy(0) = dy(dn - 1))

        m = mRef
        For i = 0 To dn - 1
            If m.PointInside(dx(i), dy(i)) <> 1 Then
                jx(j) = dx(i)
                jy(j) = dy(i)
                j += 1
            End If
        Next i
        m = Nothing

        If j < dn Then
            ' A closed polyline that lost its closing vertex gets its first kept point appended
            ' again. jx and jy hold dn items and j < dn here, so there is room. Example: for a
            ' closed 5-point line whose equal points 0 and 4 are inside, points 1, 2 and 3 are
            ' kept and 1 is appended, giving dn = 4.
            If onclose AndAlso j > 0 Then
                If (jx(0) <> jx(j - 1)) OrElse (jy(0) <> jy(j - 1)) Then
                    jx(j) = jx(0)
                    jy(j) = jy(0)
                    j += 1
                End If
            End If
            For i = 0 To j - 1
                dx(i) = jx(i)
                dy(i) = jy(i)
            Next i
            ' If every vertex was inside, dn becomes 0.
            dn = j
            CalcPoints(False)
        End If
    End Sub

    ''' <summary>
    ''' True when the two segments have the same end points in either direction, compared exactly.
    ''' </summary>
    Private Function IsSegmentSame(ByVal px As Single, ByVal py As Single, ByVal qx As Single, ByVal qy As Single, _
                                   ByVal ax As Single, ByVal ay As Single, ByVal bx As Single, ByVal by As Single) As Boolean
        If (ax = px AndAlso ay = py AndAlso bx = qx AndAlso by = qy) Then Return True
        If (ax = qx AndAlso ay = qy AndAlso bx = px AndAlso by = py) Then Return True
    End Function

    ''' <summary>
    ''' Inserts into this polyline each point where a segment of mRef crosses it, using the same
    ''' tests as IntersectSub. Segments identical to the current mRef segment are skipped, and
    ''' CalcPoints runs only if points were added.
    ''' </summary>
    Sub AddIntersectionWith(ByVal mRef As MfMake)
        Dim r0x, r0y, r1x, r1y As Single
        Dim r2x, r2y, r3x, r3y As Single
        Dim dptx, dpty As Single
        Dim a1, b1, a2, b2 As Double
        Dim i, j, cn, nd As Integer
        ' nn is the point count before any insertion; the final comparison with it decides whether
        ' to recalc.
        Dim nn As Integer = dn

        Dim m As MfMake = mRef
        cn = m.DataCount()
        For i = 0 To cn - 2
            r0x = m(i)
            r0y = m.dy(i)
            r1x = m(i + 1)
            r1y = m.dy(i + 1)
            If (r0x <> r1x) OrElse (r0y <> r1y) Then
                j = 0
                Do While j <= dn - 2
                    ' nd records dn before this segment is tested, so the step below can tell
                    ' whether InsertData added a point.
                    nd = dn
                    r2x = dx(j)
                    r2y = dy(j)
                    r3x = dx(j + 1)
                    r3y = dy(j + 1)
                    If (r2x <> r3x) OrElse (r2y <> r3y) Then
                        If Not IsSegmentSame(r0x, r0y, r1x, r1y, r2x, r2y, r3x, r3y) Then
                            If r0x = r1x Then
                                If (r2x <> r3x) AndAlso (((r2x - r0x) * (r3x - r0x)) <= 0) Then
                                    a2 = (r3y - r2y) / (r3x - r2x)
                                    b2 = r2y - a2 * r2x
                                    dpty = b2 + a2 * r0x

                                    If ((r2y - dpty) * (r3y - dpty) <= 0) Then
                                        If ((r0y - dpty) * (r1y - dpty) <= 0) Then
                                            ' Each hit is inserted between j and j+1; the
                                            ' segment starting at an inserted point is stepped
                                            ' over.
                                            InsertData(j + 1, r0x, dpty)
                                        End If
                                    End If
                                End If
                            ElseIf r2x = r3x Then
                                If (r0x <> r1x) AndAlso (((r0x - r2x) * (r1x - r2x)) <= 0) Then
                                    a1 = (r1y - r0y) / (r1x - r0x)
                                    b1 = r0y - a1 * r0x
                                    dpty = b1 + a1 * r2x

                                    If ((r0y - dpty) * (r1y - dpty) <= 0) Then
                                        If ((r2y - dpty) * (r3y - dpty) <= 0) Then
                                            InsertData(j + 1, r2x, dpty)
                                        End If
                                    End If
                                End If
                            Else
                                a1 = (r1y - r0y) / (r1x - r0x)
                                b1 = r0y - a1 * r0x
                                a2 = (r3y - r2y) / (r3x - r2x)
                                b2 = r2y - a2 * r2x
                                If a1 <> a2 Then
                                    dptx = -(b2 - b1) / (a2 - a1)
                                    dpty = b2 - a2 * (b2 - b1) / (a2 - a1)
                                    If ((r0x - dptx) * (r1x - dptx) <= 0) Then
                                        If ((r0y - dpty) * (r1y - dpty) <= 0) Then
                                            If ((r2x - dptx) * (r3x - dptx) <= 0) Then
                                                If ((r2y - dpty) * (r3y - dpty) <= 0) Then
                                                    InsertData(j + 1, dptx, dpty)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The step is 1 normally and 2 after an insertion, so at most one point is
                    ' inserted for each pair of segments. Both split pieces are still tested
                    ' against later segments of mRef.
                    j += 1 + dn - nd
                Loop
            End If
        Next i
        If dn > nn Then CalcPoints(False)
    End Sub

End Class
