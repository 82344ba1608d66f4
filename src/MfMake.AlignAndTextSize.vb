' Maps a pen style to GDI+ cap and join settings and the matching EPS setlinecap/setlinejoin
' operators, feeds polyline points to the EPS writer, and converts point lists between plain
' points and cubic Bezier control points. It also shifts or scales a chain of figures, linked from
' MfHead through MfNext, so that its bounding box meets a target edge, center or size. Each
' alignment call marks every figure in the chain as Operated, so a later call on any of them is
' skipped while that flag stays set. Data-source figures are always skipped. The text size methods
' render Caption followed by "<" into the shared MfStr measurer sctl and read back its extents.
' AutoCaptionSize uses those extents to resize the caption's box.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Math

Partial Friend Class MfMake

    ''' <summary>
    ''' ï úñºÇê›íËÇ∑ÇÈ
    ''' </summary>
    Private Sub SetGeometricPen(gPen As Pen)
        ' Only the masked style bits pick the case. Every branch writes EPS operators only when an
        ' EPS file is open and the style differs from geometricEPS, which holds the last style
        ' written. Two calls in a row with GPEN_RECT therefore write "2 setlinecap 0 setlinejoin"
        ' once.
        Select Case GeometricPen And GeometricPenConstants.GPEN_MASK
            ' NONE and ROUND share settings, but geometricEPS stores the masked value itself.
            ' Switching between the two therefore writes the same operators again.
            Case GeometricPenConstants.GPEN_NONE, GeometricPenConstants.GPEN_ROUND
                gPen.StartCap = LineCap.Round
                gPen.LineJoin = LineJoin.Round
                gPen.EndCap = LineCap.Round
                gPen.DashCap = DashCap.Round
                ' With Option Strict Off, fidEPS is an integer file number tested as a Boolean.
                ' Any nonzero value counts as an open EPS file.
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "1 setlinecap 1 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            Case GeometricPenConstants.GPEN_RECT
                gPen.StartCap = LineCap.Square
                gPen.LineJoin = LineJoin.Miter
                gPen.EndCap = LineCap.Square
                gPen.DashCap = DashCap.Flat
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "2 setlinecap 0 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            Case GeometricPenConstants.GPEN_FLAT
                gPen.StartCap = LineCap.Flat
                gPen.LineJoin = LineJoin.Bevel
                gPen.EndCap = LineCap.Flat
                gPen.DashCap = DashCap.Flat
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "0 setlinecap 2 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            ' This branch never sets DashCap, so the pen keeps whatever dash cap it already had.
            Case GeometricPenConstants.GPEN_COMPLEX
                gPen.StartCap = LineCap.Round
                gPen.LineJoin = LineJoin.Miter
                gPen.EndCap = LineCap.Round
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "1 setlinecap 0 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            Case GeometricPenConstants.GPEN_EROUND_JFLAT
                gPen.StartCap = LineCap.Round
                gPen.LineJoin = LineJoin.Bevel
                gPen.EndCap = LineCap.Round
                gPen.DashCap = DashCap.Round
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "1 setlinecap 2 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            Case GeometricPenConstants.GPEN_ERECT_JROUND
                gPen.StartCap = LineCap.Square
                gPen.LineJoin = LineJoin.Round
                gPen.EndCap = LineCap.Square
                gPen.DashCap = DashCap.Flat
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "2 setlinecap 1 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            Case GeometricPenConstants.GPEN_ERECT_JFLAT
                gPen.StartCap = LineCap.Square
                gPen.LineJoin = LineJoin.Bevel
                gPen.EndCap = LineCap.Square
                gPen.DashCap = DashCap.Flat

                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "2 setlinecap 2 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            Case GeometricPenConstants.GPEN_EFLAT_JROUND
                gPen.StartCap = LineCap.Flat
                gPen.LineJoin = LineJoin.Round
                gPen.EndCap = LineCap.Flat
                gPen.DashCap = DashCap.Flat
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "0 setlinecap 1 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            Case GeometricPenConstants.GPEN_EFLAT_JRECT
                gPen.StartCap = LineCap.Flat
                gPen.LineJoin = LineJoin.Miter
                gPen.EndCap = LineCap.Flat
                gPen.DashCap = DashCap.Flat
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "0 setlinecap 0 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
            ' An unrecognised style leaves the GDI+ pen untouched but still writes round cap and
            ' round join to the EPS file.
            Case Else
                If fidEPS Then
                    If geometricEPS <> (GeometricPen And GeometricPenConstants.GPEN_MASK) Then
                        PrintLine(fidEPS, "1 setlinecap 1 setlinejoin")
                        geometricEPS = (GeometricPen And GeometricPenConstants.GPEN_MASK)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sends np points, starting at row i of pt, to i_EPSLine. Each x is taken relative to xminEPS
    ''' and each y is mirrored about ymaxEPS, so ymaxEPS 500 and y 120 give 380. nStroke counts
    ''' queued points: it rises by 1 for a two-point segment and by np otherwise. Once it exceeds
    ''' 1023, EPSDrawLine flushes the queue with width lw and LineColor, and the count restarts at
    ''' 0.
    ''' </summary>
    Private Sub NPointsPlot(ByRef pt(,) As Integer, i As Integer, np As Integer, ByRef nStroke As Integer,
        lw As Single)
        Dim j As Integer
        If np = 2 Then
            Dim ii As Integer = i + 1
            i_EPSLine(0, ii, pt(i, 0) - xminEPS, ymaxEPS - pt(i, 1))
            i_EPSLine(ii, ii, pt(ii, 0) - xminEPS, ymaxEPS - pt(ii, 1))
            nStroke += 1
            If nStroke > 1023 Then
                EPSDrawLine(lw, 0, LineColor)
                nStroke = 0
            End If
        Else
            For j = 0 To np - 1
                i_EPSLine(j, np - 1, pt(i + j, 0) - xminEPS, ymaxEPS - pt(i + j, 1))
                nStroke += 1
            Next j
            If nStroke > 1023 Then
                EPSDrawLine(lw, 0, LineColor)
                nStroke = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only records the mode string. No point data is converted here.
    ''' </summary>
    Public Sub SetFundTypeBezier()
        m_FundType = "bezier"
    End Sub


    ''' <summary>
    ''' Inverse of the CurveToBezier layout. The points are copied out first, because ClearData
    ''' discards dx/dy; the copy is 4 bytes per Single. Only indices 0, 3, 6 and so on are kept,
    ''' which are the original points, and the handles between them are dropped. For example, 7
    ''' points reduce to indices 0, 3 and 6.
    ''' </summary>
    Private Sub BezierToCurve()
        Dim i As Integer
        Dim x0() As Single
        Dim y0() As Single
        Dim np As Integer
        np = dn
        ReDim x0(np - 1)
        ReDim y0(np - 1)
        RtlMoveMemorySS(x0(0), dx(0), 4 * np)
        RtlMoveMemorySS(y0(0), dy(0), 4 * np)
        Call ClearData()
        For i = 0 To np - 1 Step 3
            Call AddData(x0(i), y0(i))
        Next i
        CalcPoints(False)
    End Sub


    Private Sub CurveToBezier()
        'äÓñ{ìIÇ‡Ç†ÇÈÇ™à˚åõà—ë∂
        Dim x0() As Single
        Dim y0() As Single
        Dim np As Integer
        Dim i, i1, i2 As Integer
        Dim B, C As Single
        Dim cx, bx, ax, xc0 As Single
        Dim cy, by, ay, yc0 As Single
        Dim dxlim As Boolean
        ' Works on a copy of the dn points, because ClearData empties dx/dy before the output is
        ' built with ForceAddData.
        np = dn
        ReDim x0(np - 1)
        ReDim y0(np - 1)
        RtlMoveMemorySS(x0(0), dx(0), 4 * np)
        RtlMoveMemorySS(y0(0), dy(0), 4 * np)
        Call ClearData()
        ' Three or more points get smooth handles around each point. One or two points become a
        ' single bowed segment in the Else branch.
        If np > 2 Then
            ' The periodic form applies only to a closed figure that stands alone in its chain and
            ' has NoPeriodic off. Neighbours wrap through np-2 and 1, which treats the last point
            ' as a repeat of the first.
            If (MfHead.Closed = True) And (MfPrev Is Nothing) And (MfNext Is Nothing) And (NoPeriodic = False) Then
                For i = 0 To np - 1
                    i1 = i - 1
                    If i1 < 0 Then i1 = np - 2
                    i2 = i + 1
                    If i2 = np Then i2 = 1

                    cx = x0(i) - x0(i1)
                    cy = y0(i) - y0(i1)
                    bx = x0(i2) - x0(i)
                    by = y0(i2) - y0(i)
                    ax = x0(i2) - x0(i1)
                    ay = y0(i2) - y0(i1)
                    ' The handle direction is the chord a from the previous neighbour to the next
                    ' one, normalised by its length C. The handle length B is one eighth of the
                    ' two adjoining segment lengths. For (0,0),(10,0),(20,0) at i=1: a=(20,0),
                    ' C=20 and B=2.5, so the handles fall at (7.5,0) and (12.5,0).
                    C = CSng(Sqrt(ax * ax + ay * ay))
                    B = (Sqrt(cx * cx + cy * cy) + Sqrt(bx * bx + by * by)) / 8

                    ' C is zero when both neighbours coincide. The handles then lie perpendicular
                    ' to the incoming segment c, rotated by plus or minus 90 degrees.
                    If C > 0! Then
                        ' The first point gets no incoming handle and the last no outgoing one.
                        ' The output therefore has 3*(np-1)+1 points, the layout that
                        ' BezierToCurve steps through by 3.
                        If i > 0 Then
                            Call ForceAddData(x0(i) - ax * B / C, y0(i) - ay * B / C)
                        End If
                        Call ForceAddData(x0(i), y0(i))
                        If i < np - 1 Then
                            Call ForceAddData(x0(i) + ax * B / C, y0(i) + ay * B / C)
                        End If
                    Else
                        C = CSng(Sqrt(cx * cx + cy * cy))
                        If i > 0 Then
                            Call ForceAddData(x0(i) + cy * B / C, y0(i) - cx * B / C)
                        End If
                        Call ForceAddData(x0(i), y0(i))
                        If i < np - 1 Then
                            Call ForceAddData(x0(i) - cy * B / C, y0(i) + cx * B / C)
                        End If
                    End If
                Next i
            Else

                'ç≈èâÇÃî†

                'ç≈èâÇÃì_ÇÃê›íË
                i = 1

                ' For an open figure, the incoming handle of point 1 is computed first, the same
                ' way as in the loop. The result is kept in xc0/yc0 so the first handle can aim at
                ' it.
                cx = x0(i) - x0(i - 1)
                cy = y0(i) - y0(i - 1)
                bx = x0(i + 1) - x0(i)
                by = y0(i + 1) - y0(i)
                ax = x0(i + 1) - x0(i - 1)
                ay = y0(i + 1) - y0(i - 1)
                C = CSng(Sqrt(ax * ax + ay * ay))
                B = (Sqrt(cx * cx + cy * cy) + Sqrt(bx * bx + by * by)) / 8

                If C > 0! Then
                    xc0 = x0(i) - ax * B / C
                    yc0 = y0(i) - ay * B / C
                Else
                    C = CSng(Sqrt(cx * cx + cy * cy))
                    xc0 = x0(i) + cy * B / C
                    yc0 = y0(i) - cx * B / C
                End If

                'ç≈èâÇÃî†ÇÃê›íË
                ax = x0(1) - x0(0)
                ' The first handle leaves point 0 toward xc0/yc0, with a length of a quarter of
                ' the first segment. For (0,0),(10,0),(20,0): xc0=(7.5,0) and B=2.5, giving a
                ' handle at (2.5,0).
                ay = y0(1) - y0(0)
                B = CSng((Sqrt(ax * ax + ay * ay) / 4))
                cx = xc0 - x0(0)
                cy = yc0 - y0(0)
                C = CSng(Sqrt(cx * cx + cy * cy))
                Call ForceAddData(x0(0), y0(0))
                Call ForceAddData(x0(0) + cx * B / C, y0(0) + cy * B / C)

                'íÜä‘ÇÃî†ÇÃê›íË
                For i = 1 To np - 2
                    cx = x0(i) - x0(i - 1)
                    cy = y0(i) - y0(i - 1)
                    bx = x0(i + 1) - x0(i)
                    by = y0(i + 1) - y0(i)
                    ax = x0(i + 1) - x0(i - 1)
                    ay = y0(i + 1) - y0(i - 1)
                    C = CSng(Sqrt(ax * ax + ay * ay))
                    B = (Sqrt(cx * cx + cy * cy) + Sqrt(bx * bx + by * by)) / 8
                    If C > 0! Then
                        Call ForceAddData(x0(i) - ax * B / C, y0(i) - ay * B / C)
                        Call ForceAddData(x0(i), y0(i))
                        Call ForceAddData(x0(i) + ax * B / C, y0(i) + ay * B / C)
                    Else
                        C = CSng(Sqrt(cx * cx + cy * cy))
                        Call ForceAddData(x0(i) + cy * B / C, y0(i) - cx * B / C)
                        Call ForceAddData(x0(i), y0(i))
                        Call ForceAddData(x0(i) - cy * B / C, y0(i) + cx * B / C)
                    End If
                Next i


                'ç≈å„ÇÃî†

                'ç≈å„ÇÃì_ÇÃê›íË
                i = np - 2
                ' Mirrors the start: this computes the outgoing handle of point np-2, which the
                ' last handle will aim at.
                cx = x0(i) - x0(i - 1)
                cy = y0(i) - y0(i - 1)
                bx = x0(i + 1) - x0(i)
                by = y0(i + 1) - y0(i)
                ax = x0(i + 1) - x0(i - 1)
                ay = y0(i + 1) - y0(i - 1)
                C = CSng(Sqrt(ax * ax + ay * ay))
                B = (Sqrt(cx * cx + cy * cy) + Sqrt(bx * bx + by * by)) / 8

                If C > 0! Then
                    xc0 = x0(i) + ax * B / C
                    yc0 = y0(i) + ay * B / C
                Else
                    C = CSng(Sqrt(cx * cx + cy * cy))
                    xc0 = x0(i) - cy * B / C
                    yc0 = y0(i) + cx * B / C
                End If


                ' The last handle sits a quarter of the final segment's length from the end point,
                ' toward xc0/yc0. It is added before the end point to keep the handle-point order.
                cx = x0(np - 2) - x0(np - 1)
                cy = y0(np - 2) - y0(np - 1)
                B = CSng((Sqrt(cx * cx + cy * cy) / 4))
                cx = xc0 - x0(np - 1)
                cy = yc0 - y0(np - 1)
                C = CSng(Sqrt(cx * cx + cy * cy))
                Call ForceAddData(x0(np - 1) + cx * B / C, y0(np - 1) + cy * B / C)
                Call ForceAddData(x0(np - 1), y0(np - 1))
            End If
        Else

            ' dxlim is True when x and y both increase or both decrease from point 0 to point 1.
            ' The VECTOR_BACKWARD bit of UseVector inverts it, which bows the curve to the other
            ' side.
            If x0(1) > x0(0) Then
                dxlim = (y0(1) > y0(0))
            Else
                dxlim = (y0(1) < y0(0))
            End If
            If ((UseVector And VectorStyleConstants.VECTOR_BACKWARD) = VectorStyleConstants.VECTOR_BACKWARD) Then
                dxlim = (Not dxlim)
            End If

            ' For a vertical pair, both handles are shifted in x by half the y difference, and
            ' dxlim is not used. For (0,0) to (0,10), the handles are (5,0) and (5,10).
            If x0(0) = x0(1) Then
                Call ForceAddData(x0(0), y0(0))
                Call ForceAddData(x0(0) + (y0(1) - y0(0)) / 2, y0(0))
                Call ForceAddData(x0(1) + (y0(1) - y0(0)) / 2, y0(1))
                Call ForceAddData(x0(1), y0(1))
            ElseIf y0(0) = y0(1) Then
                Call ForceAddData(x0(0), y0(0))
                Call ForceAddData(x0(0), y0(0) - (x0(1) - x0(0)) / 2)
                Call ForceAddData(x0(1), y0(1) - (x0(1) - x0(0)) / 2)
                Call ForceAddData(x0(1), y0(1))
            Else
                ' The handles are placed along one axis from the start and the other axis into the
                ' end, at a fixed fraction of dx and dy. For (0,0) to (10,10) with dxlim True, the
                ' handles are about (5.52,0) and (10,4.48).
                If dxlim Then
                    Call ForceAddData(x0(0), y0(0))
                    Call ForceAddData(CSng(x0(0) + (x0(1) - x0(0)) * 0.5522847498), y0(0))
                    Call ForceAddData(x0(1), CSng(y0(1) - (y0(1) - y0(0)) * 0.5522847498))
                    Call ForceAddData(x0(1), y0(1))
                Else
                    Call ForceAddData(x0(0), y0(0))
                    Call ForceAddData(x0(0), CSng(y0(0) + (y0(1) - y0(0)) * 0.5522847498))
                    Call ForceAddData(CSng(x0(1) - (x0(1) - x0(0)) * 0.5522847498), y0(1))
                    Call ForceAddData(x0(1), y0(1))
                End If
            End If
        End If
        CalcPoints(False)
    End Sub

    ''' <summary>
    ''' The shift is computed once from this figure's MinX2, not the head's, and every figure from
    ''' MfHead onward moves by it. With MinX2 30 and X 10, each figure moves by -20.
    ''' </summary>
    Public Sub LeftAlign(ByVal X As Single)
        Dim dX0 As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            dX0 = X - MinX2
            Dim v1 As MfMake
            v1 = MfHead
            Dim v0 As MfMake
            While Not (v1 Is Nothing)
                v0 = v1
                v0.OffsetData(dX0, 0!)
                v0.Operated = True
                v1 = v1.MfNext

            End While
        End If
    End Sub

    ''' <summary>
    ''' Same walk as LeftAlign, but this figure's MaxX2 is what lands on X.
    ''' </summary>
    Public Sub RightAlign(ByVal X As Single)
        Dim dX0 As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            dX0 = X - MaxX2
            Dim v1 As MfMake
            v1 = MfHead
            Dim v0 As MfMake
            While Not (v1 Is Nothing)
                v0 = v1
                v0.OffsetData(dX0, 0!)
                v0.Operated = True
                v1 = v1.MfNext

            End While
        End If
    End Sub

    ''' <summary>
    ''' The midpoint of MinX2 and MaxX2 is moved to X. With an extent of 10 to 50 and X 100, every
    ''' figure moves by +70.
    ''' </summary>
    Public Sub CenterAlign(ByVal X As Single)
        Dim X0 As Single
        Dim dX0 As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            X0 = (MinX2 + MaxX2) / 2
            dX0 = X - X0
            Dim v1 As MfMake
            v1 = MfHead
            Dim v0 As MfMake
            While Not (v1 Is Nothing)
                v0 = v1
                v0.OffsetData(dX0, 0!)
                v0.Operated = True
                v1 = v1.MfNext

            End While
        End If
    End Sub

    ''' <summary>
    ''' MinY2 is moved onto Y. The shift is applied to y only, and the whole chain is marked
    ''' Operated.
    ''' </summary>
    Public Sub TopAlign(ByVal Y As Single)
        Dim dY0 As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            dY0 = Y - MinY2
            Dim v1 As MfMake
            v1 = MfHead
            Dim v0 As MfMake
            While Not (v1 Is Nothing)
                v0 = v1
                v0.OffsetData(0!, dY0)
                v0.Operated = True
                v1 = v1.MfNext
            End While
        End If
    End Sub

    ''' <summary>
    ''' MaxY2 is moved onto Y for every figure in the chain.
    ''' </summary>
    Public Sub BottomAlign(ByVal Y As Single)
        Dim dY0 As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            dY0 = Y - MaxY2
            Dim v1 As MfMake
            v1 = MfHead
            Dim v0 As MfMake
            While Not (v1 Is Nothing)
                v0 = v1
                v0.OffsetData(0!, dY0)
                v0.Operated = True
                v1 = v1.MfNext
            End While
        End If
    End Sub

    ''' <summary>
    ''' The vertical midpoint of MinY2 and MaxY2 is moved onto Y.
    ''' </summary>
    Public Sub MiddleAlign(ByVal Y As Single)
        Dim Y0 As Single
        Dim dY0 As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            Y0 = (MinY2 + MaxY2) / 2
            dY0 = Y - Y0
            Dim v1 As MfMake
            v1 = MfHead
            Dim v0 As MfMake
            While Not (v1 Is Nothing)
                v0 = v1
                v0.OffsetData(0!, dY0)
                v0.Operated = True
                v1 = v1.MfNext
            End While
        End If
    End Sub

    ''' <summary>
    ''' Scales x about MinX2, so the left edge stays put, by vWidth over the current width. Scaling
    ''' a width of 40 to 100 gives a factor of 2.5. A zero width cannot be scaled, so the figure is
    ''' only marked Operated.
    ''' </summary>
    Public Sub AlignWidth(ByVal vWidth As Single)
        Dim X0, w0, scw As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            X0 = MinX2
            w0 = MaxX2 - X0
            If w0 <> 0 Then
                scw = vWidth / w0
                ZoomX(X0, scw)
            Else
                Operated = True '21.2.16
            End If
        End If
    End Sub

    ''' <summary>
    ''' Anchors the scale at MaxX2, so the right edge stays fixed while the left edge moves.
    ''' </summary>
    Public Sub AlignWidthRight(ByVal vWidth As Single)
        Dim X0, w0, scw As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            X0 = MaxX2
            w0 = X0 - MinX2
            If w0 <> 0 Then
                scw = vWidth / w0
                ZoomX(X0, scw)
            Else
                Operated = True '21.2.16
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales y about MinY2 by vHeight over the current height. A zero height only sets Operated.
    ''' </summary>
    Public Sub AlignHeight(ByVal vHeight As Single)
        Dim Y0, h0, sch As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            Y0 = MinY2
            h0 = MaxY2 - Y0
            If h0 <> 0 Then
                sch = vHeight / h0
                ZoomY(Y0, sch)
            Else
                Operated = True '21.2.16
            End If
        End If
    End Sub

    ''' <summary>
    ''' Anchors at MaxY2, so that edge stays fixed while the MinY2 edge moves.
    ''' </summary>
    Public Sub AlignHeightBottom(ByVal vHeight As Single)
        Dim Y0, h0, sch As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            Y0 = MaxY2
            h0 = Y0 - MinY2
            If h0 <> 0 Then
                sch = vHeight / h0
                ZoomY(Y0, sch)
            Else
                Operated = True '21.2.16
            End If
        End If
    End Sub

    ''' <summary>
    ''' Anchored at MinX2 and MinY2. Both axes are scaled only when both extents are nonzero. A zero
    ''' extent leaves that axis unscaled, and if both are zero the figure is only marked Operated.
    ''' </summary>
    Public Sub AlignSize(ByVal vWidth As Single, ByVal vHeight As Single)
        Dim X0, w0, scw, Y0, h0, sch As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            X0 = MinX2
            w0 = MaxX2 - X0
            Y0 = MinY2
            h0 = MaxY2 - Y0
            If w0 <> 0! Then
                If h0 <> 0! Then
                    scw = vWidth / w0
                    sch = vHeight / h0
                    Zoom(X0, Y0, scw, sch)
                Else
                    scw = vWidth / w0
                    ZoomX(X0, scw)
                End If
            Else
                If h0 <> 0! Then
                    sch = vHeight / h0
                    ZoomY(Y0, sch)
                Else
                    Operated = True '21.2.16
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same choice of axes as AlignSize, but y is anchored at MaxY2.
    ''' </summary>
    Public Sub AlignSizeBottom(ByVal vWidth As Single, ByVal vHeight As Single)
        Dim X0, w0, scw, Y0, h0, sch As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            X0 = MinX2
            w0 = MaxX2 - X0
            Y0 = MaxY2
            h0 = Y0 - MinY2
            If w0 <> 0! Then
                If h0 <> 0! Then
                    scw = vWidth / w0
                    sch = vHeight / h0
                    Zoom(X0, Y0, scw, sch)
                Else
                    scw = vWidth / w0
                    ZoomX(X0, scw)
                End If
            Else
                If h0 <> 0! Then
                    sch = vHeight / h0
                    ZoomY(Y0, sch)
                Else
                    Operated = True '21.2.16
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same choice of axes as AlignSize, but x is anchored at MaxX2.
    ''' </summary>
    Public Sub AlignSizeRight(ByVal vWidth As Single, ByVal vHeight As Single)
        Dim X0, w0, scw, Y0, h0, sch As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            X0 = MaxX2
            w0 = X0 - MinX2
            Y0 = MinY2
            h0 = MaxY2 - Y0
            If w0 <> 0! Then
                If h0 <> 0! Then
                    scw = vWidth / w0
                    sch = vHeight / h0
                    Zoom(X0, Y0, scw, sch)
                Else
                    scw = vWidth / w0
                    ZoomX(X0, scw)
                End If
            Else
                If h0 <> 0! Then
                    sch = vHeight / h0
                    ZoomY(Y0, sch)
                Else
                    Operated = True '21.2.16
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Anchored at MaxX2 and MaxY2, with the same zero-extent handling as AlignSize.
    ''' </summary>
    Public Sub AlignSizeRightBottom(ByVal vWidth As Single, ByVal vHeight As Single)
        Dim X0, w0, scw, Y0, h0, sch As Single
        If Not (Operated Or FigType = FigTypeConstants.FIG_DATASOURCE) Then
            X0 = MaxX2
            w0 = X0 - MinX2
            Y0 = MaxY2
            h0 = Y0 - MinY2
            If w0 <> 0! Then
                If h0 <> 0! Then
                    scw = vWidth / w0
                    sch = vHeight / h0
                    Zoom(X0, Y0, scw, sch)
                Else
                    scw = vWidth / w0
                    ZoomX(X0, scw)
                End If
            Else
                If h0 <> 0! Then
                    sch = vHeight / h0
                    ZoomY(Y0, sch)
                Else
                    Operated = True '21.2.16
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' These four tests only report whether the matching link is set.
    ''' </summary>
    Public Function HasOldParent() As Boolean
        HasOldParent = Not (MfOldParent Is Nothing)
    End Function
    Public Function HasParent() As Boolean
        HasParent = Not (MfParent Is Nothing)
    End Function
    Public Function HasNext() As Boolean
        HasNext = Not (MfNext Is Nothing)
    End Function
    Public Function HasPrev() As Boolean
        HasPrev = Not (MfPrev Is Nothing)
    End Function
    ''' <summary>
    ''' An empty caption returns zeros without creating or clearing sctl. Otherwise sctl is created
    ''' on first use and cleared, then the text is rendered unwrapped at scale sc.
    ''' pubInConvertToLine or a non-EMF output selects TextOutEx2; otherwise GTextOutEx2 is used.
    ''' CInt rounds the extents, with halves going to the even integer.
    ''' </summary>
    Public Sub TextSize(ByRef nWidth As Integer, ByRef nHeight As Integer, Optional ByRef sc As Single = 1)
        If String.IsNullOrEmpty(Caption) Then
            nWidth = 0
            nHeight = 0 '22.6.7
            Exit Sub
        End If
        If sctl Is Nothing Then sctl = New MfStr
        With sctl
            .Clear()
            If pubInConvertToLine = True Or pubOutEMF = False Then
                TextOutEx2(0, Caption & "<", FontSize, sc, False)
            Else
                GTextOutEx2(0, Caption & "<", FontSize, sc, False)
            End If
            nWidth = CInt(.GetMaxW()) '23.12.6
            nHeight = CInt(.GetMaxH()) '23.12.6
        End With
    End Sub

    ''' <summary>
    ''' Measures the same way as TextSize and also reads the last code and last character from sctl.
    ''' With an empty caption, nCode and nChar are left as the caller passed them.
    ''' </summary>
    Public Sub TextSizeAndLastChar(ByRef nWidth As Integer, ByRef nHeight As Integer, ByRef nCode As Integer, ByRef nChar As Integer, Optional ByRef sc As Single = 1)
        If String.IsNullOrEmpty(Caption) Then
            nWidth = 0
            nHeight = 0 '22.6.7
            Exit Sub
        End If
        If sctl Is Nothing Then sctl = New MfStr
        With sctl
            .Clear()
            If pubInConvertToLine = True Or pubOutEMF = False Then
                TextOutEx2(0, Caption & "<", FontSize, sc, False)
            Else
                GTextOutEx2(0, Caption & "<", FontSize, sc, False)
            End If
            nWidth = CInt(.GetMaxW())
            nHeight = CInt(.GetMaxH())
            nCode = .LastCode()
            nChar = .LastChar()
        End With
    End Sub

    ''' <summary>
    ''' Like TextSize, plus nHead taken from the measurer's minimum height. All three outputs are
    ''' zeroed for an empty caption.
    ''' </summary>
    Public Sub TextSize2(ByRef nWidth As Integer, ByRef nHeight As Integer, ByRef nHead As Integer, Optional ByRef sc As Single = 1)
        If String.IsNullOrEmpty(Caption) Then
            nWidth = 0
            nHeight = 0 '22.6.7
            nHead = 0
            Exit Sub
        End If
        If sctl Is Nothing Then sctl = New MfStr
        With sctl
            .Clear()
            If pubInConvertToLine = True Or pubOutEMF = False Then
                TextOutEx2(0, Caption & "<", FontSize, sc, False)
            Else
                GTextOutEx2(0, Caption & "<", FontSize, sc, False)
            End If
            nWidth = CInt(.GetMaxW()) '23.12.6
            nHeight = CInt(.GetMaxH()) '23.12.6
            nHead = CInt(.GetMinH()) '23.12.6
        End With
    End Sub

    ''' <summary>
    ''' Len(Caption) is nonzero exactly when Caption has text; under Option Strict Off it is tested
    ''' as a Boolean. The wrap width and height come from the current box extents and are set before
    ''' rendering with wrapping on at scale 1. The results are returned as Single without rounding.
    ''' </summary>
    Public Sub TextSizeWrapped(ByRef vWidth As Single, ByRef vHeight As Single)
        If Len(Caption) Then
            If sctl Is Nothing Then sctl = New MfStr
            With sctl
                .Clear()
                .tw = dxmax - dxmin
                .th = dymax - dymin
                If pubInConvertToLine = True Or pubOutEMF = False Then
                    TextOutEx2(0, Caption & "<", FontSize, 1!, True)
                Else
                    GTextOutEx2(0, Caption & "<", FontSize, 1!, True)
                End If
                vWidth = .GetMaxW()
                vHeight = .GetMaxH()
            End With
        Else
            vWidth = 0
            vHeight = 0
        End If
    End Sub

    Public Sub AutoCaptionSize()
        Dim nWidth, nHeight As Integer
        Dim haveBase, haveRU, haveLB As Single
        Dim nowBase, nowRU As Single
        Dim dB As Single
        Dim minLU, maxRU, maxRB, minLB As Single
        ' Resizing happens only for a non-empty caption in autosize mode. The text is measured
        ' unwrapped at scale 1.
        If Len(Caption) <> 0 Then
            If WrapMode = WrapModeConstants.WRAP_AUTOSIZE Then
                If sctl Is Nothing Then sctl = New MfStr
                With sctl
                    .Clear()
                    If pubInConvertToLine = True Or pubOutEMF = False Then
                        TextOutEx2(0, Caption & "<", FontSize, 1!, False)
                    Else
                        GTextOutEx2(0, Caption & "<", FontSize, 1!, False)
                    End If
                    nWidth = CInt(.GetMaxW()) '23.12.6 CInt ÇÃí«â¡
                    nHeight = CInt(.GetMaxH()) '23.12.6
                End With
                ' åvéZÇÕÅAäÓñ{ã@î\
                '                              äÓñ{ectlêÆì_åyêÆ
                '                                              äÓñ{ectlêÆì_åy   LU            RU
                '                                              äÓñ{ectlêÆì_åy      +--------+
                '                                              äÓñ{ectlêÆì_åy o    |        |
                '                                              äÓñ{ectlêÆì_åy TEXT |        |
                '            LB              RB                äÓñ{ectlêÆì_åy      +--------+
                If FontEscapement = 0 Then
                    ' Corners 0 and 3 share one x and corners 1 and 2 the other. Whichever x is
                    ' smaller stays, and the larger side becomes that x plus the width. dxmax
                    ' follows the moved side.
                    If dx(1) > dx(0) Then
                        dx(1) = dx(0) + nWidth
                        dx(2) = dx(1)
                        dxmax = dx(1)
                    Else
                        dx(0) = dx(1) + nWidth
                        dx(3) = dx(0)
                        dxmax = dx(0)
                    End If
                    ' Corners 0 and 1 share one y and corners 2 and 3 the other. The smaller y is
                    ' kept, and the other becomes it plus nHeight.
                    If dy(2) > dy(0) Then
                        dy(2) = dy(0) + nHeight
                        dy(3) = dy(2)
                        dymax = dy(2)
                    Else
                        dy(0) = dy(2) + nHeight
                        dy(1) = dy(0)
                        dymax = dy(0)
                    End If
                Else
                    ' The four corners of the text rectangle, at plus or minus half the width and
                    ' height, are rotated. The min and max of the rotated x and y are tracked. In
                    ' the end maxRB holds the smallest rotated y and minLB the largest. The box
                    ' therefore gets width |cos|*w + |sin|*h and height |sin|*w + |cos|*h. With
                    ' Cos 0 and Sin 1, a 100 by 20 text gives a 20 by 100 box.
                    haveBase = Cos(FontEscapement * 0.017453292519943295)
                    haveRU = Sin(FontEscapement * 0.017453292519943295)
                    dB = 0.5 * nWidth
                    haveLB = -0.5 * nHeight
                    minLU = haveBase * dB + haveRU * haveLB
                    maxRB = -haveRU * dB + haveBase * haveLB
                    maxRU = minLU
                    minLB = maxRB
                    haveLB = -haveLB
                    nowBase = haveBase * dB + haveRU * haveLB
                    nowRU = -haveRU * dB + haveBase * haveLB
                    If nowBase < minLU Then minLU = nowBase
                    If nowBase > maxRU Then maxRU = nowBase
                    If nowRU < maxRB Then maxRB = nowRU
                    If nowRU > minLB Then minLB = nowRU
                    dB = -dB
                    nowBase = haveBase * dB + haveRU * haveLB
                    nowRU = -haveRU * dB + haveBase * haveLB
                    If nowBase < minLU Then minLU = nowBase
                    If nowBase > maxRU Then maxRU = nowBase
                    If nowRU < maxRB Then maxRB = nowRU
                    If nowRU > minLB Then minLB = nowRU
                    haveLB = -haveLB
                    nowBase = haveBase * dB + haveRU * haveLB
                    nowRU = -haveRU * dB + haveBase * haveLB
                    If nowBase < minLU Then minLU = nowBase
                    If nowBase > maxRU Then maxRU = nowBase
                    If nowRU < maxRB Then maxRB = nowRU
                    If nowRU > minLB Then minLB = nowRU
                    ' The bounding extents are applied with the same keep-the-smaller-edge rule as
                    ' the unrotated case.
                    If dx(1) > dx(0) Then
                        dx(1) = dx(0) + (maxRU - minLU)
                        dx(2) = dx(1)
                        dxmax = dx(1)
                    Else
                        dx(0) = dx(1) + (maxRU - minLU)
                        dx(3) = dx(0)
                        dxmax = dx(0)
                    End If
                    If dy(2) > dy(0) Then
                        dy(2) = dy(0) + (minLB - maxRB)
                        dy(3) = dy(2)
                        dymax = dy(2)
                    Else
                        dy(0) = dy(2) + (minLB - maxRB)
                        dy(1) = dy(0)
                        dymax = dy(0)
                    End If
                End If
                ' Recomputes points from the updated corners so the resized box takes effect.
                CalcPoints(False)
            End If
        End If
    End Sub
End Class
