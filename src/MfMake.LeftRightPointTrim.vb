' Trims, clamps and deletes the points of line and curve figures against a vertical x boundary,
' editing the shared dx/dy arrays and the count dn directly. Data-source figures are skipped.
' Groups with an empty FundType forward each call to their Children. For the y-selective modes
' 1–3, the trim and delete functions first require y to be monotone and reverse a descending list
' into ascending order. They then pick an index window by comparing y with yValue and
' yValue+yValue2, edit inside it, and reverse the points back. Point shifts use RtlMoveMemorySS
' with byte counts of 4 per Single, and each routine finishes with RemoveOverwrappedPoints or
' CalcPoints(False).
Option Strict Off
Option Explicit On

Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Friend Class MfMake

	''' <summary>
	''' Point arrays grow in blocks of BIN100. When dn reaches a multiple of 100, ReDim Preserve to
	''' dn + BIN99 gives 100 more slots; for example dn = 100 gives upper bound 199.
	''' </summary>
    '----------------------------------------------------
    '    Member for Children object
    'added to change error message and flexibility

    Public Function LeftTrimPoints(ByVal xLeft As Single, ByVal nMode As Integer, ByVal yValue As Single, ByVal yValue2 As Single) As Integer
        ' Cuts away the part of a line or curve lying at or left of xLeft. A run of points left of
        ' the boundary collapses, its last point moves to the crossing at xLeft, and a crossing
        ' point is inserted where the path passes from right to left. Returns 1, with the points
        ' untouched, when a y-selective mode finds y not monotone or the first and last y equal.
        ' Otherwise it returns 0.
        Dim nw As Integer, n As Integer
        Dim np1 As Integer, np2 As Integer, nbuf As Integer
        Dim n0 As Integer
        Dim lFirstHidden As Boolean
        Dim wx() As Single, wy() As Single
        Dim child As MfMake
        Dim nEdge As Integer

        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
        ' Mode 3 selects a band of height yValue2 above yValue, so a zero height selects nothing.
        If nMode = 3 AndAlso yValue2 = 0.0! Then Exit Function

        ' Container groups trim every child, and the last child reporting a non-zero code decides
        ' the result.
        If FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each child In Children
                nw = child.LeftTrimPoints(xLeft, nMode, yValue, yValue2)
                If nw Then nEdge = nw
            Next
            Return nEdge
        End If
        If FigType <> modMain.FigTypeConstants.FIG_LINE And FigType <> modMain.FigTypeConstants.FIG_CURVE Then Exit Function

        ' A boundary outside the figure's x extent dxmin..dxmax leaves the points alone and
        ' returns 0.
        If xLeft > dxmax Or xLeft < dxmin Then Exit Function
        ' The y-selective modes need monotone dy so that the y window chosen below is one
        ' contiguous index range. A descending list is reversed to ascending, and a non-zero nbuf
        ' (dn - 1) marks that it must be reversed back.
        If nMode > 0 Then
            If dy(0) < dy(dn - 1) Then
                For n = 0 To dn - 2
                    If dy(n) > dy(n + 1) Then
                        nEdge = 1
                        GoTo LeftTrimEnd
                    End If
                Next
            ElseIf dy(0) > dy(dn - 1) Then
                For n = 0 To dn - 2
                    If dy(n) < dy(n + 1) Then
                        nEdge = 1
                        GoTo LeftTrimEnd
                    End If
                Next
                nbuf = dn - 1
                ReDim wx(nbuf)
                ReDim wy(nbuf)
                For n = 0 To nbuf
                    wx(n) = dx(nbuf - n)
                    wy(n) = dy(nbuf - n)
                Next
                ' After this copy wx/wy hold the same ascending order as dx/dy, so reading them
                ' backwards restores the caller's order if nothing gets trimmed.
                RtlMoveMemorySS(dx(0), wx(0), 4 * dn)
                RtlMoveMemorySS(dy(0), wy(0), 4 * dn)
            Else
                nEdge = 1
                GoTo LeftTrimEnd
            End If
        End If

        ' Only indexes np1..np2-1 may be trimmed. Mode 0 takes every point. Mode 1 runs from the
        ' start up to and including the first y above yValue. Mode 2 runs from the last y below
        ' yValue to the end, and mode 3 applies both limits. Example: dy = 0,1,2,3,4 with yValue 2
        ' in mode 1 stops at n = 3, so np2 = 4 and indexes 0..3 are eligible.
        Select Case nMode
            Case 0
                np1 = 0 : np2 = dn
            Case 1
                For n = 0 To dn - 1
                    If dy(n) > yValue Then
                        Exit For
                    End If
                Next
                np1 = 0
                np2 = n + 1
                ' If no y exceeds yValue the loop leaves n = dn, and this cap keeps np2 at dn.
                If np2 > dn Then np2 = dn
            Case 2
                For n = dn - 1 To 0 Step -1
                    If dy(n) < yValue Then
                        Exit For
                    End If
                Next
                np1 = n : np2 = dn
            Case 3
                For n = dn - 1 To 0 Step -1
                    If dy(n) < yValue Then
                        Exit For
                    End If
                Next
                np1 = n
                For n = 0 To dn - 1
                    If dy(n) > yValue + yValue2 Then
                        Exit For
                    End If
                Next
                np2 = n + 1
                If np2 > dn Then np2 = dn
        End Select

        ' An empty window changes nothing: the reversal is undone and RemoveOverwrappedPoints is
        ' not called.
        If np1 = np2 Then
            If nbuf > 0 Then
                For n = 0 To nbuf
                    dx(n) = wx(nbuf - n)
                    dy(n) = wy(nbuf - n)
                Next
            End If
            Exit Function
        End If

        n0 = np1
        ' lFirstHidden is true while the point before n0 lies at or left of xLeft and awaits
        ' removal or clipping. Mode 2 never starts hidden, so its first window point, the one just
        ' below yValue, is kept.
        lFirstHidden = CBool(dx(n0) <= xLeft AndAlso nMode <> 2)
        Do
            n0 += 1
            If n0 = np2 Then
                Exit Do
            End If
            ' While hidden, each further hidden point deletes its predecessor, so a run shrinks to
            ' its last point. n0, dn and np2 step back together so the loop stays on the same
            ' data.
            If lFirstHidden Then
                If dx(n0) <= xLeft Then
                    RtlMoveMemorySS(dx(n0 - 1), dx(n0), (dn - n0) * 4)
                    RtlMoveMemorySS(dy(n0 - 1), dy(n0), (dn - n0) * 4)
                    n0 -= 1
                    dn -= 1
                    np2 -= 1
                Else
                    'calculate the first cross point
                    dy(n0 - 1) += (dy(n0) - dy(n0 - 1)) * (xLeft - dx(n0 - 1)) / (dx(n0) - dx(n0 - 1))
                    ' The surviving hidden point becomes the crossing. Its y is interpolated
                    ' before x is overwritten, because the formula reads the old dx(n0 - 1).
                    ' Example: (0, 0) to (10, 5) with xLeft 4 gives (4, 2).
                    dx(n0 - 1) = xLeft
                    lFirstHidden = False
                End If
            Else
                ' Visible points hide only when strictly left of xLeft, while hidden ones stay
                ' hidden at exactly xLeft. A point on the boundary therefore ends a hidden run but
                ' never starts one.
                If dx(n0) < xLeft Then
                    ' A previous point already on xLeft serves as the crossing, so nothing is
                    ' inserted.
                    If dx(n0 - 1) <> xLeft Then
                        If (dn Mod BIN100) = 0 Then
                            ReDim Preserve dx(dn + BIN99)
                            ReDim Preserve dy(dn + BIN99)
                        End If
                        'insert a cross point
                        RtlMoveMemorySS(dx(n0 + 1), dx(n0), (dn - n0) * 4)
                        RtlMoveMemorySS(dy(n0 + 1), dy(n0), (dn - n0) * 4)
                        dx(n0) = xLeft
                        ' The new point takes y interpolated between its neighbours n0 - 1 and n0
                        ' + 1 (the old n0), and n0 then advances onto that old point, now hidden.
                        ' Example: neighbours (6, 1) and (2, 3) with xLeft 4 give y = 1 + 2 * 2 /
                        ' 4 = 2.
                        dy(n0) = dy(n0 - 1) + (dy(n0 + 1) - dy(n0 - 1)) * (dx(n0 - 1) - xLeft) / (dx(n0 - 1) - dx(n0 + 1))
                        n0 += 1
                        dn += 1
                        np2 += 1
                    End If
                    lFirstHidden = True
                End If
            End If
        Loop

        ' A hidden point left at np2 - 1 when the window ends is removed by shifting the tail over
        ' it. In mode 1 that last window point is kept.
        If lFirstHidden AndAlso nMode <> 1 Then
            If np2 < dn Then
                RtlMoveMemorySS(dx(np2 - 1), dx(np2), (dn - np2) * 4)
                RtlMoveMemorySS(dy(np2 - 1), dy(np2), (dn - np2) * 4)
            End If
            dn -= 1
        End If

        ' Undo the reversal; nbuf is recomputed because dn changed while trimming.
        If nbuf > 0 Then
            nbuf = dn - 1
            ReDim wx(nbuf)
            ReDim wy(nbuf)
            For n = 0 To nbuf
                wx(n) = dx(nbuf - n)
                wy(n) = dy(nbuf - n)
            Next
            RtlMoveMemorySS(dx(0), wx(0), 4 * dn)
            RtlMoveMemorySS(dy(0), wy(0), 4 * dn)
        End If
        ' Only reached after a trim; every early exit skips RemoveOverwrappedPoints.
        RemoveOverwrappedPoints()

' The non-monotone checks jump here with nEdge = 1, skipping every edit.
LeftTrimEnd:
        Return nEdge
    End Function

    ''' <summary>
    ''' Removes the first nTrim points (for Bezier curves, nTrim segments) and then recomputes with
    ''' CalcPoints(False). Nothing happens unless 0 &lt; nTrim &lt; dn - 1, so at least two points
    ''' remain. bStretchX applies only to lines, and bSetVector only to non-Bezier curves.
    ''' </summary>
    Public Sub TrimFromStart(ByVal nTrim As Integer, ByVal bSetVector As Boolean, ByVal bStretchX As Boolean)
        Dim n As Integer
        Dim oldFirstX As Single, oldLastX As Single
        'end point vectors

        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        If FigType = modMain.FigTypeConstants.FIG_LINE Then 'shift all the points so that indicated point comes first
            'set X range
            If nTrim > 0 AndAlso nTrim < dn - 1 Then
                oldFirstX = dx(0)
                oldLastX = dx(dn - 1)
                dn -= nTrim
                RtlMoveMemorySS(dx(0), dx(nTrim), dn * 4)
                RtlMoveMemorySS(dy(0), dy(nTrim), dn * 4)
                Dim newFirstX As Single = dx(0)
                ' Stretching maps x linearly about the unchanged last x so the new first point
                ' lands on the old first x. Example: old x 0..10 with the new first at 4 maps 4 to
                ' 0, 7 to 5 and 10 to 10.
                If bStretchX AndAlso oldLastX <> newFirstX Then
                    For n = 0 To dn - 1
                        dx(n) = oldLastX + (dx(n) - oldLastX) * (oldLastX - oldFirstX) / (oldLastX - newFirstX)
                    Next
                End If
                CalcPoints(False)
            End If

        ElseIf FigType = modMain.FigTypeConstants.FIG_CURVE Then
            If FundType = "bezier" Then
                ' Each Bezier segment after the first point takes three points, so nTrim segments
                ' are 3 * nTrim points.
                nTrim = 3 * nTrim
                If nTrim > 0 AndAlso nTrim < dn - 1 Then
                    dn -= nTrim
                    RtlMoveMemorySS(dx(0), dx(nTrim), dn * 4)
                    RtlMoveMemorySS(dy(0), dy(nTrim), dn * 4)
                    CalcPoints(False)
                End If
            Else
                If nTrim > 0 AndAlso nTrim < dn - 1 Then
                    ' With bSetVector, SplineVectors is given index nTrim (the new first point,
                    ' before the shift) together with StartVecLength and StartVector, and
                    ' VECTOR_START is set. Otherwise the start vector is zeroed. Either way only
                    ' the VECTOR_END_TOLINE bit of the old UseVector survives.
                    If bSetVector Then
                        SplineVectors(nTrim, StartVecLength, StartVector)
                        UseVector = VectorStyleConstants.VECTOR_START Or (UseVector And VectorStyleConstants.VECTOR_END_TOLINE)
                    Else
                        StartVecLength = 0.0!
                        StartVector = 0.0!
                        UseVector = (UseVector And VectorStyleConstants.VECTOR_END_TOLINE)
                    End If
                    dn -= nTrim
                    RtlMoveMemorySS(dx(0), dx(nTrim), dn * 4)
                    RtlMoveMemorySS(dy(0), dy(nTrim), dn * 4)
                    CalcPoints(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops the last nTrim points by lowering dn alone, with the same guard, Bezier triple count
    ''' and line-only stretching as TrimFromStart.
    ''' </summary>
    Public Sub TrimFromEnd(ByVal nTrim As Integer, ByVal bSetVector As Boolean, ByVal bStretchX As Boolean)
        Dim n As Integer
        Dim oldFirstX As Single, oldLastX As Single
        Dim newLastX As Single

        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            If nTrim > 0 AndAlso nTrim < dn - 1 Then
                oldFirstX = dx(0)
                oldLastX = dx(dn - 1)
                dn -= nTrim
                newLastX = dx(dn - 1)
                ' Stretching scales x about the fixed first x so the new last point returns to the
                ' old last x. Example: old x 0..10 with the new last at 6 maps 3 to 5 and 6 to 10.
                If (bStretchX AndAlso oldFirstX <> newLastX) Then
                    For n = 0 To dn - 1
                        dx(n) = oldFirstX + (dx(n) - oldFirstX) * (oldLastX - oldFirstX) / (newLastX - oldFirstX)
                    Next
                End If
                CalcPoints(False)
            End If
        ElseIf FigType = modMain.FigTypeConstants.FIG_CURVE Then
            If FundType = "bezier" Then
                nTrim = 3 * nTrim
                If nTrim > 0 And nTrim < dn - 1 Then
                    dn -= nTrim
                    CalcPoints(False)
                End If
            Else
                If nTrim > 0 And nTrim < dn - 1 Then
                    If bSetVector Then
                        ' Index dn - 1 - nTrim is the new last point. The end vector is taken
                        ' there, and only the VECTOR_START_FROMLINE bit of UseVector is carried
                        ' over.
                        SplineVectors(dn - 1 - nTrim, EndVecLength, EndVector)
                        UseVector = (UseVector And VectorStyleConstants.VECTOR_START_FROMLINE) Or VectorStyleConstants.VECTOR_END
                    Else
                        EndVector = 0.0!
                        EndVecLength = 0.0!
                        UseVector = (UseVector And VectorStyleConstants.VECTOR_START_FROMLINE)
                    End If
                    dn -= nTrim
                    CalcPoints(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clamps x to xRight for the selected points without deleting any: all points in mode 0, y
    ''' below yValue in mode 1, y above yValue in mode 2, and y strictly inside
    ''' yValue..yValue+yValue2 in mode 3. Unlike the trim functions it makes no monotone check, no
    ''' dxmin/dxmax check and no reversal, and returns nothing.
    ''' </summary>
    Public Sub RightAlignPoints(ByVal xRight As Single, ByVal nMode As Integer, ByVal yValue As Single, ByVal yValue2 As Single)
        Dim n As Integer
        Dim child As MfMake

        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        If nMode = 3 AndAlso yValue2 = 0.0! Then Exit Sub

        If FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each child In Children
                child.RightAlignPoints(xRight, nMode, yValue, yValue2)
            Next
            Exit Sub
        End If
        If FigType <> modMain.FigTypeConstants.FIG_LINE And FigType <> modMain.FigTypeConstants.FIG_CURVE Then Exit Sub

        Select Case nMode
            Case 0
                For n = 0 To dn - 1
                    If dx(n) > xRight Then dx(n) = xRight
                Next
            Case 1
                For n = 0 To dn - 1
                    If dx(n) > xRight AndAlso dy(n) < yValue Then
                        dx(n) = xRight
                    End If
                Next
            Case 2
                For n = 0 To dn - 1
                    If dx(n) > xRight AndAlso dy(n) > yValue Then
                        dx(n) = xRight
                    End If
                Next
            Case 3
                For n = 0 To dn - 1
                    If dx(n) > xRight AndAlso dy(n) > yValue AndAlso dy(n) < yValue + yValue2 Then
                        dx(n) = xRight
                    End If
                Next
        End Select

        ' Runs RemoveOverwrappedPoints on the clamped points.
        RemoveOverwrappedPoints()
    End Sub

    ''' <summary>
    ''' Removes window points right of xRight. With bInterpolate, deleted points lying between kept
    ''' points keep their y and move onto the line between those neighbours, while leading and
    ''' trailing ones are dropped. Returns 1 for non-monotone y. When fewer than two points would
    ''' remain it shows CANNOT_DELETE_MORE and keeps the original points.
    ''' </summary>
    Public Function RightDeletePoints(ByVal xRight As Single, ByVal bInterpolate As Boolean, ByVal nMode As Integer, ByVal yValue As Single, ByVal yValue2 As Single) As Integer
        Dim nw As Integer, n As Integer
        Dim np1 As Integer, np2 As Integer, nbuf As Integer
        Dim n0 As Integer, n1 As Integer, n2 As Integer, nn1 As Integer
        Dim nKeep As Integer
        Dim wx() As Single, wy() As Single
        Dim child As MfMake, nEdge As Integer

        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
        If nMode = 3 AndAlso yValue2 = 0.0! Then Exit Function

        If FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each child In Children
                nw = child.RightDeletePoints(xRight, bInterpolate, nMode, yValue, yValue2)
                If nw Then nEdge = nw
            Next
            Return nEdge
        End If
        If FigType <> modMain.FigTypeConstants.FIG_LINE And FigType <> modMain.FigTypeConstants.FIG_CURVE Then Exit Function

        ' A boundary outside dxmin..dxmax returns 0 with no edits.
        If xRight < dxmin Or dxmax < xRight Then Exit Function
        If nMode > 0 Then
            If dy(0) < dy(dn - 1) Then
                For n = 0 To dn - 2
                    If dy(n) > dy(n + 1) Then
                        nEdge = 1
                        GoTo RightDeleteEnd
                    End If
                Next
            ElseIf dy(0) > dy(dn - 1) Then
                For n = 0 To dn - 2
                    If dy(n) < dy(n + 1) Then
                        nEdge = 1
                        GoTo RightDeleteEnd
                    End If
                Next
                nbuf = dn - 1
                ReDim wx(nbuf)
                ReDim wy(nbuf)
                For n = 0 To nbuf
                    wx(n) = dx(nbuf - n)
                    wy(n) = dy(nbuf - n)
                Next
                RtlMoveMemorySS(dx(0), wx(0), 4 * dn)
                RtlMoveMemorySS(dy(0), wy(0), 4 * dn)
            Else
                nEdge = 1
                GoTo RightDeleteEnd
            End If
        End If

        ' Here the window holds only points inside the y range. Mode 1 stops before the first y
        ' above yValue, mode 2 starts after the last y below yValue, and mode 3 does both.
        ' Example: dy = 0,1,2,3,4 with yValue 2 in mode 1 gives np2 = 3, so indexes 0..2.
        Select Case nMode
            Case 0
                np1 = 0 : np2 = dn
            Case 1
                For n = 0 To dn - 1
                    If dy(n) > yValue Then
                        Exit For
                    End If
                Next
                np1 = 0 : np2 = n
            Case 2
                For n = dn - 1 To 0 Step -1
                    If dy(n) < yValue Then
                        Exit For
                    End If
                Next
                np1 = n + 1 : np2 = dn
            Case 3
                For n = dn - 1 To 0 Step -1
                    If dy(n) < yValue Then
                        Exit For
                    End If
                Next
                np1 = n + 1
                For n = 0 To dn - 1
                    If dy(n) > yValue + yValue2 Then
                        Exit For
                    End If
                Next
                np2 = n
        End Select

        If np1 = np2 Then
            If nbuf Then
                For n = 0 To nbuf
                    dx(n) = wx(nbuf - n)
                    dy(n) = wy(nbuf - n)
                Next
            End If
            Exit Function
        End If
        ' wx/wy get the capacity of dx, so results can be built at the same indexes before being
        ' copied back.
        ReDim wx(UBound(dx))
        ReDim wy(UBound(dx))
        If bInterpolate Then
            If np1 > 0 Then
                For n = 0 To np1 - 1
                    wx(n) = dx(n)
                    wy(n) = dy(n)
                Next
            End If
            ' n1 is the index of the last kept point. It starts at np1 - 1, the last point before
            ' the window, or at -1 when the window starts at 0.
            n1 = np1 - 1
            For n0 = np1 To np2 - 1
                If dx(n0) <= xRight Then
                    wx(n0) = dx(n0)
                    wy(n0) = dy(n0)
                    ' A gap after n1 holds deleted points. Each keeps its y and gets an x on the
                    ' segment from n1 to n0: by y when their y differ, by index otherwise.
                    ' Example: kept (2, 0) and (4, 10) put a deleted point with y 5 at x 3.
                    If n0 > n1 + 1 Then
                        If n1 >= 0 Then
                            For n2 = n1 + 1 To n0 - 1
                                If dy(n0) <> dy(n1) Then
                                    wx(n2) = dx(n1) + (dx(n0) - dx(n1)) / (dy(n0) - dy(n1)) * (dy(n2) - dy(n1))
                                Else
                                    wx(n2) = dx(n1) + (dx(n0) - dx(n1)) * (n2 - n1) / (n0 - n1)
                                End If
                                wy(n2) = dy(n2)
                            Next
                        Else
                            ' With no kept point yet, the deleted leading points are dropped by
                            ' starting the result at nn1.
                            nn1 = n0
                        End If
                    End If
                    n1 = n0
                End If
            Next
            nKeep = dn
            ' Points after the window are kept, and the point at np2 anchors the interpolation of
            ' a trailing gap. When the window reaches the end, trailing deleted points are dropped
            ' by cutting the count to n1 + 1.
            If np2 < dn Then
                If np2 > n1 + 1 Then
                    If n1 >= 0 Then
                        For n2 = n1 + 1 To np2 - 1
                            wx(n2) = dx(n1) + (dx(np2) - dx(n1)) / (dy(np2) - dy(n1)) * (dy(n2) - dy(n1))
                            wy(n2) = dy(n2)
                        Next
                    Else
                        nn1 = np2
                    End If
                End If
                For n = np2 To dn - 1
                    wx(n) = dx(n)
                    wy(n) = dy(n)
                Next
            Else
                nKeep = n1 + 1
            End If
            ' The result spans nn1..nKeep-1. Below two points, dx/dy differ from the input only by
            ' the reversal, which ReverseBandPoints undoes in place before returning 0.
            If nKeep - nn1 < 2 Then
                GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
                If nbuf > 0 Then ReverseBandPoints(dn)
                GoTo RightDeleteEnd
            End If
            ' The result is copied from wx starting at nn1, read backwards when the input was
            ' descending.
            dn = nKeep - nn1
            If nbuf = 0 Then
                RtlMoveMemorySS(dx(0), wx(nn1), 4 * dn)
                RtlMoveMemorySS(dy(0), wy(nn1), 4 * dn)
            Else
                nbuf = dn - 1
                For n = 0 To nbuf
                    dx(n) = wx(nn1 + nbuf - n)
                    dy(n) = wy(nn1 + nbuf - n)
                Next
            End If
        Else
            If np1 > 0 Then
                For n = 0 To np1 - 1
                    wx(n) = dx(n)
                    wy(n) = dy(n)
                Next
            End If
            ' Without interpolation, n1 is the write index: the prefix, the kept window points and
            ' the tail are packed in order, so n1 ends as the new count. Example: 5 points with
            ' window 1..3 and only index 2 right of xRight give 4 points.
            n1 = np1
            For n0 = np1 To np2 - 1
                If dx(n0) <= xRight Then
                    wx(n1) = dx(n0)
                    wy(n1) = dy(n0)
                    n1 += 1
                End If
            Next
            For n = np2 To dn - 1
                wx(n1) = dx(n)
                wy(n1) = dy(n)
                n1 += 1
            Next
            If n1 < 2 Then
                GMsgBox(CANNOT_DELETE_MORE, MsgBoxStyle.Information, "", Nothing, 0)
                If nbuf > 0 Then ReverseBandPoints(dn)
                GoTo RightDeleteEnd
            End If
            dn = n1
            If nbuf = 0 Then
                RtlMoveMemorySS(dx(0), wx(0), 4 * dn)
                RtlMoveMemorySS(dy(0), wy(0), 4 * dn)
            Else
                nbuf = dn - 1
                For n = 0 To nbuf
                    dx(n) = wx(nbuf - n)
                    dy(n) = wy(nbuf - n)
                Next
            End If
        End If
        If dn <= 1 Then
            dx(1) = dx(0) + 10.0!
            dy(1) = dy(0) + 10.0!
            dn = 2
        End If
        ' The delete path ends with CalcPoints(False) rather than RemoveOverwrappedPoints.
        CalcPoints(False)

RightDeleteEnd:
        Return nEdge
    End Function

    ''' <summary>
    ''' Reverses the order of the first nCount points in place.
    ''' </summary>
    Private Sub ReverseBandPoints(ByVal nCount As Integer)
        ' Example: nCount 5 swaps 0 with 4 and 1 with 3, leaving 2 in place; nCount 0 or 1 swaps
        ' nothing.
        Dim n As Integer, w As Single
        For n = 0 To nCount \ 2 - 1
            w = dx(n) : dx(n) = dx(nCount - 1 - n) : dx(nCount - 1 - n) = w
            w = dy(n) : dy(n) = dy(nCount - 1 - n) : dy(nCount - 1 - n) = w
        Next
    End Sub


    ''' <summary>
    ''' Mirrors LeftTrimPoints with the sides swapped: points at or right of xRight are hidden, runs
    ''' of them collapse, and crossing points at xRight are moved in or inserted. The window choice,
    ''' monotone check, reversal and return codes match LeftTrimPoints.
    ''' </summary>
    Public Function RightTrimPoints(ByVal xRight As Single, ByVal nMode As Integer, ByVal yValue As Single, ByVal yValue2 As Single) As Integer
        Dim nw As Integer, n As Integer
        Dim np1 As Integer, np2 As Integer, nbuf As Integer
        Dim n0 As Integer
        Dim lFirstHidden As Boolean
        Dim wx() As Single, wy() As Single
        Dim child As MfMake
        Dim nEdge As Integer

        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
        If nMode = 3 AndAlso yValue2 = 0.0! Then Exit Function

        If FigType = modMain.FigTypeConstants.FIG_GROUP And FundType = "" Then
            For Each child In Children
                nw = child.RightTrimPoints(xRight, nMode, yValue, yValue2)
                If nw Then nEdge = nw
            Next
            Return nEdge
        End If
        If FigType <> modMain.FigTypeConstants.FIG_LINE And FigType <> modMain.FigTypeConstants.FIG_CURVE Then Exit Function

        If xRight > dxmax Or xRight < dxmin Then Exit Function
        If nMode > 0 Then
            If dy(0) < dy(dn - 1) Then
                For n = 0 To dn - 2
                    If dy(n) > dy(n + 1) Then
                        nEdge = 1
                        GoTo RightTrimEnd
                    End If
                Next
            ElseIf dy(0) > dy(dn - 1) Then
                For n = 0 To dn - 2
                    If dy(n) < dy(n + 1) Then
                        nEdge = 1
                        GoTo RightTrimEnd
                    End If
                Next
                nbuf = dn - 1
                ReDim wx(nbuf)
                ReDim wy(nbuf)
                For n = 0 To nbuf
                    wx(n) = dx(nbuf - n)
                    wy(n) = dy(nbuf - n)
                Next
                RtlMoveMemorySS(dx(0), wx(0), 4 * dn)
                RtlMoveMemorySS(dy(0), wy(0), 4 * dn)
            Else
                nEdge = 1
                GoTo RightTrimEnd
            End If
        End If

        Select Case nMode
            Case 0
                np1 = 0 : np2 = dn
            Case 1
                For n = 0 To dn - 1
                    If dy(n) > yValue Then
                        Exit For
                    End If
                Next
                np1 = 0
                np2 = n + 1
                If np2 > dn Then np2 = dn
            Case 2
                For n = dn - 1 To 0 Step -1
                    If dy(n) < yValue Then
                        Exit For
                    End If
                Next
                np1 = n : np2 = dn
            Case 3
                For n = dn - 1 To 0 Step -1
                    If dy(n) < yValue Then
                        Exit For
                    End If
                Next
                np1 = n
                For n = 0 To dn - 1
                    If dy(n) > yValue + yValue2 Then
                        Exit For
                    End If
                Next
                np2 = n + 1
                If np2 > dn Then np2 = dn
        End Select

        If np1 = np2 Then
            If nbuf > 0 Then
                For n = 0 To nbuf
                    dx(n) = wx(nbuf - n)
                    dy(n) = wy(nbuf - n)
                Next
            End If
            Exit Function
        End If

        n0 = np1
        ' Hidden means at or right of xRight, and mode 2 keeps its first window point. Plain And
        ' evaluates both sides here, giving the same result as AndAlso.
        lFirstHidden = CBool(dx(n0) >= xRight And nMode <> 2)
        Do
            n0 += 1
            If n0 = np2 Then
                Exit Do
            End If
            If lFirstHidden Then
                If dx(n0) >= xRight Then
                    RtlMoveMemorySS(dx(n0 - 1), dx(n0), (dn - n0) * 4)
                    RtlMoveMemorySS(dy(n0 - 1), dy(n0), (dn - n0) * 4)
                    n0 -= 1
                    dn -= 1
                    np2 -= 1
                Else
                    'calculate the first cross point
                    dy(n0 - 1) += (dy(n0) - dy(n0 - 1)) * (xRight - dx(n0 - 1)) / (dx(n0) - dx(n0 - 1))
                    dx(n0 - 1) = xRight
                    lFirstHidden = False
                End If
            Else
                ' Visible points hide only when strictly right of xRight; a point exactly on
                ' xRight stays visible.
                If dx(n0) > xRight Then
                    If dx(n0 - 1) <> xRight Then
                        If (dn Mod BIN100) = 0 Then
                            ReDim Preserve dx(dn + BIN99)
                            ReDim Preserve dy(dn + BIN99)
                        End If
                        'insert a cross point
                        RtlMoveMemorySS(dx(n0 + 1), dx(n0), (dn - n0) * 4)
                        RtlMoveMemorySS(dy(n0 + 1), dy(n0), (dn - n0) * 4)
                        dx(n0) = xRight
                        ' Example: neighbours (2, 1) and (6, 3) with xRight 4 give y = 1 + 2 * (2
                        ' - 4) / (2 - 6) = 2.
                        dy(n0) = dy(n0 - 1) + (dy(n0 + 1) - dy(n0 - 1)) * (dx(n0 - 1) - xRight) / (dx(n0 - 1) - dx(n0 + 1))
                        n0 += 1
                        dn += 1
                        np2 += 1
                    End If
                    lFirstHidden = True
                End If
            End If
        Loop

        ' As on the left side, a final hidden window point is removed except in mode 1.
        If lFirstHidden And nMode <> 1 Then
            If np2 < dn Then
                RtlMoveMemorySS(dx(np2 - 1), dx(np2), (dn - np2) * 4)
                RtlMoveMemorySS(dy(np2 - 1), dy(np2), (dn - np2) * 4)
            End If
            dn -= 1
        End If

        If nbuf > 0 Then
            nbuf = dn - 1
            ReDim wx(nbuf)
            ReDim wy(nbuf)
            For n = 0 To nbuf
                wx(n) = dx(nbuf - n)
                wy(n) = dy(nbuf - n)
            Next
            RtlMoveMemorySS(dx(0), wx(0), 4 * dn)
            RtlMoveMemorySS(dy(0), wy(0), 4 * dn)
        End If
        RemoveOverwrappedPoints()

RightTrimEnd:
        Return nEdge
    End Function

End Class
