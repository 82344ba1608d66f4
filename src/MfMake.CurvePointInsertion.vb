' Edits a control-point list held in the shared dx/dy arrays, with dn as the count. The list is
' read either as cubic Bezier segments (anchor, two controls, anchor, stepping by 3) or as spline
' spans between consecutive points. Each insertion routine first copies the current points to
' local sx/sy, then resets dn to 0 and rebuilds dx/dy point by point, growing the arrays in blocks
' of 100. The copy must come first because the rebuild overwrites and resizes the originals.
' Bezier segments are split by de Casteljau subdivision at a sampled parameter, while spline spans
' get one new point each. The two Intersect helpers interpolate along a straight segment in linear
' or log space, depending on LogX and LogY.
Option Strict Off
Option Explicit On

Partial Friend Class MfMake


    ''' <summary>
    ''' Splits each Bezier segment whose x crosses X, at most once per segment, and returns how many
    ''' were split. Afterwards CalcPoints(False) runs on the rebuilt list.
    ''' </summary>
    Public Function AddBezierPointX(ByVal X As Single) As Integer

        Dim w As Integer
        Dim d As Integer
        Dim d2 As Integer
        Dim a0 As Single
        Dim fBreak As Boolean
        Dim Xs As Single
        Dim Ys As Single
        Dim Xs0 As Single
        Dim Ys0 As Single
        Dim Xs1 As Single
        Dim Ys1 As Single
        Dim Xs2 As Single
        Dim Ys2 As Single
        Dim Xs3 As Single
        Dim Ys3 As Single
        Dim Xs4 As Single
        Dim Ys4 As Single

        Dim dn2 As Integer
        Dim sx() As Single
        Dim sy() As Single

        dn2 = dn

        ReDim sx(dn2 - 1)
        ReDim sy(dn2 - 1)

        ' Copies dn2 Singles (4 bytes each) so the originals survive the rebuild below, which
        ' writes into and resizes dx and dy.
        RtlMoveMemorySS(sx(0), dx(0), 4 * dn2)
        RtlMoveMemorySS(sy(0), dy(0), 4 * dn2)

        dn = 0
        ' Each w is the first anchor of a segment. The segment's fourth point, w+3, is written by
        ' the next iteration or by the final append after the loop.
        For w = 0 To dn2 - 4 Step 3
            fBreak = False
            For d = 0 To 999
                d2 = d + 1
                ' A sign change (or a zero) of x-X between t=d/1000 and t=(d+1)/1000 marks a
                ' crossing. The root is taken at the lower sample and is not interpolated.
                If (Bezier(sx, w, d / 1000 - 0) - X) * (Bezier(sx, w, d2 / 1000 - 0) - X) <= 0 Then
                    ' Crossings in the first or last step (d=0 or d=999) are passed over, so a
                    ' crossing at an existing anchor adds no duplicate. The scan goes on and can
                    ' still take a later interior crossing.
                    If 0 < d And d2 < 1000 Then
                        a0 = d / 1000
                        fBreak = True
                        Exit For
                    End If
                End If
            Next d
            If fBreak Then
                ' The new anchor uses X exactly and the curve's y at a0, rather than the de
                ' Casteljau point, so it lies on the requested vertical line.
                Xs = X
                Ys = Bezier(sy, w, a0)
                '補正データ
                Xs0 = (sx(w + 2) * a0 + sx(w + 1) * (1 - a0))
                ' De Casteljau at a0: Xs1, Xs0 and Xs3 lerp the control polygon, then Xs2 and Xs4
                ' lerp those again. Xs1 and Xs2 become the left half's controls, and Xs4 and Xs3
                ' the right half's. For example, with x controls 0,0,30,30 and a0=0.5, this gives
                ' Xs1=0, Xs0=15, Xs3=30, Xs2=7.5 and Xs4=22.5.
                Ys0 = (sy(w + 2) * a0 + sy(w + 1) * (1 - a0))
                Xs1 = (sx(w + 1) * a0 + sx(w) * (1 - a0))
                Ys1 = (sy(w + 1) * a0 + sy(w) * (1 - a0))
                Xs2 = (Xs0 * a0 + Xs1 * (1 - a0))
                Ys2 = (Ys0 * a0 + Ys1 * (1 - a0))
                Xs3 = (sx(w + 3) * a0 + sx(w + 2) * (1 - a0))
                Ys3 = (sy(w + 3) * a0 + sy(w + 2) * (1 - a0))
                Xs4 = (Xs3 * a0 + Xs0 * (1 - a0))
                Ys4 = (Ys3 * a0 + Ys0 * (1 - a0))
                ' Grows both arrays by 100 whenever dn reaches a multiple of 100, so index dn is
                ' in range before the write. At dn=0 this sizes them to 100 elements.
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                ' A split segment writes six points: P0, two left controls, the new anchor and two
                ' right controls, which adds three to the count. For example, 7 points (two
                ' segments) with only the first split become 10.
                dx(dn) = sx(w)
                dy(dn) = sy(w)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs1
                dy(dn) = Ys1
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs2
                dy(dn) = Ys2
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs
                dy(dn) = Ys
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs4
                dy(dn) = Ys4
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs3
                dy(dn) = Ys3
                dn = dn + 1
                AddBezierPointX += 1
            Else
                ' An unsplit segment passes P0, P1 and P2 through unchanged.
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w)
                dy(dn) = sy(w)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w + 1)
                dy(dn) = sy(w + 1)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w + 2)
                dy(dn) = sy(w + 2)
                dn = dn + 1
            End If
        Next w
        If dn Mod 100 = 0 Then
            ReDim Preserve dx(dn + 99)
            ReDim Preserve dy(dn + 99)
        End If
        ' Writes the last original anchor, which closes the final segment.
        dx(dn) = sx(dn2 - 1)
        dy(dn) = sy(dn2 - 1)
        dn = dn + 1
        Call CalcPoints(False)
    End Function


    ''' <summary>
    ''' Inserts a point at x=X into each spline span whose interpolated x crosses X, at most one per
    ''' span. It returns the number inserted and then runs CalcPoints(False).
    ''' </summary>
    Public Function AddSplinePointX(ByVal X As Single) As Integer

        Dim w As Integer
        Dim d As Integer
        Dim d2 As Integer
        Dim a0 As Single
        Dim Xs As Single
        Dim Ys As Single

        Dim fBreak As Boolean

        Dim SplX() As Single
        Dim SplY() As Single
        Dim Spl2Y() As Single

        ' Called before dn is reset and dx/dy are rebuilt. The three arrays it fills are passed to
        ' SplInt2 alongside the copied coordinates.
        Call SplineSub(SplX, SplY, Spl2Y)

        Dim dn2 As Integer
        Dim sx() As Single
        Dim sy() As Single

        dn2 = dn

        ReDim sx(dn2 - 1)
        ReDim sy(dn2 - 1)

        RtlMoveMemorySS(sx(0), dx(0), 4 * dn2)
        RtlMoveMemorySS(sy(0), dy(0), 4 * dn2)

        dn = 0
        ' Spans run from point w to w+1, so there are dn2-1 of them. The last point is appended
        ' after the loop.
        For w = 0 To dn2 - 2
            fBreak = False
            For d = 0 To 999
                d2 = d + 1
                If (SplInt2(SplX, sx, SplY, w, d / 1000 - 0) - X) * (SplInt2(SplX, sx, SplY, w, d2 / 1000 - 0) - X) <= 0 Then
                    ' As in the Bezier case, crossings in the first or last sampling step are
                    ' skipped.
                    If 0 < d And d2 < 1000 Then
                        a0 = d / 1000
                        fBreak = True
                        Exit For
                    End If
                End If
            Next d

            If fBreak Then
                Xs = X
                ' The y comes from the same span, at the same sample parameter a0 used in the x
                ' test.
                Ys = SplInt2(SplX, sy, Spl2Y, w, a0)

                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w)
                dy(dn) = sy(w)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs
                dy(dn) = Ys
                dn = dn + 1
                AddSplinePointX += 1
            Else
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w)
                dy(dn) = sy(w)
                dn = dn + 1
            End If
        Next w
        If dn Mod 100 = 0 Then
            ReDim Preserve dx(dn + 99)
            ReDim Preserve dy(dn + 99)
        End If
        dx(dn) = sx(dn2 - 1)
        dy(dn) = sy(dn2 - 1)
        dn = dn + 1
        Call CalcPoints(False)
    End Function

    ''' <summary>
    ''' Splits the Bezier segment starting at nIndex at the sampled point nearest (X, Y). It returns
    ''' 1 if nIndex matched a segment start in the loop, else 0. Unlike AddBezierPointX, it does not
    ''' call CalcPoints.
    ''' </summary>
    Private Function InsertBezierPoint(ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single) As Integer

        Dim w As Integer
        Dim d As Integer
        Dim dL As Single
        Dim dL0 As Single
        Dim dY0 As Single
        Dim dX0 As Single
        Dim tt As Single

        Dim Xs As Single
        Dim Ys As Single
        Dim Xs0 As Single
        Dim Ys0 As Single
        Dim Xs1 As Single
        Dim Ys1 As Single
        Dim Xs2 As Single
        Dim Ys2 As Single
        Dim Xs3 As Single
        Dim Ys3 As Single
        Dim Xs4 As Single
        Dim Ys4 As Single

        Dim dn2 As Integer
        Dim sx() As Single
        Dim sy() As Single

        dn2 = dn

        ReDim sx(dn2 - 1)
        ReDim sy(dn2 - 1)

        RtlMoveMemorySS(sx(0), dx(0), 4 * dn2)
        RtlMoveMemorySS(sy(0), dy(0), 4 * dn2)

        ' The large sentinel ensures the first sample always wins, and the strict < keeps the
        ' earliest of equal distances. Only t from 0.001 to 0.999 is tried, so the split never
        ' lands on an anchor.
        dL0 = 1.0E+33
        For d = 1 To 999
            dX0 = Bezier(sx, nIndex, d / 1000 - 0) - X
            dY0 = Bezier(sy, nIndex, d / 1000 - 0) - Y
            dL = dX0 * dX0 + dY0 * dY0
            If dL < dL0 Then
                dL0 = dL
                tt = d / 1000
            End If
        Next d

        dn = 0

        For w = 0 To dn2 - 4 Step 3
            ' nIndex matches only if it is a multiple of 3 no greater than dn2-4. Any other value
            ' copies the list unchanged.
            If w = nIndex Then
                '新しい点座標
                Xs = Bezier(sx, nIndex, tt)
                Ys = Bezier(sy, nIndex, tt)
                '補正データ
                Xs0 = (sx(w + 2) * tt + sx(w + 1) * (1 - tt))
                ' Same de Casteljau split as AddBezierPointX, but at tt. Here the new anchor is
                ' the curve's own point at tt, so the two halves trace the original curve.
                Ys0 = (sy(w + 2) * tt + sy(w + 1) * (1 - tt))
                Xs1 = (sx(w + 1) * tt + sx(w) * (1 - tt))
                Ys1 = (sy(w + 1) * tt + sy(w) * (1 - tt))
                Xs2 = (Xs0 * tt + Xs1 * (1 - tt))
                Ys2 = (Ys0 * tt + Ys1 * (1 - tt))
                Xs3 = (sx(w + 3) * tt + sx(w + 2) * (1 - tt))
                Ys3 = (sy(w + 3) * tt + sy(w + 2) * (1 - tt))
                Xs4 = (Xs3 * tt + Xs0 * (1 - tt))
                Ys4 = (Ys3 * tt + Ys0 * (1 - tt))
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w)
                dy(dn) = sy(w)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs1
                dy(dn) = Ys1
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs2
                dy(dn) = Ys2
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs
                dy(dn) = Ys
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs4
                dy(dn) = Ys4
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs3
                dy(dn) = Ys3
                dn = dn + 1
                InsertBezierPoint += 1
            Else
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w)
                dy(dn) = sy(w)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w + 1)
                dy(dn) = sy(w + 1)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w + 2)
                dy(dn) = sy(w + 2)
                dn = dn + 1
            End If
        Next w
        If dn Mod 100 = 0 Then
            ReDim Preserve dx(dn + 99)
            ReDim Preserve dy(dn + 99)
        End If
        dx(dn) = sx(dn2 - 1)
        dy(dn) = sy(dn2 - 1)
        dn = dn + 1
    End Function

    ''' <summary>
    ''' Inserts one point on the spline span nearest (X, Y) and returns 1 when a point was added. A
    ''' negative nIndex searches every span and picks the closest; otherwise only span nIndex is
    ''' sampled.
    ''' </summary>
    Private Function InsertSplinePoint(ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single) As Integer

        Dim w As Integer
        Dim d As Integer
        Dim dL As Single
        Dim dL0 As Single
        Dim dY0 As Single
        Dim dX0 As Single
        Dim tt As Single
        Dim Xs As Single
        Dim Ys As Single

        Dim dn2 As Integer
        Dim sx() As Single
        Dim sy() As Single

        dn2 = dn

        ReDim sx(dn2 - 1)
        ReDim sy(dn2 - 1)

        RtlMoveMemorySS(sx(0), dx(0), 4 * dn2)
        RtlMoveMemorySS(sy(0), dy(0), 4 * dn2)

        Dim SplX() As Single
        Dim SplY() As Single
        Dim Spl2Y() As Single

        Call SplineSub(SplX, SplY, Spl2Y)
        dL0 = 1.0E+33
        If nIndex >= 0 Then
            For d = 1 To 999
                dX0 = SplInt2(SplX, sx, SplY, nIndex, d / 1000 - 0) - X
                dY0 = SplInt2(SplX, sy, Spl2Y, nIndex, d / 1000 - 0) - Y
                dL = dX0 * dX0 + dY0 * dY0
                If dL < dL0 Then
                    dL0 = dL
                    tt = d / 1000
                End If
            Next d
        Else
            For w = 0 To dn2 - 2
                For d = 1 To 999
                    dX0 = SplInt2(SplX, sx, SplY, w, d / 1000 - 0) - X
                    dY0 = SplInt2(SplX, sy, Spl2Y, w, d / 1000 - 0) - Y
                    dL = dX0 * dX0 + dY0 * dY0
                    If dL < dL0 Then
                        dL0 = dL
                        tt = d / 1000
                        ' The winning span replaces nIndex, so the rebuild below inserts there.
                        ' Ties keep the earliest span and the smallest t.
                        nIndex = w
                    End If
                Next d
            Next w
        End If

        dn = 0

        For w = 0 To dn2 - 2
            If w = nIndex Then
                Xs = SplInt2(SplX, sx, SplY, nIndex, tt)
                Ys = SplInt2(SplX, sy, Spl2Y, nIndex, tt)
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w)
                dy(dn) = sy(w)
                dn = dn + 1
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = Xs
                dy(dn) = Ys
                dn = dn + 1
                InsertSplinePoint += 1
            Else
                If dn Mod 100 = 0 Then
                    ReDim Preserve dx(dn + 99)
                    ReDim Preserve dy(dn + 99)
                End If
                dx(dn) = sx(w)
                dy(dn) = sy(w)
                dn = dn + 1
            End If
        Next w
        If dn Mod 100 = 0 Then
            ReDim Preserve dx(dn + 99)
            ReDim Preserve dy(dn + 99)
        End If
        dx(dn) = sx(dn2 - 1)
        dy(dn) = sy(dn2 - 1)
        dn = dn + 1
    End Function

    ''' <summary>
    ''' True when the vector (X, Y) is longer than 0.01. It tests the squared length, so (0.01, 0)
    ''' gives exactly 0.0001 and therefore False.
    ''' </summary>
    Private Function Length(ByVal X As Double, ByVal Y As Double) As Boolean
        Length = X * X + Y * Y > 0.0001
    End Function

    ''' <summary>
    ''' Returns the x where the segment from (xold, yold) to (xdbl, ydbl) reaches y = ycal. It
    ''' interpolates in log space on each axis flagged LogX or LogY, so values on a log axis must be
    ''' positive. Equal yold and ydbl divide by zero, which in Double gives infinity or NaN.
    ''' </summary>
    Private Function IntersectXFromY(ByVal xold As Double, ByVal yold As Double, ByVal xdbl As Double, ByVal ydbl As Double, ByVal ycal As Double) As Double
        If LogX Then
            If LogY Then
                IntersectXFromY = Math.Exp(Math.Log(xold) + (Math.Log(xdbl) - Math.Log(xold)) * (Math.Log(ycal) - Math.Log(yold)) / (Math.Log(ydbl) - Math.Log(yold)))
            Else
                IntersectXFromY = Math.Exp(Math.Log(xold) + (Math.Log(xdbl) - Math.Log(xold)) * (ycal - yold) / (ydbl - yold))
            End If
        Else
            If LogY Then
                ' For example, x from 0 to 10 and y from 1 to 100 with ycal 10 gives a log
                ' fraction of 0.5, so the result is 5.
                IntersectXFromY = xold + (xdbl - xold) * (Math.Log(ycal) - Math.Log(yold)) / (Math.Log(ydbl) - Math.Log(yold))
            Else
                ' Plain linear case: (0,0) to (10,20) with ycal 5 gives 2.5.
                IntersectXFromY = xold + (xdbl - xold) * (ycal - yold) / (ydbl - yold)
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirror of IntersectXFromY: returns the y at x = xcal on the same segment, with the same log
    ''' handling. Here xold and xdbl must differ.
    ''' </summary>
    Private Function IntersectYFromX(ByVal xold As Double, ByVal yold As Double, ByVal xdbl As Double, ByVal ydbl As Double, ByVal xcal As Double) As Double
        If LogX Then
            If LogY Then
                IntersectYFromX = Math.Exp(Math.Log(yold) + (Math.Log(ydbl) - Math.Log(yold)) * (Math.Log(xcal) - Math.Log(xold)) / (Math.Log(xdbl) - Math.Log(xold)))
            Else
                IntersectYFromX = yold + (ydbl - yold) * (Math.Log(xcal) - Math.Log(xold)) / (Math.Log(xdbl) - Math.Log(xold))
            End If
        Else
            If LogY Then
                IntersectYFromX = Math.Exp(Math.Log(yold) + (Math.Log(ydbl) - Math.Log(yold)) * (xcal - xold) / (xdbl - xold))
            Else
                IntersectYFromX = yold + (ydbl - yold) * (xcal - xold) / (xdbl - xold)
            End If
        End If
    End Function

End Class
