' Fills a GDI region on a device context with one of several patterns: hatch lines (horizontal,
' vertical, two diagonals and their crosses), linear and symmetric gradients, an alpha blend, and
' rectangular or elliptical GDI+ gradients. Hatches and the fallback gradients scan the region's
' bounding box pixel by pixel with PtInRegion, collect runs of inside pixels along each scan line
' and draw each run with MoveToEx and LineTo. When an EPS file is open, each GDI segment is also
' written as PostScript moveto/lineto text, with the x origin shifted and y flipped. When EMF
' output is on, the region is first intersected into the clip region, and the previous clip is put
' back at the end. DrawFill owns hrgn and deletes it before returning, on the early exits as well
' as at the end.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Microsoft.VisualBasic.Strings

Partial Friend Class MfMake
    '塗りをする
    Private Sub DrawFill(ByRef phdc As Integer, ByVal hrgn As Integer, ByVal sc As Single)
        ' phdc is the target device context, hrgn the region to fill in device pixels, and sc the
        ' scale applied to FillWidth and FillPitch. j is the in-run flag shared by every scan
        ' loop: 0 while outside the region, 1 after the first inside pixel of a run. It returns to
        ' 0 when the run is drawn and is never reset between scan lines, so each scan line must
        ' end on an outside pixel.
        Dim j As Integer
        ' rc receives the region's bounding box from GetRgnBox as left, top, right, bottom. GDI
        ' region boxes are exclusive on the right and bottom, so rc(2) and rc(3) themselves lie
        ' outside the region.
        Dim rc(3) As Integer
        Dim iWidth, ixa, iya As Integer
        Dim fx As Single
        ' xst is added to the start and yst taken from the end of every hatch segment. xed or yed
        ' records where the current run began: a coordinate for straight lines, a step count along
        ' the line for slanted ones. ix0 is the column, row or diagonal start being scanned.
        Dim xst, xed, yst, yed, ix0 As Integer
        ' gst and ged are the first and last scan positions at which a run closed during a
        ' gradient's measuring pass. They are passed, with the current position, to ColorInterp or
        ' ColorInterp2.
        Dim gst, ged As Integer
        Dim nx As Integer
        ' col is the colour for the current run and col0 and col1 are the gradient's end colours.
        ' colst is the colour of the pen currently selected; it starts at -1 so the first run
        ' always creates a pen.
        Dim col, col0, col1, colst As Integer
        Dim iStyle As FillStyleConstants
        Dim hPen As Integer
        Dim oldPen As Integer
        Dim hRgn0 As Integer
        ' Holds GetClipRgn's result: 1 when the DC already had a clip region, now copied into
        ' hRgn0, and 0 when it had none.
        Dim bUseClipRgn As Integer '##40Rev

        bUseClipRgn = 0
        ' GetClipRgn copies into an existing region handle rather than creating one, so a 1x1
        ' placeholder is made up front. It is deleted on every exit path.
        hRgn0 = CreateRectRgn(0, 0, 1, 1)

        Call GetRgnBox(hrgn, rc(0))

        '-- 枠線の太さ設定
        iWidth = CInt(Me.FillWidth * sc)
        ' A pen thinner than one device pixel is raised to 1, so hatch lines stay visible at small
        ' scales.
        If iWidth < 1 Then iWidth = 1

        '-- クリッピング設定(EMFのとき)
        If pubOutEMF = True Then
            ' With EMF output the region becomes part of the clip. Each segment is lengthened by a
            ' full pen width at both ends and the clip trims it to the exact outline. The old clip
            ' is saved first so it can be put back later. Example: FillWidth*sc = 5 gives xst =
            ' yst = -5, so a run from x=10 to x=19 (ix0 = 20) is drawn from 5 to 25 before
            ' clipping.
            xst = -iWidth : yst = -iWidth
            bUseClipRgn = GetClipRgn(phdc, hRgn0) '##40Rev
            Call ExtSelectClipRgn(phdc, hrgn, RGN_AND)
        Else
            ' Without clipping, each segment is instead shortened by half the pen width at each
            ' end, which keeps the thick pen's ends inside the run. Example: FillWidth*sc = 5
            ' gives xst = yst = 2, so the run from x=10 to x=19 (ix0 = 20) is drawn from 12 to 18.
            xst = CInt(Int(Me.FillWidth * sc / 2)) : yst = CInt(Int(Me.FillWidth * sc / 2))
        End If

        ' fx is the spacing between hatch lines, and its sign chooses the anchoring edge. A
        ' positive value starts one pitch in from the top or left edge; a negative value counts
        ' back from the bottom or right edge.
        fx = Me.FillPitch * sc
        '-- 間隔設定
        If fx = 0 Then fx = 2 * sc
        ' A pitch smaller than one pixel in magnitude is pushed to plus or minus 1 so the For
        ' loops always advance; a zero pitch has already been replaced by 2*sc. Example: FillPitch
        ' = 0.3 and sc = 1 give fx = 1.
        If 0.0F < fx And fx < 1.0F Then fx = 1.0F
        If -1.0F < fx And fx < 0.0F Then fx = -1.0F

        iStyle = Me.FillStyle
        Select Case iStyle
            ' Every style whose value does not exceed FSDiagonalCross is treated as a hatch. Each
            ' of the four If blocks below draws one direction, so FSCross runs both the horizontal
            ' and vertical blocks and FSDiagonalCross runs both slanted blocks. A style in this
            ' range that matches none of the four tests draws nothing.
            Case Is <= FillStyleConstants.FSDiagonalCross
                If iStyle = FillStyleConstants.FSHorizontal Or iStyle = FillStyleConstants.FSCross Then
                    '水平線
                    oldPen = SelectPen(phdc, iWidth, PenStyleConstants.PS_SOLID, Me.FillColor, hPen)
                    ' For EPS, one path is opened for each hatch direction. All segments of that
                    ' direction are appended to it before EPSDrawLine is called once with the pen
                    ' width, style and colour.
                    If fidEPS <> 0 Then
                        PrintLine(fidEPS, "newpath")
                    End If
                    ' Rows are scanned from one pitch below the top down to the last row inside
                    ' the box. Each row is walked from the left edge to one pixel beyond the
                    ' exclusive right edge, so a run touching the right side still meets an
                    ' outside pixel and is drawn.
                    If fx > 0 Then
                        For ixa = rc(1) + fx To rc(3) - 1 Step fx
                            For ix0 = rc(0) To rc(2) + 1
                                If PtInRegion(hrgn, ix0, ixa) Then
                                    ' The x of a run's first inside pixel is kept in xed; later
                                    ' inside pixels of the same run leave it unchanged.
                                    If j = 0 Then
                                        xed = ix0
                                        j = 1
                                    End If
                                Else
                                    ' The first outside pixel after a run closes it. ix0 is then
                                    ' one past the run's last pixel, and GDI's LineTo stops short
                                    ' of its end point.
                                    If j = 1 Then
                                        MoveToEx(phdc, xed + xst, ixa, 0)
                                        LineTo(phdc, ix0 - yst, ixa)
                                        If fidEPS <> 0 Then
                                            ' PostScript coordinates are shifted by xminEPS and
                                            ' flipped against ymaxEPS. The end uses ix0 - 1, the
                                            ' last inside pixel, because a PostScript lineto
                                            ' reaches its end point while GDI's LineTo does not.
                                            PrintLine(fidEPS, CStr(xed + xst - xminEPS) & " " & CStr(ymaxEPS - ixa) & " moveto")
                                            PrintLine(fidEPS, CStr(ix0 - 1 - yst - xminEPS) & " " & CStr(ymaxEPS - ixa) & " lineto")
                                        End If
                                        j = 0
                                    End If
                                End If
                            Next
                        Next
                    Else
                        ' With a negative pitch the rows are taken from the bottom upwards,
                        ' starting one pitch above the bottom edge. The pattern therefore lines up
                        ' with the bottom of the region instead of the top.
                        For ixa = rc(3) + fx To rc(1) + 1 Step fx
                            For ix0 = rc(0) To rc(2) + 1
                                If PtInRegion(hrgn, ix0, ixa) Then
                                    If j = 0 Then
                                        xed = ix0
                                        j = 1
                                    End If
                                Else
                                    If j = 1 Then
                                        MoveToEx(phdc, xed + xst, ixa, 0)
                                        LineTo(phdc, ix0 - yst, ixa)
                                        If fidEPS <> 0 Then
                                            PrintLine(fidEPS, CStr(xed + xst - xminEPS) & " " & CStr(ymaxEPS - ixa) & " moveto")
                                            PrintLine(fidEPS, CStr(ix0 - 1 - yst - xminEPS) & " " & CStr(ymaxEPS - ixa) & " lineto")
                                        End If
                                        j = 0
                                    End If
                                End If
                            Next
                        Next
                    End If
                    If fidEPS <> 0 Then Call EPSDrawLine(iWidth, PenStyleConstants.PS_SOLID, Me.FillColor)
                    ' Deselects and releases this direction's pen before the next block makes its
                    ' own.
                    Call RestoreObjects(phdc, hPen, oldPen)
                End If

                ' Uses the same run scan turned through 90 degrees: columns are one pitch apart,
                ' each is walked from top to one past the bottom, and yed holds the run's first
                ' row.
                If iStyle = FillStyleConstants.FSVertical Or iStyle = FillStyleConstants.FSCross Then
                    '垂直線
                    oldPen = SelectPen(phdc, iWidth, PenStyleConstants.PS_SOLID, Me.FillColor, hPen)
                    If fidEPS <> 0 Then
                        PrintLine(fidEPS, "newpath")
                    End If
                    If fx > 0 Then
                        For ix0 = rc(0) + fx To rc(2) - 1 Step fx
                            For iya = rc(1) To rc(3) + 1
                                If PtInRegion(hrgn, ix0, iya) Then
                                    If j = 0 Then
                                        yed = iya
                                        j = 1
                                    End If
                                Else
                                    If j = 1 Then
                                        ' The start is moved by xst and the end by yst along y
                                        ' only. The two values are equal, so the trim or extension
                                        ' is the same at both ends.
                                        MoveToEx(phdc, ix0, yed + xst, 0)
                                        LineTo(phdc, ix0, iya - yst)
                                        If fidEPS <> 0 Then
                                            PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - yed - xst) & " moveto")
                                            ' With y flipped, the end is written as ymaxEPS - (iya
                                            ' - 1 - yst): the last inside row with the same trim
                                            ' applied.
                                            PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - iya + 1 + yst) & " lineto")
                                        End If
                                        j = 0
                                    End If
                                End If
                            Next
                        Next
                    Else
                        ' With a negative pitch, columns are taken from the right edge leftwards.
                        For ix0 = rc(2) + fx To rc(0) + 1 Step fx
                            For iya = rc(1) To rc(3) + 1
                                If PtInRegion(hrgn, ix0, iya) Then
                                    If j = 0 Then
                                        yed = iya
                                        j = 1
                                    End If
                                Else
                                    If j = 1 Then
                                        MoveToEx(phdc, ix0, yed + xst, 0)
                                        LineTo(phdc, ix0, iya - yst)
                                        If fidEPS <> 0 Then
                                            PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - yed - xst) & " moveto")
                                            PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - iya + 1 + yst) & " lineto")
                                        End If
                                        j = 0
                                    End If
                                End If
                            Next
                        Next
                    End If
                    If fidEPS <> 0 Then Call EPSDrawLine(iWidth, PenStyleConstants.PS_SOLID, Me.FillColor)
                    Call RestoreObjects(phdc, hPen, oldPen)
                End If

                If iStyle = FillStyleConstants.FSRightDiagonal Or iStyle = FillStyleConstants.FSDiagonalCross Then
                    '上へ45°斜線
                    oldPen = SelectPen(phdc, iWidth, PenStyleConstants.PS_SOLID, Me.FillColor, hPen)
                    If fidEPS <> 0 Then
                        PrintLine(fidEPS, "newpath")
                    End If
                    ' This slant follows the points (ix0 + t, top + t), with x and y rising
                    ' together. nx is the box height plus one, so t runs past the bottom edge and
                    ' every line ends outside the region. ix0 starts nx to the left of the box so
                    ' that lines entering through the top still sweep across it. Example: a box
                    ' 0..100 wide and 0..50 high gives nx = 51 and starts from -51 to 100.
                    nx = rc(3) - rc(1) + 1
                    If fx > 0 Then
                        For ix0 = rc(0) - nx To rc(2) Step fx
                            For ixa = 0 To nx
                                If PtInRegion(hrgn, ix0 + ixa, rc(1) + ixa) Then
                                    If j = 0 Then
                                        yed = ixa
                                        j = 1
                                    End If
                                Else
                                    If j = 1 Then
                                        ' yed is the step t at which the run began, so both
                                        ' endpoints are found by adding the step to ix0 and to the
                                        ' top row. The trim is applied to both axes, which moves
                                        ' each end along the diagonal.
                                        MoveToEx(phdc, ix0 + (yed + xst), rc(1) + (yed + xst), 0)
                                        LineTo(phdc, ix0 + (ixa - yst), rc(1) + (ixa - yst))
                                        If fidEPS <> 0 Then
                                            PrintLine(fidEPS, CStr(ix0 + yed + xst - xminEPS) & " " & CStr(ymaxEPS - rc(1) - yed - xst) & " moveto")
                                            ' The end uses the last inside step, ixa - 1, with the
                                            ' same trim, and y is flipped against ymaxEPS.
                                            PrintLine(fidEPS, CStr(ix0 + ixa - 1 - yst - xminEPS) & " " & CStr(ymaxEPS - rc(1) - ixa + 1 + yst) & " lineto")
                                        End If
                                        j = 0
                                    End If
                                End If
                            Next
                        Next
                    Else
                        ' With a negative pitch the diagonal starts run from the right edge
                        ' leftwards down to rc(0) - nx.
                        For ix0 = rc(2) To rc(0) - nx Step fx
                            For ixa = 0 To nx
                                If PtInRegion(hrgn, ix0 + ixa, rc(1) + ixa) Then
                                    If j = 0 Then
                                        yed = ixa
                                        j = 1
                                    End If
                                Else
                                    If j = 1 Then
                                        MoveToEx(phdc, ix0 + (yed + xst), rc(1) + (yed + xst), 0)
                                        LineTo(phdc, ix0 + (ixa - yst), rc(1) + (ixa - yst))
                                        If fidEPS <> 0 Then
                                            PrintLine(fidEPS, CStr(ix0 + yed + xst - xminEPS) & " " & CStr(ymaxEPS - rc(1) - yed - xst) & " moveto")
                                            PrintLine(fidEPS, CStr(ix0 + ixa - 1 - yst - xminEPS) & " " & CStr(ymaxEPS - rc(1) - ixa + 1 + yst) & " lineto")
                                        End If
                                        j = 0
                                    End If
                                End If
                            Next
                        Next
                    End If
                    If fidEPS <> 0 Then Call EPSDrawLine(iWidth, PenStyleConstants.PS_SOLID, Me.FillColor)
                    Call RestoreObjects(phdc, hPen, oldPen)
                End If

                If iStyle = FillStyleConstants.FSLeftDiagonal Or iStyle = FillStyleConstants.FSDiagonalCross Then
                    '下へ45°斜線
                    oldPen = SelectPen(phdc, iWidth, PenStyleConstants.PS_SOLID, Me.FillColor, hPen)
                    If fidEPS <> 0 Then
                        PrintLine(fidEPS, "newpath")
                    End If
                    ' The second slant follows (ix0 + t, bottom - t): x rises while y falls from
                    ' the bottom edge. Together with the previous block it forms the diagonal
                    ' cross.
                    nx = rc(3) - rc(1) + 1
                    If fx > 0 Then
                        For ix0 = rc(0) - nx To rc(2) Step fx
                            For ixa = 0 To nx
                                If PtInRegion(hrgn, ix0 + ixa, rc(3) - ixa) Then
                                    If j = 0 Then
                                        yed = ixa
                                        j = 1
                                    End If
                                Else
                                    If j = 1 Then
                                        ' Here the trim is added to x but subtracted from y, which
                                        ' still moves each end along this line.
                                        MoveToEx(phdc, ix0 + (yed + xst), rc(3) - (yed + xst), 0)
                                        LineTo(phdc, ix0 + (ixa - yst), rc(3) - (ixa - yst))
                                        If fidEPS <> 0 Then
                                            ' Because y already falls with t, the EPS flip turns
                                            ' ymaxEPS - (bottom - t) into ymaxEPS - bottom + t.
                                            PrintLine(fidEPS, CStr(ix0 + yed + xst - xminEPS) & " " & CStr(ymaxEPS - rc(3) + yed + xst) & " moveto")
                                            PrintLine(fidEPS, CStr(ix0 + ixa - 1 - yst - xminEPS) & " " & CStr(ymaxEPS - rc(3) + ixa - 1 - yst) & " lineto")
                                        End If
                                        j = 0
                                    End If
                                End If
                            Next
                        Next
                    Else
                        For ix0 = rc(2) To rc(0) - nx Step fx
                            For ixa = 0 To nx
                                If PtInRegion(hrgn, ix0 + ixa, rc(3) - ixa) Then
                                    If j = 0 Then
                                        yed = ixa
                                        j = 1
                                    End If
                                Else
                                    If j = 1 Then
                                        MoveToEx(phdc, ix0 + (yed + xst), rc(3) - (yed + xst), 0)
                                        LineTo(phdc, ix0 + (ixa - yst), rc(3) - (ixa - yst))
                                        If fidEPS <> 0 Then
                                            PrintLine(fidEPS, CStr(ix0 + yed + xst - xminEPS) & " " & CStr(ymaxEPS - rc(3) + yed + xst) & " moveto")
                                            PrintLine(fidEPS, CStr(ix0 + ixa - 1 - yst - xminEPS) & " " & CStr(ymaxEPS - rc(3) + ixa - 1 - yst) & " lineto")
                                        End If
                                        j = 0
                                    End If
                                End If
                            Next
                        Next
                    End If
                    If fidEPS <> 0 Then Call EPSDrawLine(iWidth, PenStyleConstants.PS_SOLID, Me.FillColor)
                    Call RestoreObjects(phdc, hPen, oldPen)
                End If

            ' For left-right gradients, FSGradationRight runs from FillColor to BkColor and
            ' FSGradationLeft swaps the two. With a transparent background, the BkColor end is
            ' replaced by 0.
            Case FillStyleConstants.FSGradationRight, FillStyleConstants.FSGradationLeft '左右グラデーション
                If iStyle = FillStyleConstants.FSGradationRight Then
                    col0 = Me.FillColor : col1 = Me.BkColor
                    If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col1 = 0
                Else
                    col1 = Me.FillColor : col0 = Me.BkColor
                    If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col0 = 0
                End If
                ' EPS output always uses the scan-line fallback below. Otherwise, when EMF output
                ' and the gradient API are both enabled, the fill is delegated. With GradationMode
                ' 0, DrawGradientRect covers the bounding box and the clip set earlier narrows it
                ' to the region; with any other mode, Gdip_GradationFillRgn fills the region
                ' itself.
                If fidEPS <> 0 Then
                    PrintLine(fidEPS, "newpath")
                Else
                    If pubOutEMF = True And pubUseGradientFillApi = True Then
                        If Me.GradationMode = 0 Then
                            Call DrawGradientRect(phdc, rc(0), rc(1), rc(2), rc(3), col0, col1, 0)
                        Else
                            Gdip_GradationFillRgn(phdc, hrgn, col0, col1, Me.FillStyle, Me.GradationMode)
                        End If
                        ' Exit Sub skips the shared clean-up at the end, so the region, the clip
                        ' and the placeholder are released here in the same order.
                        DeleteObject(hrgn)
                        If bUseClipRgn Then
                            SelectClipRgn(phdc, hRgn0)
                        Else
                            SelectClipRgn(phdc, 0)
                        End If
                        DeleteObject(hRgn0)
                        Exit Sub
                    End If
                End If
                ' The first pass only measures. gst becomes the first column where a vertical run
                ' closed and ged the last, which gives the span passed to ColorInterp. j and yed
                ' change as in the drawing pass, but nothing is drawn.
                gst = -1
                For ix0 = rc(0) To rc(2) + 1
                    For iya = rc(1) To rc(3) + 1
                        If PtInRegion(hrgn, ix0, iya) Then
                            If j = 0 Then
                                yed = iya
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                If gst = -1 Then
                                    gst = ix0
                                Else
                                    ged = ix0
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                ' The second pass draws each vertical run in the colour ColorInterp returns for
                ' its column. A new pen is made only when that colour differs from colst, so
                ' consecutive columns of equal colour share one pen.
                colst = -1
                For ix0 = rc(0) To rc(2) + 1
                    For iya = rc(1) To rc(3) + 1
                        If PtInRegion(hrgn, ix0, iya) Then
                            If j = 0 Then
                                yed = iya
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                col = ColorInterp(col0, col1, gst, ged, ix0, Me.GradationMode)
                                If col <> colst Then
                                    ' hPen is 0 until the first pen is selected, so the first run
                                    ' has no pen to release.
                                    If hPen <> 0 Then
                                        Call RestoreObjects(phdc, hPen, oldPen)
                                    End If
                                    '線色設定
                                    oldPen = SelectPen(phdc, sc, PenStyleConstants.PS_SOLID, col, hPen)
                                    colst = col
                                End If
                                MoveToEx(phdc, ix0, yed, 0)
                                ' LineTo to iya + 1 leaves the line ending on the first outside
                                ' row, because LineTo omits its end point. The EPS copy ends at
                                ' iya.
                                LineTo(phdc, ix0, iya + 1)
                                If fidEPS <> 0 Then
                                    PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - yed) & " moveto")
                                    PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - iya) & " lineto")
                                    ' Each EPS segment gets its own EPSDrawLine call with its
                                    ' colour, unlike the hatches, where one call covers all
                                    ' segments.
                                    Call EPSDrawLine(sc, PenStyleConstants.PS_SOLID, col)
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                ' Releases the pen left selected by the last colour change.
                If hPen <> 0 Then Call RestoreObjects(phdc, hPen, oldPen)

            ' Top-bottom gradients mirror the left-right case with rows and columns exchanged. gst
            ' and ged become rows, runs are horizontal, and DrawGradientRect receives 1 as its
            ' last argument instead of 0.
            Case FillStyleConstants.FSGradationDown, FillStyleConstants.FSGradationUp   '上下グラデーション
                If iStyle = FillStyleConstants.FSGradationDown Then
                    col0 = Me.FillColor : col1 = Me.BkColor
                    If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col1 = 0
                Else
                    col1 = Me.FillColor : col0 = Me.BkColor
                    If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col0 = 0
                End If
                If fidEPS <> 0 Then
                    PrintLine(fidEPS, "newpath")
                Else
                    If pubOutEMF = True And pubUseGradientFillApi = True Then
                        If Me.GradationMode = 0 Then
                            Call DrawGradientRect(phdc, rc(0), rc(1), rc(2), rc(3), col0, col1, 1)
                        Else
                            Gdip_GradationFillRgn(phdc, hrgn, col0, col1, Me.FillStyle, Me.GradationMode)
                        End If
                        DeleteObject(hrgn)
                        If bUseClipRgn Then
                            SelectClipRgn(phdc, hRgn0)
                        Else
                            SelectClipRgn(phdc, 0)
                        End If
                        DeleteObject(hRgn0)
                        Exit Sub
                    End If
                End If
                ' This measuring pass works by rows: gst is the first row where a horizontal run
                ' closed and ged the last.
                gst = -1
                For iya = rc(1) To rc(3) + 1
                    For ix0 = rc(0) To rc(2) + 1
                        If PtInRegion(hrgn, ix0, iya) Then
                            If j = 0 Then
                                xed = ix0
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                If gst = -1 Then
                                    gst = iya
                                Else
                                    ged = iya
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                colst = -1
                For iya = rc(1) To rc(3) + 1
                    For ix0 = rc(0) To rc(2) + 1
                        If PtInRegion(hrgn, ix0, iya) Then
                            If j = 0 Then
                                xed = ix0
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                col = ColorInterp(col0, col1, gst, ged, iya, Me.GradationMode)
                                If col <> colst Then
                                    If hPen <> 0 Then
                                        Call RestoreObjects(phdc, hPen, oldPen)
                                    End If
                                    '線色設定
                                    oldPen = SelectPen(phdc, sc, PenStyleConstants.PS_SOLID, col, hPen)
                                    colst = col
                                End If
                                MoveToEx(phdc, xed, iya, 0)
                                ' Each horizontal run is drawn from its first inside column to ix0
                                ' + 1, the same extension used in the vertical case.
                                LineTo(phdc, ix0 + 1, iya)
                                If fidEPS <> 0 Then
                                    PrintLine(fidEPS, CStr(xed - xminEPS) & " " & CStr(ymaxEPS - iya) & " moveto")
                                    PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - iya) & " lineto")
                                    Call EPSDrawLine(sc, PenStyleConstants.PS_SOLID, col)
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                If hPen <> 0 Then Call RestoreObjects(phdc, hPen, oldPen)

            ' Diagonal gradients reuse the slanted scan along (ix0 + t, bottom - t), so the colour
            ' position is the diagonal's start ix0 rather than a plain x. When GradationMode is 0,
            ' DrawGradientRect2 fills the box.
            Case FillStyleConstants.FSGradationRightDown, FillStyleConstants.FSGradationLeftUp   '右下グラデーション,左上グラデーション
                If iStyle = FillStyleConstants.FSGradationRightDown Then
                    col0 = Me.FillColor : col1 = Me.BkColor
                    If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col1 = 0
                Else
                    col1 = Me.FillColor : col0 = Me.BkColor
                    If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col0 = 0
                End If
                If fidEPS <> 0 Then
                    PrintLine(fidEPS, "newpath")
                Else
                    If pubOutEMF = True And pubUseGradientFillApi = True Then
                        If Me.GradationMode = 0 Then
                            Call DrawGradientRect2(phdc, rc(0), rc(1), rc(2), rc(3), col0, col1, 1)
                        Else
                            Gdip_GradationFillRgn(phdc, hrgn, col0, col1, Me.FillStyle, Me.GradationMode)
                        End If
                        DeleteObject(hrgn)
                        If bUseClipRgn Then
                            SelectClipRgn(phdc, hRgn0)
                        Else
                            SelectClipRgn(phdc, 0)
                        End If
                        DeleteObject(hRgn0)
                        Exit Sub
                    End If
                End If
                ' Here gst and ged are the first and last diagonal starts whose line crossed the
                ' region. nx is computed again before the drawing pass from the same box.
                gst = -1
                nx = rc(3) - rc(1) + 1
                For ix0 = rc(0) - nx To rc(2)
                    For ixa = 0 To nx
                        If PtInRegion(hrgn, ix0 + ixa, rc(3) - ixa) Then
                            If j = 0 Then
                                yed = ixa
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                If gst = -1 Then
                                    gst = ix0
                                Else
                                    ged = ix0
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                nx = rc(3) - rc(1) + 1
                colst = -1
                For ix0 = rc(0) - nx To rc(2)
                    For ixa = 0 To nx
                        If PtInRegion(hrgn, ix0 + ixa, rc(3) - ixa) Then
                            If j = 0 Then
                                yed = ixa
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                col = ColorInterp(col0, col1, gst, ged, ix0, Me.GradationMode)
                                If col <> colst Then
                                    If hPen <> 0 Then
                                        Call RestoreObjects(phdc, hPen, oldPen)
                                    End If
                                    '線色設定
                                    oldPen = SelectPen(phdc, sc, PenStyleConstants.PS_SOLID, col, hPen)
                                    colst = col
                                End If
                                ' The trim values set at the start of the method apply to these
                                ' segments as well. Under EMF they are lengthened and clipped;
                                ' otherwise they are shortened by half of FillWidth*sc at each
                                ' end.
                                MoveToEx(phdc, ix0 + (yed + xst), rc(3) - (yed + xst), 0)
                                LineTo(phdc, ix0 + (ixa - yst), rc(3) - (ixa - yst))
                                If fidEPS <> 0 Then
                                    PrintLine(fidEPS, CStr(ix0 + yed + xst - xminEPS) & " " & CStr(ymaxEPS - rc(3) + yed + xst) & " moveto")
                                    PrintLine(fidEPS, CStr(ix0 + ixa - 1 - yst - xminEPS) & " " & CStr(ymaxEPS - rc(3) + ixa - 1 - yst) & " lineto")
                                    Call EPSDrawLine(sc, PenStyleConstants.PS_SOLID, col)
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                If hPen <> 0 Then Call RestoreObjects(phdc, hPen, oldPen)

            ' This diagonal pair scans along (ix0 + t, top + t). DrawGradientRect2 gets 0 as its
            ' last argument, and Gdip_GradationFillRgn receives the colours in the order col1,
            ' col0.
            Case FillStyleConstants.FSGradationRightUp, FillStyleConstants.FSGradationLeftDown   '右上グラデーション,左下グラデーション
                If iStyle = FillStyleConstants.FSGradationRightUp Then
                    col0 = Me.FillColor : col1 = Me.BkColor
                    If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col1 = 0
                Else
                    col1 = Me.FillColor : col0 = Me.BkColor
                    If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col0 = 0
                End If
                If fidEPS <> 0 Then
                    PrintLine(fidEPS, "newpath")
                Else
                    If pubOutEMF = True And pubUseGradientFillApi = True Then
                        If Me.GradationMode = 0 Then
                            Call DrawGradientRect2(phdc, rc(0), rc(1), rc(2), rc(3), col0, col1, 0)
                        Else
                            Gdip_GradationFillRgn(phdc, hrgn, col1, col0, Me.FillStyle, Me.GradationMode)
                        End If
                        DeleteObject(hrgn)
                        If bUseClipRgn Then
                            SelectClipRgn(phdc, hRgn0)
                        Else
                            SelectClipRgn(phdc, 0)
                        End If
                        DeleteObject(hRgn0)
                        Exit Sub
                    End If
                End If
                gst = -1
                nx = rc(3) - rc(1) + 1
                For ix0 = rc(0) - nx To rc(2)
                    For ixa = 0 To nx
                        If PtInRegion(hrgn, ix0 + ixa, rc(1) + ixa) Then
                            If j = 0 Then
                                yed = ixa
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                If gst = -1 Then
                                    gst = ix0
                                Else
                                    ged = ix0
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                nx = rc(3) - rc(1) + 1
                colst = -1
                For ix0 = rc(0) - nx To rc(2)
                    For ixa = 0 To nx
                        If PtInRegion(hrgn, ix0 + ixa, rc(1) + ixa) Then
                            If j = 0 Then
                                yed = ixa
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                col = ColorInterp(col0, col1, gst, ged, ix0, Me.GradationMode)
                                If col <> colst Then
                                    If hPen <> 0 Then
                                        Call RestoreObjects(phdc, hPen, oldPen)
                                    End If
                                    '線色設定
                                    oldPen = SelectPen(phdc, sc, PenStyleConstants.PS_SOLID, col, hPen)
                                    colst = col
                                End If
                                MoveToEx(phdc, ix0 + (yed + xst), rc(1) + (yed + xst), 0)
                                LineTo(phdc, ix0 + (ixa - yst), rc(1) + (ixa - yst))
                                If fidEPS <> 0 Then
                                    PrintLine(fidEPS, CStr(ix0 + yed + xst - xminEPS) & " " & CStr(ymaxEPS - rc(1) - yed - xst) & " moveto")
                                    PrintLine(fidEPS, CStr(ix0 + ixa - 1 - yst - xminEPS) & " " & CStr(ymaxEPS - rc(1) - ixa + 1 + yst) & " lineto")
                                    Call EPSDrawLine(sc, PenStyleConstants.PS_SOLID, col)
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                If hPen <> 0 Then Call RestoreObjects(phdc, hPen, oldPen)

            ' The left-right symmetric style has no reversed twin, so col0 is always FillColor.
            ' DrawGradientRect receives the colours as col1, col0 with 2 as its last argument, and
            ' the scan fallback uses ColorInterp2 in place of ColorInterp.
            Case FillStyleConstants.FSGradationLeftRight   '左右対称グラデーション
                col0 = Me.FillColor : col1 = Me.BkColor
                If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col1 = 0
                If fidEPS <> 0 Then
                    PrintLine(fidEPS, "newpath")
                Else
                    If pubOutEMF = True And pubUseGradientFillApi = True Then
                        If Me.GradationMode = 0 Then
                            Call DrawGradientRect(phdc, rc(0), rc(1), rc(2), rc(3), col1, col0, 2)
                        Else
                            Gdip_GradationFillRgn2(phdc, hrgn, col0, col1, Me.FillStyle, Me.GradationMode)
                        End If
                        DeleteObject(hrgn)
                        If bUseClipRgn Then
                            SelectClipRgn(phdc, hRgn0)
                        Else
                            SelectClipRgn(phdc, 0)
                        End If
                        DeleteObject(hRgn0)
                        Exit Sub
                    End If
                End If
                ' Uses the same column-wise measuring and drawing passes as the left-right
                ' gradient, so gst and ged again bound the columns where runs closed.
                gst = -1
                For ix0 = rc(0) To rc(2) + 1
                    For iya = rc(1) To rc(3) + 1
                        If PtInRegion(hrgn, ix0, iya) Then
                            If j = 0 Then
                                yed = iya
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                If gst = -1 Then
                                    gst = ix0
                                Else
                                    ged = ix0
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                colst = -1
                For ix0 = rc(0) To rc(2) + 1
                    For iya = rc(1) To rc(3) + 1
                        If PtInRegion(hrgn, ix0, iya) Then
                            If j = 0 Then
                                yed = iya
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                col = ColorInterp2(col0, col1, gst, ged, ix0, Me.GradationMode)
                                If col <> colst Then
                                    If hPen <> 0 Then
                                        Call RestoreObjects(phdc, hPen, oldPen)
                                    End If
                                    '線色設定
                                    oldPen = SelectPen(phdc, sc, PenStyleConstants.PS_SOLID, col, hPen)
                                    colst = col
                                End If
                                MoveToEx(phdc, ix0, yed, 0)
                                LineTo(phdc, ix0, iya + 1)
                                If fidEPS <> 0 Then
                                    PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - yed) & " moveto")
                                    PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - iya) & " lineto")
                                    Call EPSDrawLine(sc, PenStyleConstants.PS_SOLID, col)
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                If hPen <> 0 Then Call RestoreObjects(phdc, hPen, oldPen)

            ' This is the row-wise counterpart of the symmetric style: DrawGradientRect gets 3,
            ' and the passes below scan rows as the top-bottom gradient does.
            Case FillStyleConstants.FSGradationUpDown   '上下対称グラデーション
                col0 = Me.FillColor : col1 = Me.BkColor
                If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then col1 = 0
                If fidEPS <> 0 Then
                    PrintLine(fidEPS, "newpath")
                Else
                    If pubOutEMF = True And pubUseGradientFillApi = True Then
                        If Me.GradationMode = 0 Then
                            Call DrawGradientRect(phdc, rc(0), rc(1), rc(2), rc(3), col1, col0, 3)
                        Else
                            Gdip_GradationFillRgn2(phdc, hrgn, col0, col1, Me.FillStyle, Me.GradationMode)
                        End If
                        DeleteObject(hrgn)
                        If bUseClipRgn Then
                            SelectClipRgn(phdc, hRgn0)
                        Else
                            SelectClipRgn(phdc, 0)
                        End If
                        DeleteObject(hRgn0)
                        Exit Sub
                    End If
                End If
                gst = -1
                For iya = rc(1) To rc(3) + 1
                    For ix0 = rc(0) To rc(2) + 1
                        If PtInRegion(hrgn, ix0, iya) Then
                            If j = 0 Then
                                xed = ix0
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                If gst = -1 Then
                                    gst = iya
                                Else
                                    ged = iya
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                colst = -1
                For iya = rc(1) To rc(3) + 1
                    For ix0 = rc(0) To rc(2) + 1
                        If PtInRegion(hrgn, ix0, iya) Then
                            If j = 0 Then
                                xed = ix0
                                j = 1
                            End If
                        Else
                            If j = 1 Then
                                col = ColorInterp2(col0, col1, gst, ged, iya, Me.GradationMode)
                                If col <> colst Then
                                    If hPen <> 0 Then
                                        Call RestoreObjects(phdc, hPen, oldPen)
                                    End If
                                    '線色設定
                                    oldPen = SelectPen(phdc, sc, PenStyleConstants.PS_SOLID, col, hPen)
                                    colst = col
                                End If
                                MoveToEx(phdc, xed, iya, 0)
                                LineTo(phdc, ix0 + 1, iya)
                                If fidEPS <> 0 Then
                                    PrintLine(fidEPS, CStr(xed - xminEPS) & " " & CStr(ymaxEPS - iya) & " moveto")
                                    PrintLine(fidEPS, CStr(ix0 - xminEPS) & " " & CStr(ymaxEPS - iya) & " lineto")
                                    Call EPSDrawLine(sc, PenStyleConstants.PS_SOLID, col)
                                End If
                                j = 0
                            End If
                        End If
                    Next
                Next
                If hPen <> 0 Then Call RestoreObjects(phdc, hPen, oldPen)

            ' The alpha fill receives the bounding box as a position plus width and height. The
            ' clip has been narrowed to the region only when EMF output is on.
            Case FillStyleConstants.FSAlphaBlend
                Call ImgEx_AlphaBlendFill(phdc,
                                          rc(0), rc(1), rc(2) - rc(0), rc(3) - rc(1),
                                          Me.FillAlpha,
                                          Me.FillColor, Me.GradationMode)

            ' Rectangular and elliptical gradients are handed the region itself. As with the
            ' linear styles, a transparent background replaces BkColor with 0.
            Case FillStyleConstants.FSGradationRect
                '矩形グラデーション
                If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then
                    Gdip_GradientFillRectRgn(phdc, hrgn, Me.FillColor, 0, Me.GradationMode)
                Else
                    Gdip_GradientFillRectRgn(phdc, hrgn, Me.FillColor, Me.BkColor, Me.GradationMode)
                End If

            Case FillStyleConstants.FSGradationEllipse
                '楕円グラデーション
                If Me.BkMode = BkModeConstants.BKM_TRANSPARENT Then
                    Gdip_RadialFillRgn(phdc, hrgn, Me.FillColor, 0, Me.GradationMode)
                Else
                    Gdip_RadialFillRgn(phdc, hrgn, Me.FillColor, Me.BkColor, Me.GradationMode)
                End If

        End Select

        ' From here hrgn is deleted by this method, so a caller must not use it after DrawFill
        ' returns.
        Call DeleteObject(hrgn)                  '領域の解放

        ' Puts back the clip saved before the EMF intersection, or removes clipping entirely when
        ' the DC had none. SelectClipRgn selects a copy of the region, so hRgn0 can be deleted
        ' right afterwards.
        If pubOutEMF = True Then
            If bUseClipRgn Then
                SelectClipRgn(phdc, hRgn0)
            Else
                SelectClipRgn(phdc, 0)
            End If
        End If
        ' The placeholder is deleted in both modes, because it was created before the EMF test.
        DeleteObject(hRgn0)

        ' Resets the PostScript clip path to its default after the fill.
        If fidEPS <> 0 Then
            PrintLine(fidEPS, "initclip")
        End If
    End Sub

End Class
