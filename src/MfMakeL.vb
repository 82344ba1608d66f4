' Converts point lists into the class's point buffers and edits cubic Bézier control-point arrays.
' SetLine appends a polyline to zpx/zpy/zpp, either copied as-is or resampled at a fixed pitch for
' dotted styles. ClosePoint appends a closing point. Bezier evaluates one cubic segment; the bound
' tests and AddBezierPointY build on it, and AddBezierPointY rewrites dx/dy in place and then
' calls CalcPoints. Every buffer grows by ReDim Preserve when its count reaches a block-size
' multiple, so each count (zn, dn, zdn) must stay in step with its arrays.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Partial Friend Class MfMake


    ''' <summary>
    ''' Appends dn points from dx/dy to zpx/zpy/zpp and advances zn. It copies the points directly
    ''' for solid or invisible styles. For dotted styles it emits vertices and evenly spaced samples
    ''' instead.
    ''' </summary>
    Private Sub SetLine(ByRef dx() As Single, ByRef dy() As Single, ByVal dn As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim d As Double
        Dim dd As Double
        Dim dl As Double
        Dim a As Double
        Dim Len_Renamed As Double
        Dim CouldBeOn As Boolean
        Dim uw As Boolean
        Dim pdt() As Double
        Dim pdv() As Double
        Dim pdw() As Double

        Dim ip As Integer
        Dim lsave As Integer

        ' Styles at or above BIN100 always resample. Other non-solid styles resample only when
        ' pubSWDottedLine is set.
        Select Case LineStyle
            Case Is >= BIN100
                GoTo DOTTED
            Case MetafileComposer.modMain.LineStyleConstants.Solid, MetafileComposer.modMain.LineStyleConstants.Invisible, MetafileComposer.modMain.LineStyleConstants.InsideSolid
            Case Else
                If pubSWDottedLine Then GoTo DOTTED
        End Select
        j = zn + dn
        ' Rounds the needed total down to a BIN100 multiple before adding BIN99, which keeps the
        ' array size on the same block boundaries that the zn Mod BIN100 growth checks expect.
        If j Mod BIN100 > 0 Then j = BIN100 * (j \ BIN100)
        ReDim Preserve zpx(j + BIN99)
        ReDim Preserve zpy(j + BIN99)
        ReDim Preserve zpp(j + BIN99)
        ' In the direct copy, FIG_LINE figures mark every point with zpp = 1, and all other
        ' figures use 0.
        If FigType = MetafileComposer.modMain.FigTypeConstants.FIG_LINE Then
            For i = 0 To dn - 1
                zpx(zn) = dx(i)
                zpy(zn) = dy(i)
                zpp(zn) = 1
                zn = zn + 1
            Next i
        Else
            For i = 0 To dn - 1
                zpx(zn) = dx(i)
                zpy(zn) = dy(i)
                zpp(zn) = 0
                zn = zn + 1
            Next i
        End If
        Exit Sub
DOTTED:
        ReDim pdt(dn)
        ReDim pdv(dn)
        ReDim pdw(dn)

        PointMode = MetafileComposer.modMain.InterpolateConstants.INTP_BYDISTANCE
        'ピッチ  自動になっていれば 1   2003/09/29

        Len_Renamed = LineWidth * LinePitch
        If Len_Renamed = 0 Then Len_Renamed = 1

        DistanceStr = CStr(Len_Renamed)


        For i = 1 To dn - 1 ' obtain length
            d = dx(i) - dx(i - 1)
            dd = dy(i) - dy(i - 1)
            dl = System.Math.Sqrt(d * d + dd * dd)
            ' pdt holds the running length from point 0. Outside the plain line path, a zero-length
            ' segment leaves its entry at 0, which the loop at ccc3 reads as the start of a new run.
            If dl = 0 And Not (FigType = MetafileComposer.modMain.FigTypeConstants.FIG_LINE And PitchMode = 0) Then GoTo ccc1
            pdt(i) = pdt(i - 1) + dl
ccc1:
        Next i
        ' If more than a million samples would be needed, the user is warned and the figure is
        ' redrawn as a solid line.
        If pdt(dn - 1) / Len_Renamed > 1000000 Then
            GMsgBox("点線で描くには長すぎるオブジェクトを実線にしました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            LineStyle = MetafileComposer.modMain.LineStyleConstants.Solid
            ' Re-enters with LineStyle now Solid, so the points are appended by the plain copy
            ' path.
            SetLine(dx, dy, dn)
            Exit Sub
        End If
        a = 0


        ip = 0
        ' Plain lines with PitchMode 0 keep their corners and add samples every Len_Renamed along
        ' the path. Example: (0,0),(10,0),(10,10) with spacing 4 gives pdt 0,10,20 and emits
        ' (0,0),(4,0),(8,0),(10,0),(10,6),(10,10); the sample at 12, which is (12,0) before the
        ' turn, is dropped as within half a pitch of the corner.
        If FigType = MetafileComposer.modMain.FigTypeConstants.FIG_LINE And PitchMode = 0 Then
            CouldBeOn = False
            lsave = -1

            i = 0
ccc2:
            Do While (i < dn)
                ' Because pdt(0) is 0 and a never goes below 0, the search always stops at i ≥ 1,
                ' so j below is a valid index.
                If pdt(i) > a Then Exit Do
                i = i + 1
            Loop

            If i < dn Then ' find a point (except for tail point)
                j = i - 1 ' corresponding point in the original
                uw = False
                If (j <> lsave) Then ' if this point isn't memorized yet...
                    ' Head and tail vertices are always kept. An inner vertex is kept when the
                    ' cross products of its incoming and outgoing segments differ, that is, where
                    ' the direction changes.
                    If j = 0 Or j = dn - 1 Then uw = True ' every head or tail point will be used
                    If j > 0 And dn > 2 Then
                        If (dy(j + 1) - dy(j)) * (dx(j) - dx(j - 1)) <> (dy(j) - dy(j - 1)) * (dx(j + 1) - dx(j)) Then
                            uw = True
                        End If
                    End If
                    If uw Then ' use this point, if requested
                        If zn Mod BIN100 = 0 Then
                            ReDim Preserve zpx(zn + BIN99)
                            ReDim Preserve zpy(zn + BIN99)
                            ReDim Preserve zpp(zn + BIN99)
                        End If
                        zpx(zn) = dx(j)
                        zpy(zn) = dy(j)
                        zn = zn + 1
                    End If
                    lsave = j
                End If
                ' Segments already visited always get the sample. Right after a kept vertex, a
                ' sample is added only if it lies more than half a pitch past that vertex, so that
                ' dots do not crowd the corner.
                If uw = False Or (a - pdt(j)) > Len_Renamed * 0.5 Then
                    If zn Mod BIN100 = 0 Then
                        ReDim Preserve zpx(zn + BIN99)
                        ReDim Preserve zpy(zn + BIN99)
                        ReDim Preserve zpp(zn + BIN99)
                    End If
                    ' Linear interpolation at distance a between vertices j and i. The weights are
                    ' the remaining and covered parts of the segment, divided by its length.
                    zpx(zn) = ((pdt(i) - a) * dx(j) + (a - pdt(j)) * dx(i)) / (pdt(i) - pdt(j))
                    zpy(zn) = ((pdt(i) - a) * dy(j) + (a - pdt(j)) * dy(i)) / (pdt(i) - pdt(j))
                    zn = zn + 1
                End If
                a = a + Len_Renamed
                GoTo ccc2
            End If
            ' Adds the true end point when the last sample fell short of it.
            If zn > 0 Then
                If zpx(zn - 1) <> dx(dn - 1) Or zpy(zn - 1) <> dy(dn - 1) Then
                    If zn Mod BIN100 = 0 Then
                        ReDim Preserve zpx(zn + BIN99)
                        ReDim Preserve zpy(zn + BIN99)
                        ReDim Preserve zpp(zn + BIN99)
                    End If
                    zpx(zn) = dx(dn - 1)
                    zpy(zn) = dy(dn - 1)
                    zn = zn + 1
                End If
            End If
        Else
            ' Other figures, or PitchMode other than 0, are sampled purely by distance, with zpp
            ' set to 0. The distance restarts wherever a zero-length segment left pdt at 0.
            i = 0
ccc3:
            Do
                If pdt(i) > a Then Exit Do
                i = i + 1
                If i >= dn Then Exit Do
                ' At a zero-length break, the point is emitted once if it differs from the last
                ' output point, then emitted again unconditionally. Sampling then restarts with a
                ' = 0 from the next index.
                If pdt(i) = 0 Then
                    If zn = 0 OrElse (zpx(zn - 1) <> dx(i) Or zpy(zn - 1) <> dy(i)) Then
                        If zn Mod BIN100 = 0 Then
                            ReDim Preserve zpx(zn + BIN99)
                            ReDim Preserve zpy(zn + BIN99)
                            ReDim Preserve zpp(zn + BIN99)
                        End If
                        zpx(zn) = dx(i)
                        zpy(zn) = dy(i)
                        zn = zn + 1
                    End If
                    If zn Mod BIN100 = 0 Then
                        ReDim Preserve zpx(zn + BIN99)
                        ReDim Preserve zpy(zn + BIN99)
                        ReDim Preserve zpp(zn + BIN99)
                    End If
                    zpx(zn) = dx(i)
                    zpy(zn) = dy(i)
                    zn = zn + 1
                    i = i + 1
                    a = 0
                End If
            Loop
            If i < dn Then ' find a point (except for tail point)
                j = i - 1 ' corresponding point in the original
                If zn Mod BIN100 = 0 Then
                    ReDim Preserve zpx(zn + BIN99)
                    ReDim Preserve zpy(zn + BIN99)
                    ReDim Preserve zpp(zn + BIN99)
                End If
                ' Same interpolation as the plain line path. At a = 0 it yields vertex j itself,
                ' so each run begins with its first point.
                zpx(zn) = ((pdt(i) - a) * dx(j) + (a - pdt(j)) * dx(i)) / (pdt(i) - pdt(j))
                zpy(zn) = ((pdt(i) - a) * dy(j) + (a - pdt(j)) * dy(i)) / (pdt(i) - pdt(j))
                zpp(zn) = 0
                zn = zn + 1
                a = a + Len_Renamed
                GoTo ccc3
            End If
            ' Closes the run on the last input point unless the final sample already landed there.
            If zpx(zn - 1) <> dx(dn - 1) Or zpy(zn - 1) <> dy(dn - 1) Then
                If zn Mod BIN100 = 0 Then
                    ReDim Preserve zpx(zn + BIN99)
                    ReDim Preserve zpy(zn + BIN99)
                    ReDim Preserve zpp(zn + BIN99)
                End If
                zpx(zn) = dx(dn - 1)
                zpy(zn) = dy(dn - 1)
                zpp(zn) = 0
                zn = zn + 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends (zdxc, zdyc) unless the last point already lies within 0.001 of it on both axes, so
    ''' a closed figure never gets a near-duplicate end point. zdn must be at least 1.
    ''' </summary>
    Private Sub ClosePoint(ByRef zdx() As Single, ByRef zdy() As Single, ByRef zdn As Integer, ByRef zdxc As Single, ByRef zdyc As Single)
        If Math.Abs(zdx(zdn - 1) - zdxc) > 0.001 Or System.Math.Abs(zdy(zdn - 1) - zdyc) > 0.001 Then
            If zdn Mod BIN100 = 0 Then
                ReDim Preserve zdx(zdn + BIN99)
                ReDim Preserve zdy(zdn + BIN99)
            End If
            zdx(zdn) = zdxc
            zdy(zdn) = zdyc
            zdn = zdn + 1
        End If

    End Sub

    ''' <summary>
    ''' Evaluates the cubic Bézier with control points dv(nIndex) to dv(nIndex+3) at t, using
    ''' Bernstein weights: (1-t)^3 for the start point, 3t(1-t)^2 and 3t^2(1-t) for the control
    ''' points, and t^3 for the end point. At t = 0.5 the weights are 0.125, 0.375, 0.375 and 0.125.
    ''' </summary>
    Private Function Bezier(ByRef dv() As Single, ByVal nIndex As Integer, ByVal t As Single) As Single
        Dim TT As Single
        Dim t2 As Single
        Dim t3 As Single
        Dim B1 As Single
        Dim B2 As Single
        Dim B3 As Single
        Dim B4 As Single

        TT = 1 - t
        t2 = t * t
        t3 = TT * TT
        B1 = t2 * t
        B2 = 3 * t2 * TT
        B3 = 3 * t * t3
        B4 = TT * t3
        Bezier = dv(nIndex) * B4 + dv(nIndex + 1) * B3 + dv(nIndex + 2) * B2 + dv(nIndex + 3) * B1

    End Function

    ''' <summary>
    ''' Reports whether the segment at nIndex of the class dy array stays at or above Y. It samples
    ''' t in steps of 0.01, so only those sample points are checked, and it returns False at the
    ''' first one below Y.
    ''' </summary>
    Public Function BezierIsGEY(ByVal nIndex As Integer, ByVal Y As Single) As Boolean
        Dim t As Single

        t = 0
        Do While t <= 1
            If Bezier(dy, nIndex, t) < Y Then
                BezierIsGEY = False
                Exit Function
            End If
            t = t + 0.01
        Loop
        BezierIsGEY = True
    End Function

    ''' <summary>
    ''' Mirror of BezierIsGEY: False at the first sampled y above Y.
    ''' </summary>
    Public Function BezierIsLEY(ByVal nIndex As Integer, ByVal Y As Single) As Boolean
        Dim t As Single

        t = 0
        Do While t <= 1
            If Bezier(dy, nIndex, t) > Y Then
                BezierIsLEY = False
                Exit Function
            End If
            t = t + 0.01
        Loop
        BezierIsLEY = True
    End Function
    ''' <summary>
    ''' Same sampled test on dx: False at the first x below X.
    ''' </summary>
    Public Function BezierIsGEX(ByVal nIndex As Integer, ByVal X As Single) As Boolean
        Dim t As Single

        t = 0
        Do While t <= 1
            If Bezier(dx, nIndex, t) < X Then
                BezierIsGEX = False
                Exit Function
            End If
            t = t + 0.01
        Loop
        BezierIsGEX = True
    End Function

    ''' <summary>
    ''' Same sampled test on dx: False at the first x above X.
    ''' </summary>
    Public Function BezierIsLEX(ByVal nIndex As Integer, ByVal X As Single) As Boolean
        Dim t As Single

        t = 0
        Do While t <= 1
            If Bezier(dx, nIndex, t) > X Then
                BezierIsLEX = False
                Exit Function
            End If
            t = t + 0.01
        Loop
        BezierIsLEX = True
    End Function


    ''' <summary>
    ''' Rebuilds dx/dy so that each cubic segment crossing the horizontal line Y is split in two at
    ''' the crossing. It returns how many segments were split. The input must be in the layout
    ''' start, control, control, shared point, control, control, and so on, which means dn = 3k+1.
    ''' </summary>
    Public Function AddBezierPointY(ByVal Y As Single) As Integer

        Dim i As Integer
        Dim j As Integer
        Dim isOK As Boolean
        Dim t1 As Single
        Dim t2 As Single
        Dim t As Single
        Dim B1 As Single
        Dim B2 As Single
        Dim B3 As Single
        Dim B4 As Single
        Dim B0 As Single
        Dim B00 As Single
        Dim B000 As Single
        Dim C0 As Single
        Dim c00 As Single
        Dim c000 As Single
        Dim kdn As Integer
        Dim ax() As Single
        Dim ay() As Single

        kdn = dn

        ReDim ax(kdn - 1)
        ReDim ay(kdn - 1)
        ' Copies the original points at 4 bytes per Single, because dx/dy are overwritten from
        ' index 0 as dn is rebuilt.
        RtlMoveMemorySS(ax(0), dx(0), 4 * kdn)
        RtlMoveMemorySS(ay(0), dy(0), 4 * kdn)
        dn = 0

        ' Steps 3 per segment. Each segment emits everything except its end point, and the next
        ' segment's start point supplies that point.
        For i = 0 To kdn - 4 Step 3
            isOK = False
            For j = 0 To 999
                t1 = Bezier(ay, i, j / 1000)
                t2 = Bezier(ay, i, (j + 1) / 1000)
                ' Looks for a sign change of y − Y across 1000 steps in t and takes only the first
                ' one. Crossings in the first or last step are ignored, so a curve that meets Y
                ' only at its ends is left whole. t is the start of the step and is not refined
                ' further.
                If (t1 - Y) * (t2 - Y) <= 0 Then
                    If 0 < j And (j + 1) < 1000 Then
                        t = j / 1000
                        isOK = True
                        Exit For
                    End If
                End If
            Next j
            If isOK Then
                ' de Casteljau split at t. B000/c000 are the lerp of P0 and P1, B00/c00 the lerp
                ' of P1 and P2, and B3/B4 the lerp of P2 and P3. B1/B2 are the second control
                ' point of the left half.
                B0 = Bezier(ax, i, t)
                ' The split point takes its x from the curve but its y exactly at Y, so the new
                ' shared point lies on the line.
                C0 = Y
                B00 = ax(i + 2) * t + ax(i + 1) * (1 - t)
                c00 = ay(i + 2) * t + ay(i + 1) * (1 - t)
                B000 = ax(i + 1) * t + ax(i) * (1 - t)
                c000 = ay(i + 1) * t + ay(i) * (1 - t)

                B1 = B00 * t + B000 * (1 - t)
                B2 = c00 * t + c000 * (1 - t)

                B3 = ax(i + 3) * t + ax(i + 2) * (1 - t)
                B4 = ay(i + 3) * t + ay(i + 2) * (1 - t)

                ' Reuses B00/c00 as the first control point of the right half, which is the lerp
                ' of the P1–P2 and P2–P3 points.
                B00 = B3 * t + B00 * (1 - t)
                c00 = B4 * t + c00 * (1 - t)

                ' This routine grows dx/dy when dn reaches a multiple of the literal 100.
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                ' A split segment emits six points: P0, the two left controls, the split point,
                ' and the two right controls.
                dx(dn) = ax(i)
                dy(dn) = ay(i)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                dx(dn) = B000
                dy(dn) = c000
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                dx(dn) = B1
                dy(dn) = B2
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                dx(dn) = B0
                dy(dn) = C0
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                dx(dn) = B00
                dy(dn) = c00
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                dx(dn) = B3
                dy(dn) = B4
                dn = dn + 1

                AddBezierPointY = AddBezierPointY + 1

            Else
                ' An unsplit segment copies P0, P1 and P2 unchanged.
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                dx(dn) = ax(i)
                dy(dn) = ay(i)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                dx(dn) = ax(i + 1)
                dy(dn) = ay(i + 1)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + BIN99)
                    ReDim Preserve dy(dn + BIN99)
                End If
                dx(dn) = ax(i + 2)
                dy(dn) = ay(i + 2)
                dn = dn + 1
            End If

        Next i
        If dn Mod 100 = 0 Then
            ReDim Preserve dx(dn + BIN99)
            ReDim Preserve dy(dn + BIN99)
        End If
        ' Adds the final end point, which no segment emitted.
        dx(dn) = ax(kdn - 1)
        dy(dn) = ay(kdn - 1)
        dn = dn + 1
        ' Recomputes the derived points from the rebuilt dx/dy.
        CalcPoints(False)
    End Function

End Class
