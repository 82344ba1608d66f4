' Draws one marker for each value of a vertical distribution plot. Each value is mapped onto the
' plot's vertical range at a fixed horizontal offset from the centre. When relocation is
' requested, markers that would overlap are spread sideways. Each marker copies the template
' mark's style, is linked in before the sentinel item and is attached as a child of the background
' figure.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Partial Module modMain

#Region "Box&Whisker"
    Private Sub BunpuVertData(ByVal bg As MfMake, ByVal mSentinel As MfMake, ByVal mMark As MfMake, ByVal vnum As Integer, ByVal ydatapos As Single, ByVal Y1 As Single, ByVal Y2 As Single, ByVal dpos As Single, ByVal xdatapos As Single, ByVal xmid As Single, ByVal X1 As Single, ByVal X2 As Single, ByVal vdata() As Single, ByVal vmin As Single, ByVal vmax As Single, ByVal cxpos() As Single, ByVal cypos() As Single, ByVal bRelocated As Boolean, ByVal cdev() As Single, ByVal dsize As Single)
        ' No markers are drawn when the template mark has no fundamental shape type.
        If Len(mMark.FundType) = 0 Then Exit Sub
        Dim i As Integer, j As Integer, k As Integer
        Dim mtmp As MfMake
        For i = 0 To vnum - 1
            ' Every point gets the same x, which is xmid plus dpos percent of the plot width; with
            ' xmid 50, X1 0, X2 200 and dpos 10 this gives 70.
            xdatapos = xmid + System.Math.Abs(X1 - X2) * dpos / 100
            ' Maps vmin to Y2 and vmax to Y1; with Y2 100, Y1 0, vmin 0 and vmax 10, a value of 5
            ' gives 50.
            ydatapos = Y2 + (Y1 - Y2) * (vdata(i) - vmin) / (vmax - vmin)
            cxpos(i) = xdatapos
            cypos(i) = ydatapos
        Next i
        If bRelocated Then
            For i = 0 To vnum - 1
                cdev(i) = 0
            Next i
            ' A second sweep rechecks offsets made in the first sweep against their neighbours.
            For k = 1 To 2
                For i = 0 To vnum - 1
                    For j = 0 To vnum - 1
                        If i <> j Then
                            If System.Math.Abs(cypos(i) - cypos(j)) < dsize Then
                                ' A pair overlaps when it is vertically closer than dsize and
                                ' horizontally, after offsets, closer than 0.45 dsize. With dsize
                                ' 4, two unshifted points at one spot get offsets -2 and +2, which
                                ' leaves them 4 apart.
                                If System.Math.Abs(cxpos(i) + cdev(i) - (cxpos(j) + cdev(j))) < 0.45 * dsize Then
                                    If cdev(i) = 0 And cdev(j) = 0 Then
                                        cdev(i) = -0.5 * dsize
                                        cdev(j) = 0.5 * dsize
                                    ElseIf cdev(j) = 0 Then
                                        If cdev(i) > 0 Then
                                            cdev(i) += 0.5 * dsize
                                            cdev(j) = -0.5 * dsize
                                        ElseIf cdev(i) < 0 Then
                                            cdev(i) -= 0.5 * dsize
                                            cdev(j) = 0.5 * dsize
                                        End If
                                    ElseIf cdev(i) = 0 Then
                                        If cdev(j) > 0 Then
                                            cdev(j) += 0.5 * dsize
                                            cdev(i) = -0.5 * dsize
                                        ElseIf cdev(j) < 0 Then
                                            cdev(j) -= 0.5 * dsize
                                            cdev(i) = 0.5 * dsize
                                        End If
                                    Else
                                        If cdev(i) > 0 Then
                                            cdev(i) += 0.5 * dsize
                                        ElseIf cdev(i) < 0 Then
                                            cdev(i) -= 0.5 * dsize
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next j
                Next i
            Next k
            For i = 0 To vnum - 1
                cxpos(i) += cdev(i)
            Next i
        End If
        For i = 0 To vnum - 1
            mtmp = New MfMake
            AddMfItemBefore(mtmp, mSentinel)
            CopyStyle(mtmp, mMark)
            With mtmp
                .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                .Isotropic = True
                .FundType = mMark.FundType
                xdatapos = cxpos(i)
                ydatapos = cypos(i)
                ' Each marker is a square of side dsize centred on its point.
                .SetDiagonal(xdatapos - 0.5 * dsize, ydatapos - 0.5 * dsize, xdatapos + 0.5 * dsize, ydatapos + 0.5 * dsize, False)
                .CalcPoints(False)
            End With
            bg.Children.Add(mtmp, Nothing, Nothing, Nothing)
            mtmp.MfParent = bg
        Next i
    End Sub
#End Region


End Module
