' Previews the drag of one control point of a figure: it draws rubber-band outlines and handle
' circles at the zoomed position and leaves the stored points unchanged. A figure whose type is at
' or beyond FIG_RECTANGLE is treated as a box spanned by points 0 and 2; handles 0 to 7 reshape
' that box, and the ordered result is left in PosX1, PosY1, PosX2 and PosY2. Any other figure is a
' chain of dn points in dx/dy, drawn as straight segments or, when FundType is "bezier", as
' anchors at every third index with handles between them. Dragging the first or last point of a
' chain also asks the neighbouring figure (MfPrev/MfNext, or MfTail/MfHead across a closed list)
' to preview its shared end point, with Internal set so that the call does not bounce back. Both
' overloads run the same logic: one draws through the Box, Circ, Line0 and GuideColorLine helpers
' on phdc, the other on a Graphics with the caller's pen and brush.
Partial Friend Class MfMake

    ''' <summary>
    ''' X and Y are in unzoomed figure units, and every drawn coordinate is multiplied by
    ''' ZoomCanvas. nIndex can be a box handle 0 to 7, a stored chain point, dn or dn+1 for a point
    ''' past the stored ones, or -99 for this chain's last point.
    ''' </summary>
    Public Sub ShowMovePoint(ByVal phdc As Integer, ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single, Optional ByRef Internal As Boolean = False)
        Dim xx1 As Single, yy1 As Single, xx2 As Single, yy2 As Single
        Dim ux As Single, uy As Single

        ' Data-source figures have no draggable points, so nothing is drawn and the Pos bounds
        ' keep their earlier values.
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        ' Start from the figure's stored extents. Only the box branch replaces them, so for chains
        ' the bounds stay those of the unmoved figure.
        PosX1 = dxmin
        PosX2 = dxmax
        PosY1 = dymin
        PosY2 = dymax

        ' Box-like figures: the opposite corners are points 0 and 2, and the dragged handle
        ' overrides only the coordinates it controls.
        If FigType >= FigTypeConstants.FIG_RECTANGLE Then
            xx1 = dx(0)
            yy1 = dy(0)
            xx2 = dx(2)
            yy2 = dy(2)
            ' Handles 0 to 3 are the corners (xx1,yy1), (xx2,yy1), (xx2,yy2), (xx1,yy2) and move
            ' both coordinates. Handles 4 and 5 move only yy1 or yy2, and 6 and 7 move only xx1 or
            ' xx2. Any other index previews the unchanged box.
            Select Case nIndex
                Case 0
                    xx1 = X
                    yy1 = Y
                Case 1
                    xx2 = X
                    yy1 = Y
                Case 2
                    xx2 = X
                    yy2 = Y
                Case 3
                    xx1 = X
                    yy2 = Y
                Case 4
                    yy1 = Y
                Case 5
                    yy2 = Y
                Case 6
                    xx1 = X
                Case 7
                    xx2 = X
            End Select
            ' Dragging past the opposite side flips the box, so the bounds are stored ordered.
            ' Example: with points at x 10 and 50, handle 6 dragged to 60 gives xx1 60 and xx2 50,
            ' hence PosX1 50 and PosX2 60.
            If xx1 < xx2 Then
                PosX1 = xx1
                PosX2 = xx2
            Else
                PosX1 = xx2
                PosX2 = xx1
            End If
            If yy1 < yy2 Then
                PosY1 = yy1
                PosY2 = yy2
            Else
                PosY1 = yy2
                PosY2 = yy1
            End If

            ' When width and height differ by less than 2 units the box is nearly square. A
            ' 45-degree guide is then drawn from the corner with the smaller x and y, rising in y
            ' by the width. Example: xx1 0, yy1 0, xx2 30, yy2 31 differ by 1, so the guide runs
            ' from (0,0) to (30,30).
            If Math.Abs(Math.Abs(xx2 - xx1) - Math.Abs(yy2 - yy1)) < 2 Then
                If xx1 < xx2 Then
                    If yy1 < yy2 Then
                        GuideColorLine(phdc, ZoomCanvas * xx1, ZoomCanvas * yy1, ZoomCanvas * xx2, ZoomCanvas * (yy1 + (xx2 - xx1)))
                    Else
                        GuideColorLine(phdc, ZoomCanvas * xx1, ZoomCanvas * yy2, ZoomCanvas * xx2, ZoomCanvas * (yy2 + (xx2 - xx1)))
                    End If
                Else
                    If yy1 < yy2 Then
                        GuideColorLine(phdc, ZoomCanvas * xx2, ZoomCanvas * yy1, ZoomCanvas * xx1, ZoomCanvas * (yy1 + (xx1 - xx2)))
                    Else
                        GuideColorLine(phdc, ZoomCanvas * xx2, ZoomCanvas * yy2, ZoomCanvas * xx1, ZoomCanvas * (yy2 + (xx1 - xx2)))
                    End If
                End If
            End If

            ' The outline and the four corner handles are drawn for every box-like figure.
            Box(phdc, ZoomCanvas * xx1, ZoomCanvas * yy1, ZoomCanvas * xx2, ZoomCanvas * yy2)
            Circ(phdc, ZoomCanvas * xx1, ZoomCanvas * yy1, 2)
            Circ(phdc, ZoomCanvas * xx2, ZoomCanvas * yy1, 2)
            Circ(phdc, ZoomCanvas * xx2, ZoomCanvas * yy2, 2)
            Circ(phdc, ZoomCanvas * xx1, ZoomCanvas * yy2, 2)

            ' Edge-midpoint handles are left out only for an isotropic group, which then shows its
            ' corners alone.
            If FigType <> FigTypeConstants.FIG_GROUP OrElse Not Isotropic Then
                Circ(phdc, ZoomCanvas * (xx1 + xx2) / 2, ZoomCanvas * yy1, 2)
                Circ(phdc, ZoomCanvas * (xx1 + xx2) / 2, ZoomCanvas * yy2, 2)
                Circ(phdc, ZoomCanvas * xx1, ZoomCanvas * (yy1 + yy2) / 2, 2)
                Circ(phdc, ZoomCanvas * xx2, ZoomCanvas * (yy1 + yy2) / 2, 2)
            End If
        Else

            ' An index at or past dn is a point not yet stored. Only a line from an existing end
            ' to the cursor is drawn, and neighbouring figures are not touched.
            If nIndex >= dn Then
                If nIndex = dn Then
                    ' When the VECTOR_START_END bits equal VECTOR_END, the new line grows from the
                    ' last point; otherwise it grows from point 0.
                    If (UseVector And VectorStyleConstants.VECTOR_START_END) = VectorStyleConstants.VECTOR_END Then
                        Line0(phdc, ZoomCanvas * dx(dn - 1), ZoomCanvas * dy(dn - 1), ZoomCanvas * X, ZoomCanvas * Y)
                    Else
                        Line0(phdc, ZoomCanvas * dx(0), ZoomCanvas * dy(0), ZoomCanvas * X, ZoomCanvas * Y)
                    End If
                ElseIf nIndex = dn + 1 Then
                    ' dn+1 always extends from the last point. A larger index draws only the
                    ' cursor circle.
                    Line0(phdc, ZoomCanvas * dx(dn - 1), ZoomCanvas * dy(dn - 1), ZoomCanvas * X, ZoomCanvas * Y)
                End If
                Circ(phdc, ZoomCanvas * X, ZoomCanvas * Y, 2)

                Exit Sub
            End If

            ' -99 stands for this chain's last point, so a neighbour can ask for it without
            ' knowing dn.
            If nIndex = -99 Then
                nIndex = dn - 1
            End If

            ' Only the directly dragged figure propagates. Neighbours are called with Internal
            ' True so they draw their shared point without calling back; otherwise two joined
            ' figures would recurse into each other endlessly.
            If Not Internal Then
                ' Point 0 is shared with the previous figure's end or, for the first figure of a
                ' closed list, with the tail's end. Box-like neighbours are never joined.
                If nIndex = 0 Then
                    If MfPrev Is Nothing Then
                        If MfHead.Closed AndAlso MfTail.FigType < FigTypeConstants.FIG_RECTANGLE Then
                            MfTail.ShowMovePoint(phdc, -99, X, Y, True) 'chiude la poligonale con il primo punto=ultimo punto
                        End If
                    ElseIf MfPrev.FigType < FigTypeConstants.FIG_RECTANGLE Then
                        MfPrev.ShowMovePoint(phdc, -99, X, Y, True)
                    End If
                End If
                ' The last point is shared with point 0 of the next figure, or of the head when
                ' the list is closed. A one-point chain (dn 1) takes both this branch and the one
                ' above.
                If nIndex = dn - 1 Then
                    If MfNext Is Nothing Then
                        If MfHead.Closed AndAlso MfHead.FigType < FigTypeConstants.FIG_RECTANGLE Then
                            MfHead.ShowMovePoint(phdc, 0, X, Y, True) 'chiude la poligonale con il primo punto=ultimo punto
                        End If
                    ElseIf MfNext.FigType < FigTypeConstants.FIG_RECTANGLE Then
                        MfNext.ShowMovePoint(phdc, 0, X, Y, True)
                    End If
                End If
            End If

            If FundType = "bezier" Then
                ' Reset so that an anchor drag (case 0) always leaves the flag False.
                pubBezierAsymmetric = False

                ' Anchors sit at multiples of 3, so Mod 3 separates an anchor (0), the handle
                ' after an anchor (1) and the handle before one (2).
                Select Case (nIndex Mod 3)
                    Case 0
                        ' An anchor shows straight chords to the anchors three places away on each
                        ' side, not the curve itself.
                        If nIndex > 0 Then
                            Line0(phdc, ZoomCanvas * dx(nIndex - 3), ZoomCanvas * dy(nIndex - 3), ZoomCanvas * X, ZoomCanvas * Y)
                        End If
                        If nIndex < dn - 1 Then
                            Line0(phdc, ZoomCanvas * X, ZoomCanvas * Y, ZoomCanvas * dx(nIndex + 3), ZoomCanvas * dy(nIndex + 3))
                        End If
                    Case 1
                        'nIndex è un punto di tipo Quad con coord. nIndex e quindi è raccordato
                        If nIndex = 1 Then
                            'se punto iniziale libero                 
                            pubBezierAsymmetric = True
                            ' Handle 1 has no handle before it. It is treated as joined only when
                            ' it belongs to a closed curve that is the sole figure in the list and
                            ' NoPeriodic is not set.
                            If MfHead.Closed And MfPrev Is Nothing And MfNext Is Nothing And Not NoPeriodic Then
                                'se punto iniziale fisso e raccordato
                                pubBezierAsymmetric = False
                            End If
                        Else
                            ' Elsewhere the handle counts as joined when the arm from handle
                            ' nIndex-2 to anchor nIndex-1 equals the arm from that anchor to this
                            ' handle, rounded to 3 decimals. Example: handles at x 8 and 12 around
                            ' an anchor at 10 give arms of 2 and 2, so they are symmetric.
                            pubBezierAsymmetric = Math.Round(dx(nIndex) - dx(nIndex - 1), 3) <> Math.Round(dx(nIndex - 1) - dx(nIndex - 2), 3) Or Math.Round(dy(nIndex) - dy(nIndex - 1), 3) <> Math.Round(dy(nIndex - 1) - dy(nIndex - 2), 3)
                        End If
                        ' Holding Shift forces free behaviour for this preview.
                        pubBezierAsymmetric = pubBezierAsymmetric Or ShiftKeyDown()
                        ' A free handle, or a single segment with dn 4, shows only its own arm. A
                        ' joined handle also shows the opposite arm mirrored through the anchor.
                        If pubBezierAsymmetric Or dn = 4 Then
                            Line0(phdc, ZoomCanvas * dx(nIndex - 1), ZoomCanvas * dy(nIndex - 1), ZoomCanvas * X, ZoomCanvas * Y)
                        Else
                            ' Mirror through the anchor: u = 2*anchor - cursor. Example: anchor
                            ' (10,10) and cursor (14,12) give (6,8).
                            ux = 2 * dx(nIndex - 1) - X : uy = 2 * dy(nIndex - 1) - Y
                            Line0(phdc, ZoomCanvas * ux, ZoomCanvas * uy, ZoomCanvas * X, ZoomCanvas * Y)
                            Circ(phdc, ZoomCanvas * ux, ZoomCanvas * uy, 2)
                        End If
                    Case 2
                        'nIndex è un punto di tipo Quad con ordinata relativa nIndex e ascissa a nIndex+3
                        If nIndex = dn - 2 Then
                            'se punto iniziale libero
                            pubBezierAsymmetric = True
                            ' Handle dn-2 is the last handle and has none after it, so the same
                            ' free-or-closed rule applies at the end of the curve.
                            If MfHead.Closed And MfPrev Is Nothing And MfNext Is Nothing And Not NoPeriodic Then
                                'se punto iniziale fisso e raccordato
                                pubBezierAsymmetric = False
                            End If
                        Else
                            ' The same equality test as case 1, made around anchor nIndex+1: this
                            ' handle's arm against the arm from that anchor to handle nIndex+2.
                            pubBezierAsymmetric = Math.Round(dx(nIndex + 1) - dx(nIndex), 3) <> Math.Round(dx(nIndex + 2) - dx(nIndex + 1), 3) Or Math.Round(dy(nIndex + 1) - dy(nIndex), 3) <> Math.Round(dy(nIndex + 2) - dy(nIndex + 1), 3)
                        End If
                        pubBezierAsymmetric = pubBezierAsymmetric Or ShiftKeyDown()
                        If pubBezierAsymmetric Or dn = 4 Then
                            Line0(phdc, ZoomCanvas * X, ZoomCanvas * Y, ZoomCanvas * dx(nIndex + 1), ZoomCanvas * dy(nIndex + 1))
                        ElseIf nIndex < dn - 1 Then
                            ' Mirror through anchor nIndex+1. It is drawn only while this is not
                            ' the last index.
                            ux = 2 * dx(nIndex + 1) - X : uy = 2 * dy(nIndex + 1) - Y
                            Line0(phdc, ZoomCanvas * ux, ZoomCanvas * uy, ZoomCanvas * X, ZoomCanvas * Y)
                            Circ(phdc, ZoomCanvas * ux, ZoomCanvas * uy, 2)
                        End If
                End Select
            Else
                'spezzata
                If nIndex > 0 Then
                    ' Polyline: redraw the segment from the previous point and the one to the next
                    ' point, skipping whichever does not exist at a chain end.
                    Line0(phdc, ZoomCanvas * dx(nIndex - 1), ZoomCanvas * dy(nIndex - 1), ZoomCanvas * X, ZoomCanvas * Y)
                End If
                If nIndex < dn - 1 Then
                    Line0(phdc, ZoomCanvas * X, ZoomCanvas * Y, ZoomCanvas * dx(nIndex + 1), ZoomCanvas * dy(nIndex + 1))
                End If
            End If
            ' The dragged point itself is marked after its lines.
            Circ(phdc, ZoomCanvas * X, ZoomCanvas * Y, 2)
        End If
    End Sub
    ''' <summary>
    ''' The same preview on a Graphics surface. gPen draws lines and outlines, gBrush is handed to
    ''' Circ, and both are passed unchanged to neighbouring figures.
    ''' </summary>
    Public Sub ShowMovePoint(ByVal g As Graphics, ByVal gPen As Pen, ByVal gBrush As Brush, ByVal nIndex As Integer, ByVal X As Single, ByVal Y As Single, Optional ByRef Internal As Boolean = False)
        Dim xx1 As Single, yy1 As Single, xx2 As Single, yy2 As Single
        Dim ux As Single, uy As Single

        ' As in the other overload, data sources draw nothing and leave the Pos bounds untouched.
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        PosX1 = dxmin
        PosX2 = dxmax
        PosY1 = dymin
        PosY2 = dymax

        If FigType >= FigTypeConstants.FIG_RECTANGLE Then
            xx1 = dx(0)
            yy1 = dy(0)
            xx2 = dx(2)
            yy2 = dy(2)
            Select Case nIndex
                Case 0
                    xx1 = X
                    yy1 = Y
                Case 1
                    xx2 = X
                    yy1 = Y
                Case 2
                    xx2 = X
                    yy2 = Y
                Case 3
                    xx1 = X
                    yy2 = Y
                Case 4
                    yy1 = Y
                Case 5
                    yy2 = Y
                Case 6
                    xx1 = X
                Case 7
                    xx2 = X
            End Select
            ' The bounds are ordered exactly as in the phdc overload, so both leave the same Pos
            ' values for the same drag.
            If xx1 < xx2 Then
                PosX1 = xx1
                PosX2 = xx2
            Else
                PosX1 = xx2
                PosX2 = xx1
            End If
            If yy1 < yy2 Then
                PosY1 = yy1
                PosY2 = yy2
            Else
                PosY1 = yy2
                PosY2 = yy1
            End If

            ' The near-square guide appears while the absolute difference of width and height is
            ' under 2. For example, width 40 with height 41.5 qualifies, but width 40 with height
            ' 42 does not.
            If Math.Abs(Math.Abs(xx2 - xx1) - Math.Abs(yy2 - yy1)) < 2 Then
                If xx1 < xx2 Then
                    If yy1 < yy2 Then
                        GuideColorLine(g, ZoomCanvas * xx1, ZoomCanvas * yy1, ZoomCanvas * xx2, ZoomCanvas * (yy1 + (xx2 - xx1)))
                    Else
                        GuideColorLine(g, ZoomCanvas * xx1, ZoomCanvas * yy2, ZoomCanvas * xx2, ZoomCanvas * (yy2 + (xx2 - xx1)))
                    End If
                Else
                    If yy1 < yy2 Then
                        GuideColorLine(g, ZoomCanvas * xx2, ZoomCanvas * yy1, ZoomCanvas * xx1, ZoomCanvas * (yy1 + (xx1 - xx2)))
                    Else
                        GuideColorLine(g, ZoomCanvas * xx2, ZoomCanvas * yy2, ZoomCanvas * xx1, ZoomCanvas * (yy2 + (xx1 - xx2)))
                    End If
                End If
            End If

            Box(g, gPen, ZoomCanvas * xx1, ZoomCanvas * yy1, ZoomCanvas * xx2, ZoomCanvas * yy2)
            Circ(g, gPen, gBrush, ZoomCanvas * xx1, ZoomCanvas * yy1, 2)
            Circ(g, gPen, gBrush, ZoomCanvas * xx2, ZoomCanvas * yy1, 2)
            Circ(g, gPen, gBrush, ZoomCanvas * xx2, ZoomCanvas * yy2, 2)
            Circ(g, gPen, gBrush, ZoomCanvas * xx1, ZoomCanvas * yy2, 2)

            ' The midpoint handles are hidden only for isotropic groups.
            If FigType <> FigTypeConstants.FIG_GROUP OrElse Not Isotropic Then
                Circ(g, gPen, gBrush, ZoomCanvas * (xx1 + xx2) / 2, ZoomCanvas * yy1, 2)
                Circ(g, gPen, gBrush, ZoomCanvas * (xx1 + xx2) / 2, ZoomCanvas * yy2, 2)
                Circ(g, gPen, gBrush, ZoomCanvas * xx1, ZoomCanvas * (yy1 + yy2) / 2, 2)
                Circ(g, gPen, gBrush, ZoomCanvas * xx2, ZoomCanvas * (yy1 + yy2) / 2, 2)
            End If
        Else

            ' Points past dn: g.DrawLine replaces Line0, but the choice of starting point is
            ' unchanged.
            If nIndex >= dn Then
                If nIndex = dn Then
                    If (UseVector And VectorStyleConstants.VECTOR_START_END) = VectorStyleConstants.VECTOR_END Then
                        g.DrawLine(gPen, ZoomCanvas * dx(dn - 1), ZoomCanvas * dy(dn - 1), ZoomCanvas * X, ZoomCanvas * Y)
                    Else
                        g.DrawLine(gPen, ZoomCanvas * dx(0), ZoomCanvas * dy(0), ZoomCanvas * X, ZoomCanvas * Y)
                    End If
                ElseIf nIndex = dn + 1 Then
                    g.DrawLine(gPen, ZoomCanvas * dx(dn - 1), ZoomCanvas * dy(dn - 1), ZoomCanvas * X, ZoomCanvas * Y)
                End If
                Circ(g, gPen, gBrush, ZoomCanvas * X, ZoomCanvas * Y, 2)

                Exit Sub
            End If

            ' The last-point request from a neighbour resolves to dn-1 here as well.
            If nIndex = -99 Then
                nIndex = dn - 1
            End If

            ' Neighbours receive Internal True, so propagation stops after one step.
            If Not Internal Then
                If nIndex = 0 Then
                    If MfPrev Is Nothing Then
                        If MfHead.Closed AndAlso MfTail.FigType < FigTypeConstants.FIG_RECTANGLE Then
                            ' On a closed list the tail's last point and this first point
                            ' coincide, so both move together in the preview.
                            MfTail.ShowMovePoint(g, gPen, gBrush, -99, X, Y, True) 'chiude la poligonale con il primo punto=ultimo punto
                        End If
                    ElseIf MfPrev.FigType < FigTypeConstants.FIG_RECTANGLE Then
                        MfPrev.ShowMovePoint(g, gPen, gBrush, -99, X, Y, True)
                    End If
                End If
                If nIndex = dn - 1 Then
                    If MfNext Is Nothing Then
                        If MfHead.Closed AndAlso MfHead.FigType < FigTypeConstants.FIG_RECTANGLE Then
                            MfHead.ShowMovePoint(g, gPen, gBrush, 0, X, Y, True) 'chiude la poligonale con il primo punto=ultimo punto
                        End If
                    ElseIf MfNext.FigType < FigTypeConstants.FIG_RECTANGLE Then
                        MfNext.ShowMovePoint(g, gPen, gBrush, 0, X, Y, True)
                    End If
                End If
            End If

            If FundType = "bezier" Then
                pubBezierAsymmetric = False

                ' Anchor, following handle and preceding handle, by index Mod 3.
                Select Case (nIndex Mod 3)
                    Case 0
                        If nIndex > 0 Then
                            g.DrawLine(gPen, ZoomCanvas * dx(nIndex - 3), ZoomCanvas * dy(nIndex - 3), ZoomCanvas * X, ZoomCanvas * Y)
                        End If
                        If nIndex < dn - 1 Then
                            g.DrawLine(gPen, ZoomCanvas * X, ZoomCanvas * Y, ZoomCanvas * dx(nIndex + 3), ZoomCanvas * dy(nIndex + 3))
                        End If
                    Case 1
                        'nIndex è un punto di tipo Quad con coord. nIndex e quindi è raccordato
                        If nIndex = 1 Then
                            'se punto iniziale libero                 
                            pubBezierAsymmetric = True
                            If MfHead.Closed And MfPrev Is Nothing And MfNext Is Nothing And Not NoPeriodic Then
                                'se punto iniziale fisso e raccordato
                                pubBezierAsymmetric = False
                            End If
                        Else
                            ' Joined when both arms around anchor nIndex-1 match to 3 decimals.
                            ' Shift then overrides this below.
                            pubBezierAsymmetric = Math.Round(dx(nIndex) - dx(nIndex - 1), 3) <> Math.Round(dx(nIndex - 1) - dx(nIndex - 2), 3) Or Math.Round(dy(nIndex) - dy(nIndex - 1), 3) <> Math.Round(dy(nIndex - 1) - dy(nIndex - 2), 3)
                        End If
                        pubBezierAsymmetric = pubBezierAsymmetric Or ShiftKeyDown()
                        If pubBezierAsymmetric Or dn = 4 Then
                            g.DrawLine(gPen, ZoomCanvas * dx(nIndex - 1), ZoomCanvas * dy(nIndex - 1), ZoomCanvas * X, ZoomCanvas * Y)
                        Else
                            ' Mirror example: anchor (0,5) and cursor (3,9) give (-3,1).
                            ux = 2 * dx(nIndex - 1) - X : uy = 2 * dy(nIndex - 1) - Y
                            g.DrawLine(gPen, ZoomCanvas * ux, ZoomCanvas * uy, ZoomCanvas * X, ZoomCanvas * Y)
                            Circ(g, gPen, gBrush, ZoomCanvas * ux, ZoomCanvas * uy, 2)
                        End If
                    Case 2
                        'nIndex è un punto di tipo Quad con ordinata relativa nIndex e ascissa a nIndex+3
                        If nIndex = dn - 2 Then
                            'se punto iniziale libero
                            pubBezierAsymmetric = True
                            If MfHead.Closed And MfPrev Is Nothing And MfNext Is Nothing And Not NoPeriodic Then
                                'se punto iniziale fisso e raccordato
                                pubBezierAsymmetric = False
                            End If
                        Else
                            ' The arm test for a preceding handle, made around anchor nIndex+1.
                            pubBezierAsymmetric = Math.Round(dx(nIndex + 1) - dx(nIndex), 3) <> Math.Round(dx(nIndex + 2) - dx(nIndex + 1), 3) Or Math.Round(dy(nIndex + 1) - dy(nIndex), 3) <> Math.Round(dy(nIndex + 2) - dy(nIndex + 1), 3)
                        End If
                        pubBezierAsymmetric = pubBezierAsymmetric Or ShiftKeyDown()
                        If pubBezierAsymmetric Or dn = 4 Then
                            g.DrawLine(gPen, ZoomCanvas * X, ZoomCanvas * Y, ZoomCanvas * dx(nIndex + 1), ZoomCanvas * dy(nIndex + 1))
                        ElseIf nIndex < dn - 1 Then
                            ux = 2 * dx(nIndex + 1) - X : uy = 2 * dy(nIndex + 1) - Y
                            g.DrawLine(gPen, ZoomCanvas * ux, ZoomCanvas * uy, ZoomCanvas * X, ZoomCanvas * Y)
                            Circ(g, gPen, gBrush, ZoomCanvas * ux, ZoomCanvas * uy, 2)
                        End If
                End Select
            Else
                'spezzata
                If nIndex > 0 Then
                    ' The straight-segment branch redraws the segments on both sides of the point
                    ' wherever a neighbouring point exists.
                    g.DrawLine(gPen, ZoomCanvas * dx(nIndex - 1), ZoomCanvas * dy(nIndex - 1), ZoomCanvas * X, ZoomCanvas * Y)
                End If
                If nIndex < dn - 1 Then
                    g.DrawLine(gPen, ZoomCanvas * X, ZoomCanvas * Y, ZoomCanvas * dx(nIndex + 1), ZoomCanvas * dy(nIndex + 1))
                End If
            End If
            ' The cursor circle is drawn last, over any lines ending there.
            Circ(g, gPen, gBrush, ZoomCanvas * X, ZoomCanvas * Y, 2)
        End If
    End Sub
End Class
