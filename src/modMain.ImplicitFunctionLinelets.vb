' Traces the curve where an implicit function f(X, Y) is zero over a rectangular range and turns
' it into line figures. UpdateImplicitFunc reads the range, grid count and expression from the
' figure, and can repeat the work for each value of a loop variable. It calls CreateLinelet on
' every grid cell; each cell evaluates the expression at its four corners and emits short segments
' through linear zero crossings, which AddLinelet appends to a shared growable array. The segments
' are then stitched into polylines by matching endpoints, grouped under the figure and rescaled
' from function coordinates into the figure's own box. Throughout, the figure is swapped out of
' its collection slot for a placeholder and swapped back on each exit path.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Math
Partial Module modMain


    ''' <summary>
    ''' Triangle variant of the cell tracer. The anti-diagonal from (X2,Y1) to (X1,Y2) splits the
    ''' cell into two triangles, and a fifth crossing (flag &amp;H10, point wxy,wyx) is looked for
    ''' on that diagonal. Crossings are paired only within one triangle: &amp;H5, &amp;H11 and
    ''' &amp;H14 in the triangle holding (X1,Y1), and &amp;HA, &amp;H12 and &amp;H18 in the one
    ''' holding (X2,Y2). This way no saddle test is needed.
    ''' </summary>
    Private Sub CreateLinelet3(ByRef lc() As LineCum, ByRef nline As Integer, ByRef xdbl As Double, _
                               ByRef ydbl As Double, ByVal impf As String, _
                               ByVal X1 As Double, ByVal Y1 As Double, _
                               ByVal X2 As Double, ByVal Y2 As Double, ByVal nlevel As Integer)

        Dim v11, v12, v21, v22 As Double
        Dim flg As Integer
        Dim wx1, wy1, wx2, wy2, wx3, wy3, wx4, wy4, wxy, wyx As Double
        ' Each corner value is taken by setting the xdbl/ydbl pair that UpdateImplicitFunc
        ' registered as X and Y, then evaluating impf. The layout is v11 at (X1,Y1), v12 at
        ' (X2,Y1), v21 at (X1,Y2) and v22 at (X2,Y2).
        xdbl = X1
        ydbl = Y1
        v11 = Eval(impf).Real
        xdbl = X2
        ydbl = Y1
        v12 = Eval(impf).Real
        xdbl = X1
        ydbl = Y2
        v21 = Eval(impf).Real
        xdbl = X2
        ydbl = Y2
        v22 = Eval(impf).Real

        ' A strictly negative product marks a sign change on that edge, and the crossing is
        ' linearly interpolated. Example: X1=0, X2=4, v11=-1, v12=3 gives
        ' wx1=(3*0-(-1)*4)/(3+1)=1. A corner value of exactly 0 makes every product with it 0, so
        ' edges touching a zero corner are never flagged; the zero-corner blocks below cover
        ' those.
        If v11 * v12 < 0 Then
            flg = flg Or &H1
            wx1 = (v12 * X1 - v11 * X2) / (v12 - v11)
            wy1 = Y1
        End If
        If v21 * v22 < 0 Then
            flg = flg Or &H2
            wx2 = (v22 * X1 - v21 * X2) / (v22 - v21)
            wy2 = Y2
        End If
        If v11 * v21 < 0 Then
            flg = flg Or &H4
            wx3 = X1
            wy3 = (v21 * Y1 - v11 * Y2) / (v21 - v11)
        End If
        If v12 * v22 < 0 Then
            flg = flg Or &H8
            wx4 = X2
            wy4 = (v22 * Y1 - v12 * Y2) / (v22 - v12)
        End If
        ' The crossing on the anti-diagonal is interpolated from v12 at (X2,Y1) toward v21 at
        ' (X1,Y2). Both coordinates use the same fraction, so the point lies on that diagonal.
        If v12 * v21 < 0 Then
            flg = flg Or &H10
            wxy = (v21 * X2 - v12 * X1) / (v21 - v12)
            wyx = (v21 * Y1 - v12 * Y2) / (v21 - v12)
        End If

        ' A zero corner is joined to each other zero corner and to the crossing on the triangle
        ' edge opposite it. (X1,Y1) belongs only to the first triangle, whose opposite edge is the
        ' diagonal. Each pair of zero corners is joined once, by the block of the earlier corner
        ' in this order.
        If v11 = 0 Then
            If v12 = 0 Then
                AddLinelet(lc, nline, X1, Y1, X2, Y1)
            End If
            If v21 = 0 Then
                AddLinelet(lc, nline, X1, Y1, X1, Y2)
            End If
            If v22 = 0 Then
                AddLinelet(lc, nline, X1, Y1, X2, Y2)
            End If
            If flg And &H10 Then
                AddLinelet(lc, nline, X1, Y1, wxy, wyx)
            End If
        End If
        ' (X2,Y1) lies in both triangles, so it joins the opposite edge of each: the X1 edge
        ' crossing in the first triangle and the Y2 edge crossing in the second.
        If v12 = 0 Then
            If v21 = 0 Then
                AddLinelet(lc, nline, X2, Y1, X1, Y2)
            End If
            If v22 = 0 Then
                AddLinelet(lc, nline, X2, Y1, X2, Y2)
            End If
            If flg And &H4 Then
                AddLinelet(lc, nline, X2, Y1, wx3, wy3)
            End If
            If flg And &H2 Then
                AddLinelet(lc, nline, X2, Y1, wx2, wy2)
            End If
        End If
        ' (X1,Y2) also lies in both triangles; its opposite edges are the Y1 edge and the X2 edge.
        If v21 = 0 Then
            If v22 = 0 Then
                AddLinelet(lc, nline, X1, Y2, X2, Y2)
            End If
            If flg And &H1 Then
                AddLinelet(lc, nline, X1, Y2, wx1, wy1)
            End If
            If flg And &H8 Then
                AddLinelet(lc, nline, X1, Y2, wx4, wy4)
            End If
        End If
        ' (X2,Y2) belongs only to the second triangle, whose edge opposite it is the diagonal.
        If v22 = 0 Then
            If flg And &H10 Then
                AddLinelet(lc, nline, X2, Y2, wxy, wyx)
            End If
        End If

        ' Two crossings in the same triangle are joined. With nonzero corners, a triangle has
        ' either zero or two sign-change edges, so at most one pair per triangle matches.
        If (flg And &H5) = &H5 Then
            AddLinelet(lc, nline, wx1, wy1, wx3, wy3)
        End If
        If (flg And &H11) = &H11 Then
            AddLinelet(lc, nline, wx1, wy1, wxy, wyx)
        End If
        If (flg And &H14) = &H14 Then
            AddLinelet(lc, nline, wx3, wy3, wxy, wyx)
        End If
        If (flg And &HA) = &HA Then
            AddLinelet(lc, nline, wx2, wy2, wx4, wy4)
        End If
        If (flg And &H12) = &H12 Then
            AddLinelet(lc, nline, wx2, wy2, wxy, wyx)
        End If
        If (flg And &H18) = &H18 Then
            AddLinelet(lc, nline, wx4, wy4, wxy, wyx)
        End If
    End Sub

    ''' <summary>
    ''' Appends one segment and advances nline. The array grows only when nline is a multiple of
    ''' C_NMAXSER, including 0, so the first call after Erase allocates it. This relies on C_UMAXSER
    ''' leaving room for every index up to the next multiple.
    ''' </summary>
    Private Sub AddLinelet(ByRef lc() As LineCum, ByRef nline As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double)

        If nline Mod C_NMAXSER = 0 Then
            ReDim Preserve lc(nline + C_UMAXSER)
        End If
        With lc(nline)
            .X1 = X1
            .Y1 = Y1
            .X2 = X2
            .Y2 = Y2
        End With
        nline += 1
    End Sub

    ''' <summary>
    ''' Marching-squares tracer for one grid cell. UpdateImplicitFunc calls it for each of the n*n
    ''' cells, and it adds segments to lc through AddLinelet. On return, xdbl and ydbl hold
    ''' whichever point was evaluated last, not necessarily a corner.
    ''' </summary>
    Private Sub CreateLinelet(ByRef lc() As LineCum, ByRef nline As Integer, ByRef xdbl As Double, _
                              ByRef ydbl As Double, ByVal impf As String, _
                              ByVal X1 As Double, ByVal Y1 As Double, _
                              ByVal X2 As Double, ByVal Y2 As Double, ByVal nlevel As Integer)

        Dim v11, v12, v21, v22 As Double
        Dim flg As Integer
        Dim wx1, wy1, wx2, wy2, wx3, wy3, wx4, wy4 As Double
        Dim found As Boolean
        ' Corner values use the same layout as CreateLinelet3: v11 (X1,Y1), v12 (X2,Y1), v21
        ' (X1,Y2), v22 (X2,Y2).
        xdbl = X1
        ydbl = Y1
        v11 = Eval(impf).Real
        xdbl = X2
        ydbl = Y1
        v12 = Eval(impf).Real
        xdbl = X1
        ydbl = Y2
        v21 = Eval(impf).Real
        xdbl = X2
        ydbl = Y2
        v22 = Eval(impf).Real

        ' Edge flags are bit 1 for the Y1 edge, 2 for the Y2 edge, 4 for the X1 edge and 8 for the
        ' X2 edge. Crossings are interpolated as in CreateLinelet3.
        If v11 * v12 < 0 Then
            flg = flg Or &H1
            wx1 = (v12 * X1 - v11 * X2) / (v12 - v11)
            wy1 = Y1
        End If
        If v21 * v22 < 0 Then
            flg = flg Or &H2
            wx2 = (v22 * X1 - v21 * X2) / (v22 - v21)
            wy2 = Y2
        End If
        If v11 * v21 < 0 Then
            flg = flg Or &H4
            wx3 = X1
            wy3 = (v21 * Y1 - v11 * Y2) / (v21 - v11)
        End If
        If v12 * v22 < 0 Then
            flg = flg Or &H8
            wx4 = X2
            wy4 = (v22 * Y1 - v12 * Y2) / (v22 - v12)
        End If

        ' Zero corners are handled first and each block exits, so only the first zero corner in
        ' the order v11, v21, v12, v22 produces output. It is joined to every other zero corner
        ' and to crossings on the two edges that do not touch it. Example: v11=0 and v22=0 gives
        ' only the diagonal (X1,Y1)-(X2,Y2), because both edge flags need a nonzero v22.
        If v11 = 0 Then
            If v12 = 0 Then
                AddLinelet(lc, nline, X1, Y1, X2, Y1)
            End If
            If v21 = 0 Then
                AddLinelet(lc, nline, X1, Y1, X1, Y2)
            End If
            If v22 = 0 Then
                AddLinelet(lc, nline, X1, Y1, X2, Y2)
            End If
            If flg And &H2 Then
                AddLinelet(lc, nline, X1, Y1, wx2, wy2)
            End If
            If flg And &H8 Then
                AddLinelet(lc, nline, X1, Y1, wx4, wy4)
            End If
            Exit Sub
        End If
        ' v11 is nonzero here, so (X1,Y2) joins a zero v12 or v22 and the crossings on the Y1 and
        ' X2 edges.
        If v21 = 0 Then
            If v12 = 0 Then
                AddLinelet(lc, nline, X1, Y2, X2, Y1)
            End If
            If v22 = 0 Then
                AddLinelet(lc, nline, X1, Y2, X2, Y2)
            End If
            If flg And &H1 Then
                AddLinelet(lc, nline, X1, Y2, wx1, wy1)
            End If
            If flg And &H8 Then
                AddLinelet(lc, nline, X1, Y2, wx4, wy4)
            End If
            Exit Sub
        End If
        ' v11 and v21 are nonzero here. (X2,Y1) joins a zero v22 and the crossings on the Y2 and
        ' X1 edges.
        If v12 = 0 Then
            If v22 = 0 Then
                AddLinelet(lc, nline, X2, Y1, X2, Y2)
            End If
            If flg And &H2 Then
                AddLinelet(lc, nline, X2, Y1, wx2, wy2)
            End If
            If flg And &H4 Then
                AddLinelet(lc, nline, X2, Y1, wx3, wy3)
            End If
            Exit Sub
        End If
        ' Only v22 is zero, so (X2,Y2) joins the crossings on the Y1 and X1 edges.
        If v22 = 0 Then
            If flg And &H1 Then
                AddLinelet(lc, nline, X2, Y2, wx1, wy1)
            End If
            If flg And &H4 Then
                AddLinelet(lc, nline, X2, Y2, wx3, wy3)
            End If
            Exit Sub
        End If

        ' With no zero corners, sign changes around the cell come in pairs, so flg has 0, 2 or 4
        ' bits set. Two bits give one segment between those crossings, and 0 exits through Case
        ' Else. &HF, the saddle, has an empty branch and falls out of the Select into the probing
        ' below.
        Select Case flg
            Case &H3
                AddLinelet(lc, nline, wx1, wy1, wx2, wy2)
                Exit Sub
            Case &H5
                AddLinelet(lc, nline, wx1, wy1, wx3, wy3)
                Exit Sub
            Case &H9
                AddLinelet(lc, nline, wx1, wy1, wx4, wy4)
                Exit Sub
            Case &H6
                AddLinelet(lc, nline, wx2, wy2, wx3, wy3)
                Exit Sub
            Case &HA
                AddLinelet(lc, nline, wx2, wy2, wx4, wy4)
                Exit Sub
            Case &HC
                AddLinelet(lc, nline, wx3, wy3, wx4, wy4)
                Exit Sub
            Case &HF
            Case Else
                Exit Sub
        End Select

        Dim wsx, wd As Double
        Dim ix As Integer
        Dim t11, t12 As Double
        ' In the saddle case each diagonal has same-sign ends, so the two possible pairings are
        ' told apart by probing. The first probe walks the main diagonal from (X1,Y1) at fractions
        ' wsx*0.1 to wsx*0.7. wsx is the distance from (X1,Y1) to (wx1,wy3) over the diagonal
        ' length. Example: a unit cell with wx1=0.5 and wy3=0.5 gives wsx=0.5 and probes at t=0.05
        ' through 0.35.
        wd = Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
        wsx = Sqrt((wx1 - X1) ^ 2 + (wy3 - Y1) ^ 2) / wd
        For ix = 1 To 7
            t11 = wsx * ix / 10
            xdbl = (1 - t11) * X1 + t11 * X2
            ydbl = (1 - t11) * Y1 + t11 * Y2
            t12 = Eval(impf).Real
            If v11 * t12 < 0 Then
                found = True
                Exit For
            End If
        Next
        ' A probe whose sign is opposite to v11 pairs the crossings around (X1,Y1) (the Y1 with
        ' the X1 edge) and around (X2,Y2) (the Y2 with the X2 edge).
        If found = True Then
            AddLinelet(lc, nline, wx1, wy1, wx3, wy3)
            AddLinelet(lc, nline, wx2, wy2, wx4, wy4)
            Exit Sub
        End If

        ' The second probe runs only when the first changed no sign, so found is still False here.
        ' It walks the anti-diagonal from (X1,Y2) toward (X2,Y1), scaled by the distance from
        ' (X1,Y2) to (wx2,wy3).
        wsx = Sqrt((wx2 - X1) ^ 2 + (wy3 - Y2) ^ 2) / wd
        For ix = 1 To 7
            t11 = wsx * ix / 10
            xdbl = (1 - t11) * X1 + t11 * X2
            ydbl = t11 * Y1 + (1 - t11) * Y2
            t12 = Eval(impf).Real
            If v21 * t12 < 0 Then
                found = True
                Exit For
            End If
        Next
        ' A sign change near (X1,Y2) pairs the crossings around (X2,Y1) (the Y1 with the X2 edge)
        ' and around (X1,Y2) (the Y2 with the X1 edge).
        If found = True Then
            AddLinelet(lc, nline, wx1, wy1, wx4, wy4)
            AddLinelet(lc, nline, wx2, wy2, wx3, wy3)
            Exit Sub
        End If
        ' If neither probe found a sign change, the Y1 crossing is joined to the Y2 crossing and
        ' the X1 crossing to the X2 crossing.
        AddLinelet(lc, nline, wx1, wy1, wx2, wy2)
        AddLinelet(lc, nline, wx3, wy3, wx4, wy4)
    End Sub

    '　陰関数（連立方程式を含む）から、点を連ねた図形を作成する
    Public Sub UpdateImplicitFunc(ByRef gg As MfMake)
        ' Rebuilds gg's children as traced curves of the expression in XFuncStr. The order is:
        ' swap gg for a placeholder, run the optional parameter loop tracing and stitching one
        ' group per pass, map all points into gg's box, flatten a lone group, then put gg back.
        Dim sx, ex, sy, ey As Double
        Dim dx, dy As Double
        Dim impf As String
        Dim i, j, k As Integer
        Dim ggparam As String
        Dim xdbl, ydbl As Double
        Dim nline, n As Integer
        Dim lc() As LineCum
        Dim wsx, weight, wstartx, wstarty As Double
        Dim ws_impf As String
        Dim irepeat As Double
        Dim vstart, vt1, vend As String


        'UPGRADE_ISSUE: MousePointer プロパティは検出できませんでした。 アップグレード データ ファイルの 'modMain' を参照してください。
        Cursor.Current = Cursors.WaitCursor

        ' Any runtime error in the body jumps to ErrHandler, which restores gg and shows the error
        ' text.
        On Error GoTo ErrHandler

        Dim ggnew As New MfMake
        Dim ag As MfMake
        Dim gx1, gy1, gy2 As Boolean
        Dim wcount As Integer
        Dim nextx, nexty, maxdot As Double
        Dim kakutyou_hyouji, hit As Boolean
        Dim kakuhan As MfMake
        Dim nhyoji As Double
        Dim minx, miny, maxx, maxy As Single
        Dim orgx, orgy, scalex, scaley As Single

        ' The tracers set xdbl and ydbl before every Eval and rely on this registration to expose
        ' those two locals as X and Y.
        VarClear()
        NumShared("X", xdbl)
        NumShared("Y", ydbl)

        ' ggnew takes gg's place in the page collection while gg is removed. New figures are
        ' inserted before ggnew, and every exit inserts gg before ggnew and removes ggnew, so gg
        ' lands in its former slot after its new children.
        If MfCollection(MfPage).Exists(gg.Key) Then
            'UPGRADE_WARNING: オブジェクト AddMfItemAfter(ggnew, gg) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            AddMfItemAfter(ggnew, gg)
            'UPGRADE_WARNING: オブジェクト RemoveMfItem(gg) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            RemoveMfItem(gg, False)
        Else
            'UPGRADE_WARNING: オブジェクト AddMfItem(ggg) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            AddMfItem(ggnew)
        End If
        With gg
            ws_impf = ""
            ' Old children are dropped once, before the loop. BeforeLoop runs once; MainLoop, if
            ' present, is parsed by GetLoop into a variable name plus start, step and end values.
            .DeleteChildren(False)
            vstart = Trim(.BeforeLoop())
            vt1 = Trim(.MainLoop())
            vend = Trim(.AfterLoop())
            If Len(vstart) <> 0 Then
                Eval(vstart)
            End If
            If Len(vt1) <> 0 Then kakutyou_hyouji = GetLoop(vt1, ws_impf, wstartx, weight, wstarty)
            ' Without a loop, the For below runs exactly once (1 To 1 Step 1) and no variable is
            ' set.
            If kakutyou_hyouji = False Then
                wstartx = 1
                weight = 1
                wstarty = 1
            End If

            ' Each pass sets the loop variable and runs AfterLoop. It then re-reads the range, the
            ' count and the expression, so any of them may depend on the loop variable.
            For irepeat = wstartx To wstarty Step weight
                If kakutyou_hyouji Then NumSet(ws_impf, irepeat)

                If Len(vend) <> 0 Then
                    Eval(vend)
                End If

                With gg
                    ' MinStr and MaxStr each yield an x bound and then a y bound through two
                    ' successive GetParam calls.
                    ggparam = .MinStr
                    sx = Eval(GetParam(ggparam)).Real
                    sy = Eval(GetParam(ggparam)).Real
                    ggparam = .MaxStr
                    ex = Eval(GetParam(ggparam)).Real
                    ey = Eval(GetParam(ggparam)).Real
                    ' A zero-width range or a zero count ends the whole update after restoring gg,
                    ' even on a later pass. Groups added by earlier passes are left in place.
                    If sx = ex Or sy = ey Then
                        AddMfItemBefore(gg, ggnew)
                        RemoveMfItem(ggnew, False)
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If

                    ' n is the number of cells per axis, so the grid has n*n cells of size dx by
                    ' dy.
                    n = CInt(Eval(.PointStr).Real)
                    If n = 0 Then
                        AddMfItemBefore(gg, ggnew)
                        RemoveMfItem(ggnew, False)
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End If
                    dx = (ex - sx) / n
                    dy = (ey - sy) / n

                    impf = ConvImplicitFunc(.XFuncStr)
                End With

                ' The segment array is reset for every pass, and AddLinelet reallocates it on the
                ' first append.
                Erase lc
                nline = 0

                wsx = dx / 100
                If dy / 100 < wsx Then
                    wsx = dy / 100
                End If
                ' Shared corners are computed by the same expression from both neighbouring cells,
                ' and shared-edge crossings by the same formula from the same corner values.
                ' Neighbouring cells therefore produce equal crossing points, and the
                ' exact-equality stitching below depends on that.
                For i = 0 To n - 1
                    For j = 0 To n - 1
                        CreateLinelet(lc, nline, xdbl, ydbl, impf, sx + i * dx, sy + j * dy, sx + (i + 1) * dx, sy + (j + 1) * dy, 0)
                    Next
                Next

                ' Only passes that produced segments create a group. hit records that at least one
                ' pass did.
                If nline > 0 Then
                    hit = True

                    ' The group copies gg's style and its first four data points, and is attached
                    ' as a child of gg.
                    kakuhan = New MfMake
                    CopyStyle(kakuhan, gg)
                    kakuhan.FigType = FigTypeConstants.FIG_GROUP

                    With gg
                        kakuhan.AddData(.DataX(0), .DataY(0))
                        kakuhan.AddData(.DataX(1), .DataY(1))
                        kakuhan.AddData(.DataX(2), .DataY(2))
                        kakuhan.AddData(.DataX(3), .DataY(3))
                    End With
                    kakuhan.CalcPoints(False)

                    'UPGRADE_WARNING: オブジェクト gg.Children のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    gg.Children.Add(kakuhan, Nothing, Nothing, Nothing)

                    kakuhan.MfParent = gg
                    ag = New MfMake
                    CopyStyle(ag, gg)
                    ag.FigType = FigTypeConstants.FIG_LINE

                    ' Each unused segment i starts a new polyline. i ascends and every unused
                    ' segment starts a chain, so all segments before i are already used and the
                    ' searches scan only j > i. First, the previous polyline is finished: it is
                    ' marked closed when its first and last points coincide, and attached to the
                    ' group if it has at least two points.
                    For i = 0 To nline - 1
                        If lc(i).Used = 0 Then
                            If i > 0 Then
                                With ag
                                    If .DataCount >= 2 Then
                                        .Closed = .StartX = .TermX And .StartY = .TermY
                                        .CalcPoints(False)
                                        .MfParent = kakuhan
                                        'UPGRADE_WARNING: オブジェクト kakuhan.Children のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                        kakuhan.Children.Add(ag, Nothing, Nothing, Nothing)
                                        'UPGRADE_WARNING: オブジェクト AddMfItemBefore() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                        AddMfItemBefore(ag, ggnew)
                                    End If
                                End With

                            End If
                            ag = New MfMake
                            ag.FigType = FigTypeConstants.FIG_LINE
                            CopyStyle(ag, gg)

                            ' The chain is seeded with segment i and grows forward from its X2,Y2
                            ' end.
                            lc(i).Used = 1
                            ag.AddData(CType(lc(i).X1, Single), CType(lc(i).Y1, Single))
                            ag.AddData(CType(lc(i).X2, Single), CType(lc(i).Y2, Single))
                            xdbl = lc(i).X2
                            ydbl = lc(i).Y2
                            k = i
                            Do
                                ' Unused segments with an endpoint exactly equal to the current
                                ' end are candidates, and the one with the largest naiseki value
                                ' against the last added segment k is taken. wcount < 0 lets the
                                ' first candidate win over any maxdot left from earlier searches.
                                ' The far endpoint of the chosen segment becomes the new end.
                                wcount = -1
                                For j = i + 1 To nline - 1
                                    If lc(j).Used = 0 Then
                                        If lc(j).X1 = xdbl And lc(j).Y1 = ydbl Then
                                            nhyoji = naiseki(lc(k), lc(j))
                                            If wcount < 0 Or nhyoji > maxdot Then
                                                wcount = j
                                                nextx = lc(j).X2
                                                nexty = lc(j).Y2
                                                maxdot = nhyoji
                                            End If
                                        ElseIf lc(j).X2 = xdbl And lc(j).Y2 = ydbl Then
                                            nhyoji = naiseki(lc(k), lc(j))
                                            If wcount < 0 Or nhyoji > maxdot Then
                                                wcount = j
                                                nextx = lc(j).X1
                                                nexty = lc(j).Y1
                                                maxdot = nhyoji
                                            End If
                                        End If
                                    End If
                                Next
                                ' With no matching segment, this end of the chain is finished.
                                If wcount < 0 Then Exit Do
                                lc(wcount).Used = 1
                                ag.AddData(CType(nextx, Single), CType(nexty, Single))
                                xdbl = nextx
                                ydbl = nexty
                                k = wcount
                            Loop
                            ' The chain then grows backward from segment i's X1,Y1 end, with
                            ' InsertData(0) prepending each point so the polyline stays in order.
                            xdbl = lc(i).X1
                            ydbl = lc(i).Y1
                            k = i

                            Do
                                wcount = -1
                                For j = i + 1 To nline - 1
                                    If lc(j).Used = 0 Then
                                        If lc(j).X1 = xdbl And lc(j).Y1 = ydbl Then
                                            nhyoji = naiseki(lc(k), lc(j))
                                            If wcount < 0 Or nhyoji > maxdot Then
                                                wcount = j
                                                nextx = lc(j).X2
                                                nexty = lc(j).Y2
                                                maxdot = nhyoji
                                            End If
                                        ElseIf lc(j).X2 = xdbl And lc(j).Y2 = ydbl Then
                                            nhyoji = naiseki(lc(k), lc(j))
                                            If wcount < 0 Or nhyoji > maxdot Then
                                                wcount = j
                                                nextx = lc(j).X1
                                                nexty = lc(j).Y1
                                                maxdot = nhyoji
                                            End If
                                        End If
                                    End If
                                Next
                                If wcount < 0 Then Exit Do
                                lc(wcount).Used = 1
                                ag.InsertData(0, CType(nextx, Single), CType(nexty, Single))
                                xdbl = nextx
                                ydbl = nexty
                                k = wcount
                            Loop
                        End If
                    Next
                    ' The last polyline is flushed here, since the loop only flushes when the next
                    ' chain starts.
                    With ag
                        If .DataCount >= 2 Then
                            .Closed = .StartX = .TermX And .StartY = .TermY
                            .CalcPoints(False)
                            .MfParent = kakuhan
                            'UPGRADE_WARNING: オブジェクト kakuhan.Children のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                            kakuhan.Children.Add(ag, Nothing, Nothing, Nothing)
                            'UPGRADE_WARNING: オブジェクト AddMfItemBefore() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                            AddMfItemBefore(ag, ggnew)
                        End If
                    End With
                    'UPGRADE_WARNING: オブジェクト AddMfItemBefore(Kakuhan) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    AddMfItemBefore(kakuhan, ggnew)
                End If
            Next
        End With

        ' If no pass produced a segment, gg is cleared and marked with two red diagonals across
        ' its own bounds. gg is then restored, and a message box reports that no point satisfied
        ' the function in the given X and Y range.
        If hit = False Then
            With gg
                .DeleteChildren(False)
                ag = New MfMake
                With ag
                    .FigType = FigTypeConstants.FIG_LINE
                    .LineStyle = LineStyleConstants.Solid
                    .LineWidth = 1
                    .LineColor = ColorTranslator.ToOle(Color.Red)
                    .AddData(gg.MinX(), gg.MinY())
                    .AddData(gg.MaxX(), gg.MaxY())
                    .CalcPoints(False)
                    .MfParent = gg
                    'UPGRADE_WARNING: オブジェクト gg.Children のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    gg.Children.Add(ag, Nothing, Nothing, Nothing)
                    'UPGRADE_WARNING: オブジェクト AddMfItemBefore() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    AddMfItemBefore(ag, ggnew)
                End With
                ag = New MfMake
                With ag
                    .FigType = FigTypeConstants.FIG_LINE
                    .LineStyle = LineStyleConstants.Solid
                    .LineWidth = 1
                    .LineColor = ColorTranslator.ToOle(Color.Red)
                    .AddData(gg.MaxX(), gg.MinY())
                    .AddData(gg.MinX(), gg.MaxY())
                    .CalcPoints(False)
                    .MfParent = gg
                    'UPGRADE_WARNING: オブジェクト gg.Children のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    gg.Children.Add(ag, Nothing, Nothing, Nothing)
                    'UPGRADE_WARNING: オブジェクト AddMfItemBefore() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    AddMfItemBefore(ag, ggnew)
                End With
                'UPGRADE_WARNING: オブジェクト AddMfItemBefore(gg) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                AddMfItemBefore(gg, ggnew)
                'UPGRADE_WARNING: オブジェクト RemoveMfItem(ggnew) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                RemoveMfItem(ggnew, False)
                VarClear()
                Cursor.Current = Cursors.Default
                frmMain.Redraw(False)
                GMsgBox("指定されたXとYの範囲内で関数を満たす点はありませんでした。", MsgBoxStyle.Exclamation, "陰関数のｸﾞﾗﾌ", Nothing, 0)
                Exit Sub
            End With
        End If

        With gg
            ' AutoRange takes the union of every polyline's extent across all groups, still in
            ' function coordinates. Otherwise the Lim strings are evaluated and taken as
            ' logarithms when LogX or LogY is set. gx1 and gy1 are set only on that fixed-range
            ' path, so AutoRange never applies a log transform.
            If .AutoRange Then
                minx = 1.0E+33
                miny = 1.0E+33
                maxx = -1.0E+33
                maxy = -1.0E+33

                For Each kakuhan In .Children
                    For Each ag In kakuhan.Children
                        With ag
                            If .MinX < minx Then
                                minx = .MinX
                            End If
                            If .MaxX > maxx Then
                                maxx = .MaxX
                            End If
                            If .MinY < miny Then
                                miny = .MinY
                            End If
                            If .MaxY > maxy Then
                                maxy = .MaxY
                            End If
                        End With
                    Next
                Next
            Else
                If .LogX Then
                    minx = Log(Eval(.LimX1Str).Real)
                    maxx = Log(Eval(.LimX2Str).Real)
                    gx1 = True
                Else
                    minx = Eval(.LimX1Str).Real
                    maxx = Eval(.LimX2Str).Real
                End If
                If .LogY Then
                    miny = Log(Eval(.LimY1Str).Real)
                    maxy = Log(Eval(.LimY2Str).Real)
                    gy1 = True
                Else
                    miny = Eval(.LimY1Str).Real
                    maxy = Eval(.LimY2Str).Real
                End If
            End If
            ' A zero-size range would make the scales divide by zero, so the traced children are
            ' dropped and gg is restored instead.
            If minx = maxx Or miny = maxy Then
                .DeleteChildren(False)
                AddMfItemBefore(gg, ggnew)
                RemoveMfItem(ggnew, False)
                'UPGRADE_ISSUE: MousePointer プロパティは検出できませんでした。 アップグレード データ ファイルの 'modMain' を参照してください。
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            'UPGRADE_WARNING: オブジェクト .MinX() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            'UPGRADE_WARNING: オブジェクト .MinY() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            'UPGRADE_WARNING: オブジェクト .MaxX() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            'UPGRADE_WARNING: オブジェクト .MaxY() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            If .ExchangeXY Then
                ' With ExchangeXY, x is mapped onto gg's vertical extent (minx to MaxY) and y onto
                ' its horizontal extent (miny to MinX). SwapDataXY then exchanges each point's
                ' coordinates.
                orgx = .MaxY()
                orgy = .MinX()
                scalex = (.MinY() - .MaxY()) / (maxx - minx)
                scaley = (.MaxX() - .MinX()) / (maxy - miny)
                gy2 = True
            Else
                ' minx maps to gg.MinX and maxx to gg.MaxX. scaley is negative, so maxy maps to
                ' gg.MinY. Example: a box of 0..100 and a range of 0..10 give y=10 mapped to 100 +
                ' (-10)*(10-0) = 0.
                orgx = .MinX()
                orgy = .MaxY()
                scalex = (.MaxX() - .MinX()) / (maxx - minx)
                scaley = (.MinY() - .MaxY()) / (maxy - miny)
            End If

            For Each kakuhan In .Children
                For Each ag In kakuhan.Children
                    ' All four branches apply the same affine map. They take Log of a coordinate
                    ' first when that axis is logarithmic, to match the logged limits, and then
                    ' recompute the figure's points.
                    If gx1 Then
                        If gy1 Then
                            With ag
                                For i = 0 To .DataCount - 1
                                    .DataX(i) = orgx + scalex * (Log(.DataX(i)) - minx)
                                    'UPGRADE_WARNING: オブジェクト ag.DataY() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                    .DataY(i) = orgy + scaley * (Log(.DataY(i)) - miny)
                                Next
                                If gy2 Then
                                    .SwapDataXY()
                                End If
                                .CalcPoints(False)
                            End With

                        Else
                            With ag
                                'UPGRADE_WARNING: オブジェクト ag.Data() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                For i = 0 To .DataCount - 1
                                    .DataX(i) = orgx + scalex * (Log(.DataX(i)) - minx)
                                    'UPGRADE_WARNING: オブジェクト ag.DataY() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                    .DataY(i) = orgy + scaley * (.DataY(i) - miny)
                                Next
                                If gy2 Then
                                    .SwapDataXY()
                                End If
                                .CalcPoints(False)
                            End With

                        End If
                    Else
                        If gy1 Then
                            With ag
                                'UPGRADE_WARNING: オブジェクト ag.Data() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                For i = 0 To .DataCount - 1
                                    .DataX(i) = orgx + scalex * (.DataX(i) - minx)
                                    'UPGRADE_WARNING: オブジェクト ag.DataY() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                    .DataY(i) = orgy + scaley * (Log(.DataY(i)) - miny)
                                Next
                                If gy2 Then
                                    .SwapDataXY()
                                End If
                                .CalcPoints(False)
                            End With
                        Else
                            With ag
                                'UPGRADE_WARNING: オブジェクト ag.Data() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                For i = 0 To .DataCount - 1
                                    .DataX(i) = orgx + scalex * (.DataX(i) - minx)
                                    'UPGRADE_WARNING: オブジェクト ag.DataY() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                                    .DataY(i) = orgy + scaley * (.DataY(i) - miny)
                                Next
                                If gy2 Then
                                    .SwapDataXY()
                                End If
                                .CalcPoints(False)
                            End With

                        End If
                    End If
                Next
            Next

        End With

        With gg
            ' A single group (one pass with segments) is flattened. Its polylines become direct
            ' children of gg, and the group figure is removed from the collection.
            If .ChildrenCount = 1 Then
                'UPGRADE_WARNING: オブジェクト .Children() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                kakuhan = .Children(1)
                kakuhan.MfParent = Nothing

                'UPGRADE_WARNING: オブジェクト .Children.Clear() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                .Children.Clear()

                For Each ag In kakuhan.Children
                    'UPGRADE_WARNING: オブジェクト .Children.Add() のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    .Children.Add(ag, Nothing, Nothing, Nothing)
                    ag.MfParent = gg
                Next
                'UPGRADE_WARNING: オブジェクト RemoveMfItem(Kakuhan) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                RemoveMfItem(kakuhan, False)
            End If


            'UPGRADE_WARNING: オブジェクト AddMfItemBefore(gg) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            AddMfItemBefore(gg, ggnew)
            'UPGRADE_WARNING: オブジェクト RemoveMfItem(ggnew) のデフォルト プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            RemoveMfItem(ggnew, False)
            VarClear()
            'UPGRADE_ISSUE: MousePointer プロパティは検出できませんでした。 アップグレード データ ファイルの 'modMain' を参照してください。
            Cursor.Current = Cursors.Default
            ' Leaving here keeps the normal path out of ErrHandler.
            Exit Sub
        End With

ErrHandler:
        ' gg is restored only while the placeholder is still in the collection, meaning the
        ' starting swap happened and no exit has undone it. The partial children are discarded.
        If MfCollection(MfPage).Exists(ggnew.Key) Then
            gg.DeleteChildren(False)
            AddMfItemBefore(gg, ggnew)
            RemoveMfItem(ggnew, False)
        End If
        VarClear()
        'UPGRADE_ISSUE: MousePointer プロパティは検出できませんでした。 アップグレード データ ファイルの 'modMain' を参照してください。
        Cursor.Current = Cursors.Default
        ' The message joins the error description and Err.LastDllError, separated by "<BR>".
        GMsgBox(Err.Description & "<BR>" & CStr(Err.LastDllError), MsgBoxStyle.OkOnly, "", Nothing, 0)
    End Sub

End Module
