' Keeps a figure's point list in the parallel dx/dy arrays counted by dn, along with a running
' bounding box PosX1..PosY2 and a separate x/y/z vertex list, and draws or exports markers for the
' figure. Points enter through AddData, ForceAddData or AddDataBezier, or are replaced by the four
' corners SetDiagonal writes. KeepNumData can presize the arrays first, after which AddData and
' ForceAddData grow them only once dn reaches dn_max. ShowMarker reads the same arrays to draw
' handles and start/end dots through GDI, and the small helpers wrap GDI, GDI+, DXF and EPS output
' of circles, boxes and lines.
Option Explicit On
Imports System.Math
Imports System.Drawing.Drawing2D
Partial Friend Class MfMake


    ''' <summary>
    ''' Appends one Bezier segment as three entries: a first control point reflected from the
    ''' previous control point through the previous endpoint, a second control point halfway between
    ''' that and the new point, then the point itself. Example: previous control (2,0), previous
    ''' endpoint (4,0) and new point (10,6) give (6,0), (8,3), (10,6), and dn rises by 3.
    ''' </summary>
    Public Sub AddDataBezier(ByVal X As Single, ByVal Y As Single)

        Const BIN100 As Integer = 100
        Const BIN99 As Integer = 99

        ' Arrays are resized only when dn lands on a multiple of 100, and ReDim to dn+99 adds 100
        ' free slots, so dn=100 yields indices 0..199.
        If dn Mod BIN100 = 0 Then
            ReDim Preserve dx(0 To dn + BIN99)
            ReDim Preserve dy(0 To dn + BIN99)
        End If

        '総データ数が１のとき
        If dn = 0 Then
            ' The first point seeds all four bounds so the comparisons below start from a real
            ' value.
            PosX1 = X : PosY1 = Y : PosX2 = X : PosY2 = Y
        End If
        'Bezier ベジェ曲線

        'データ数がゼロまたは一つまたは直前のデータは異なるとき
        If Not (dn > 0 AndAlso ((dx(dn - 1) = X And dy(dn - 1) = Y))) Then

            '範囲更新
            If X < PosX1 Then PosX1 = X
            If X > PosX2 Then PosX2 = X
            If Y < PosY1 Then PosY1 = Y
            If Y > PosY2 Then PosY2 = Y

            ' Only the caller's point widens PosX1..PosY2; the two control points computed here
            ' are not included in the box.
            dx(dn) = 2 * dx(dn - 1) - dx(dn - 2)
            dy(dn) = 2 * dy(dn - 1) - dy(dn - 2)
            dn = dn + 1
            ' Growth is rechecked after each increment because one call can reach a multiple of
            ' 100 at any of its three writes.
            If dn Mod BIN100 = 0 Then
                ReDim Preserve dx(0 To dn + BIN99)
                ReDim Preserve dy(0 To dn + BIN99)
            End If

            dx(dn) = (dx(dn - 1) + X) / 2
            dy(dn) = (dy(dn - 1) + Y) / 2
            dn = dn + 1
            If dn Mod BIN100 = 0 Then
                ReDim Preserve dx(0 To dn + BIN99)
                ReDim Preserve dy(0 To dn + BIN99)
            End If

            dx(dn) = X
            dy(dn) = Y
            dn = dn + 1
        End If
    End Sub
    ''' <summary>
    ''' Replaces the point list with the four corners of the rectangle spanned by the two points.
    ''' Unless bNoFlip is set, each axis is sorted: X1=5, X2=1, Y1=0, Y2=3 gives (1,3), (5,3),
    ''' (5,0), (1,0), while with bNoFlip the arguments are used in the order given.
    ''' </summary>
    Public Sub SetDiagonal(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, Optional ByVal bNoFlip As Boolean = False)

        Const BIN100 As Integer = 100
        Const BIN99 As Integer = 99

        ' These locals hide the same-named members that the Add methods update, so only dx, dy and
        ' dn change here.
        Dim PosX1 As Single, PosY1 As Single
        Dim PosX2 As Single, PosY2 As Single

        If dn Mod BIN100 = 0 Then
            ReDim Preserve dx(0 To dn + BIN99)
            ReDim Preserve dy(0 To dn + BIN99)
        End If

        If X2 > X1 Or bNoFlip Then
            PosX1 = X1 : PosX2 = X2
        Else
            PosX1 = X2 : PosX2 = X1
        End If
        If Y2 > Y1 Or bNoFlip Then
            PosY1 = Y1 : PosY2 = Y2
        Else
            PosY1 = Y2 : PosY2 = Y1
        End If

        dx(0) = PosX1 : dy(0) = PosY2
        dx(1) = PosX2 : dy(1) = PosY2
        dx(2) = PosX2 : dy(2) = PosY1
        dx(3) = PosX1 : dy(3) = PosY1

        ' Values beyond index 3 stay in the arrays but fall outside the count.
        dn = 4

    End Sub
    ''' <summary>
    ''' Presizes dx and dy for n points by rounding n up to a multiple of 100 and adding one more
    ''' block, so n=250 gives dn_max=400 and n=200 gives 300. ReDim without Preserve discards stored
    ''' values, and dn is not reset here.
    ''' </summary>
    Public Sub KeepNumData(ByVal n As Integer)

        Const BIN100 As Integer = 100

        dn_max = BIN100 * (n \ BIN100)
        If dn_max < n Then dn_max = dn_max + BIN100
        dn_max = dn_max + BIN100
        ReDim dx(0 To dn_max - 1)
        ReDim dy(0 To dn_max - 1)
    End Sub
    Public Sub AddData(ByVal X As Single, ByVal Y As Single)

        Const BIN100 As Integer = 100
        Const BIN99 As Integer = 99

        ' After KeepNumData, no resize happens while dn is below dn_max; past it the usual
        ' 100-slot growth resumes at the next multiple of 100.
        If dn >= dn_max AndAlso dn Mod BIN100 = 0 Then
            ReDim Preserve dx(0 To dn + BIN99)
            ReDim Preserve dy(0 To dn + BIN99)
        End If

        '総データ数が１のとき
        If dn = 0 Then
            PosX1 = X : PosY1 = Y : PosX2 = X : PosY2 = Y
        End If
        'データ数がゼロまたは一つまたは直前のデータは異なるとき
        If Not (dn > 0 AndAlso ((dx(dn - 1) = X And dy(dn - 1) = Y))) Then
            dx(dn) = X : dy(dn) = Y
            '範囲更新
            If X < PosX1 Then PosX1 = X
            If X > PosX2 Then PosX2 = X
            If Y < PosY1 Then PosY1 = Y
            If Y > PosY2 Then PosY2 = Y
            dn = dn + 1
        End If
    End Sub
    ''' <summary>
    ''' Appends to the separate vtx/vty/vtz list counted by vtn, with the same 100-slot growth but
    ''' no duplicate check and no bounding-box update.
    ''' </summary>
    Public Sub AddCoordinate(ByVal X As Double, ByVal Y As Double, ByVal z As Double)

        Const BIN100 As Integer = 100
        Const BIN99 As Integer = 99

        If vtn Mod BIN100 = 0 Then
            ReDim Preserve vtx(0 To vtn + BIN99)
            ReDim Preserve vty(0 To vtn + BIN99)
            ReDim Preserve vtz(0 To vtn + BIN99)
        End If
        vtx(vtn) = X : vty(vtn) = Y : vtz(vtn) = z
        vtn = vtn + 1
    End Sub
    ''' <summary>
    ''' Widens a caller-held bounding box with this figure's points, so one set of variables can be
    ''' passed through several figures. bFlag False marks the box as empty: the first point seeds
    ''' all four bounds and sets bFlag, and later points only extend it. With Me.dn = 0 nothing
    ''' changes.
    ''' </summary>
    Public Sub GetVertexRange(ByRef rgxMin As Double, ByRef rgyMin As Double, ByRef rgxMax As Double, ByRef rgyMax As Double, ByRef bFlag As Boolean)
        ' This local dn is the loop index; Me.dn, Me.dx and Me.dy reach the members it hides.
        Dim dn As Integer

        '自分自身の範囲を求める

        For dn = 0 To Me.dn - 1
            If bFlag Then
                If Me.dx(dn) < rgxMin Then
                    rgxMin = Me.dx(dn)
                ElseIf Me.dx(dn) > rgxMax Then
                    rgxMax = Me.dx(dn)
                End If
                If Me.dy(dn) < rgyMin Then
                    rgyMin = Me.dy(dn)
                ElseIf Me.dy(dn) > rgyMax Then
                    rgyMax = Me.dy(dn)
                End If
            Else
                rgxMin = Me.dx(dn) : rgxMax = Me.dx(dn)
                rgyMin = Me.dy(dn) : rgyMax = Me.dy(dn)
                bFlag = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Behaves like AddData but keeps consecutive duplicates, so dn grows by one on every call.
    ''' </summary>
    Public Sub ForceAddData(ByVal X As Single, ByVal Y As Single)

        Const BIN100 As Integer = 100
        Const BIN99 As Integer = 99

        '無条件にデータ追加

        If dn >= dn_max AndAlso dn Mod BIN100 = 0 Then
            ReDim Preserve dx(0 To dn + BIN99)
            ReDim Preserve dy(0 To dn + BIN99)
        End If

        '総データ数が１のとき
        If dn = 0 Then
            PosX1 = X : PosY1 = Y : PosX2 = X : PosY2 = Y
        End If
        dx(dn) = X : dy(dn) = Y
        If X < PosX1 Then PosX1 = X
        If X > PosX2 Then PosX2 = X
        If Y < PosY1 Then PosY1 = Y
        If Y > PosY2 Then PosY2 = Y
        dn = dn + 1

    End Sub
    ''' <summary>
    ''' GDI's Ellipse leaves out the right and bottom edges of its box, so adding 1 gives a circle
    ''' 2r+1 pixels wide centred on (X, Y), filled with the DC's selected brush and outlined with
    ''' its pen.
    ''' </summary>
    Private Sub Circ(ByVal phdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal r As Integer)
        '指定寸法で円を描く
        Ellipse(phdc, X - r, Y - r, X + r + 1, Y + r + 1)
    End Sub

    Private Sub Box(ByVal phdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
        ' .NET stores this array row by row, so memory holds X1,Y1, X2,Y1, X2,Y2, X1,Y2: four x,y
        ' pairs starting at box_data(0,0), which Polygon receives with a count of 4.
        Dim box_data(0 To 3, 0 To 1) As Integer
        '指定寸法の四角を描く
        box_data(0, 0) = X1 : box_data(0, 1) = Y1
        box_data(1, 0) = X2 : box_data(1, 1) = Y1
        box_data(2, 0) = X2 : box_data(2, 1) = Y2
        box_data(3, 0) = X1 : box_data(3, 1) = Y2
        Polygon(phdc, box_data(0, 0), 4)
    End Sub
    ''' <summary>
    ''' DrawPolygon closes the outline back to the first corner; the box is outlined but not filled.
    ''' </summary>
    Private Sub Box(ByVal g As Graphics, ByVal gPen As Pen, ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        Dim box_data(0 To 3) As PointF
        '指定寸法の四角を描く
        box_data(0).X = X1 : box_data(0).Y = Y1
        box_data(1).X = X2 : box_data(1).Y = Y1
        box_data(2).X = X2 : box_data(2).Y = Y2
        box_data(3).X = X1 : box_data(3).Y = Y2
        g.DrawPolygon(gPen, box_data)
    End Sub
    ''' <summary>
    ''' The old pen is selected back into the DC before DeleteObject so that the pen is no longer in
    ''' use when it is deleted.
    ''' </summary>
    Private Sub GuideColorLine(ByVal phdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
        Dim myPen As Integer, hOldPen As Integer

        myPen = CreatePen(PS_SOLID, 1, pubGuideColor)
        hOldPen = SelectObject(phdc, myPen)

        Call MoveToEx(phdc, X1, Y1, 0)
        Call LineTo(phdc, X2, Y2)

        Call SelectObject(phdc, hOldPen)
        Call DeleteObject(myPen)
    End Sub
    Private Sub GuideColorLine(ByVal g As Graphics, ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        ' FromOle turns the same integer color that the GDI overload passes to CreatePen into a
        ' Color, and Using disposes the pen after the line is drawn.
        Using myPen As New Pen(ColorTranslator.FromOle(pubGuideColor))
            g.DrawLine(myPen, X1, Y1, X2, Y2)
        End Using
    End Sub
    ''' <summary>
    ''' Unlike the GDI overload, FromLTRB here gives a box 2r wide; the fill is drawn first so the
    ''' outline stays visible on top.
    ''' </summary>
    Private Sub Circ(ByVal g As Graphics, ByVal gPen As Pen, ByVal gBrush As Brush, ByVal X As Integer, ByVal Y As Integer, ByVal r As Integer)
        'Circ 指定寸法で円を描く
        Dim rcTemp As System.Drawing.Rectangle
        rcTemp = System.Drawing.Rectangle.FromLTRB(X - r, Y - r, X + r, Y + r)
        g.FillEllipse(gBrush, rcTemp)
        g.DrawEllipse(gPen, rcTemp)
    End Sub
    Private Sub Line0(ByVal phdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
        MoveToEx(phdc, X1, Y1, 0)
        LineTo(phdc, X2, Y2)
    End Sub
    Private Sub Line0(ByVal g As Graphics, ByVal gPen As Pen, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
        g.DrawLine(gPen, X1, Y1, X2, Y2)
    End Sub

    ''' <summary>
    ''' Writes a DXF CIRCLE entity as code/value line pairs: 0 for the entity type, 10 and 20 for
    ''' the centre x and y, and 40 for the radius.
    ''' </summary>
    Private Sub DXFCirc(ByVal x0 As Single, ByVal y0 As Single, ByVal r As Single)
        '指定中心位置、半径に円を描く
        PrintLine(fidDXF, 0)
        PrintLine(fidDXF, "CIRCLE")
        PrintLine(fidDXF, 10)
        PrintLine(fidDXF, x0)
        PrintLine(fidDXF, 20)
        PrintLine(fidDXF, y0)
        PrintLine(fidDXF, 40)
        PrintLine(fidDXF, r)
    End Sub
    ''' <summary>
    ''' Adds a full 0 to 360 degree arc as a closed path; nothing is stroked or filled here, so
    ''' painting is left to the caller.
    ''' </summary>
    Private Sub EPSCirc(ByVal x0 As Single, ByVal y0 As Single, ByVal r As Single)
        '指定中心位置、半径に円を描く
        PrintLine(fidEPS, "newpath")
        PrintLine(fidEPS, x0 & " " & y0 & " " & r & " 0 360 arc")
        PrintLine(fidEPS, "closepath")
    End Sub

    ''' <summary>
    ''' Draws edit markers only for a figure with no MfParent whose type is neither data source nor
    ''' unknown. When selected, handles are filled with the active or non-active handle color; then,
    ''' for non-group figures, start and end dots are drawn, larger when the figure is selected.
    ''' Coordinates are scaled by ZoomCanvas and rounded by CInt.
    ''' </summary>
    Public Sub ShowMarker(ByVal phdc As Integer)
        Dim i As Integer, n As Integer, n_step As Integer
        Dim hPen As Integer
        Dim hOldPen As Integer
        Dim vlp As Integer

        If MfParent Is Nothing AndAlso FigType <> FigTypeConstants.FIG_DATASOURCE AndAlso FigType <> FigTypeConstants.FIG_UNKNOWN Then
            ' n is the marker radius in pixels; it becomes 3 after the selection pass, so
            ' start/end dots grow when the figure is selected.
            n = 2
            If Selected Then
                If Me Is MfActive Then
                    ' hPen holds a solid brush, and that brush is what fills the Circ markers.
                    hPen = CreateSolidBrush(pubActiveHandleColor)
                Else
                    hPen = CreateSolidBrush(pubNonActiveHandleColor)
                End If
                hOldPen = SelectObject(phdc, hPen)
                If FigType = FigTypeConstants.FIG_CURVE Then
                    If FundType = "bezier" Then
                        ' With points stored as endpoint, control, control, endpoint, stepping by
                        ' 3 from 0 joins each endpoint to its outgoing control point, and stepping
                        ' from 2 joins each incoming control point to the next endpoint.
                        For i = 0 To dnn - 4 Step 3
                            Call Line0(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), CInt(ZoomCanvas * CSng(dx(i + 1))), CInt(ZoomCanvas * CSng(dy(i + 1))))
                        Next
                        For i = 2 To dnn - 4 Step 3
                            Call Line0(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), CInt(ZoomCanvas * CSng(dx(i + 1))), CInt(ZoomCanvas * CSng(dy(i + 1))))
                        Next
                        For i = 0 To dnn - 3
                            Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), n)
                        Next
                    Else
                        If pubShowVector Then
                            ' Vector handles sit just past the curve points, at dx(dn) and
                            ' dx(dn+1): the start handle links to point 0, the end handle to point
                            ' dn-1, and each handle shown widens the circle loop by one index.
                            If (UseVector And VectorStyleConstants.VECTOR_START_END) = VectorStyleConstants.VECTOR_START_END Then
                                For i = 0 To dnn - 1
                                    Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), n)
                                Next
                                Call Line0(phdc, CInt(ZoomCanvas * CSng(dx(0))), CInt(ZoomCanvas * CSng(dy(0))), CInt(ZoomCanvas * CSng(dx(dn))), CInt(ZoomCanvas * CSng(dy(dn))))
                                Call Line0(phdc, CInt(ZoomCanvas * CSng(dx(dn - 1))), CInt(ZoomCanvas * CSng(dy(dn - 1))), CInt(ZoomCanvas * CSng(dx(dn + 1))), CInt(ZoomCanvas * CSng(dy(dn + 1))))
                            ElseIf (UseVector And VectorStyleConstants.VECTOR_START) Then
                                For i = 0 To dnn - 2
                                    Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), n)
                                Next
                                Call Line0(phdc, CInt(ZoomCanvas * CSng(dx(0))), CInt(ZoomCanvas * CSng(dy(0))), CInt(ZoomCanvas * CSng(dx(dn))), CInt(ZoomCanvas * CSng(dy(dn))))
                            ElseIf (UseVector And VectorStyleConstants.VECTOR_END) Then
                                For i = 0 To dnn - 2
                                    Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), n)
                                Next
                                Call Line0(phdc, CInt(ZoomCanvas * CSng(dx(dn - 1))), CInt(ZoomCanvas * CSng(dy(dn - 1))), CInt(ZoomCanvas * CSng(dx(dn))), CInt(ZoomCanvas * CSng(dy(dn))))
                            Else
                                For i = 0 To dnn - 3
                                    Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), n)
                                Next
                            End If
                        Else
                            For i = 0 To dnn - 3
                                Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), n)
                            Next
                        End If
                    End If
                Else
                    ' A group with Isotropic set shows only its four corner circles, the layout
                    ' SetDiagonal writes, and returns early after freeing the brush.
                    If FigType = FigTypeConstants.FIG_GROUP AndAlso Isotropic Then
                        For i = 0 To 3
                            Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), n)
                        Next
                        vlp = SelectObject(phdc, hOldPen)
                        Call DeleteObject(vlp)
                        Exit Sub
                    End If
                    ' Long lists are thinned: dnn=2500 gives n_step=10 and circles at 0, 10, ...,
                    ' 2490, and the extra call below adds the last point 2499, which the step
                    ' skips.
                    If dnn < 1000 Then
                        n_step = 1
                    ElseIf dnn < 10000 Then
                        n_step = 10
                    Else
                        n_step = 100
                    End If
                    For i = 0 To dnn - 1 Step n_step
                        Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(i))), CInt(ZoomCanvas * CSng(dy(i))), n)
                    Next

                    If n_step <> 1 Then
                        Call Circ(phdc, CInt(ZoomCanvas * CSng(dx(dnn - 1))), CInt(ZoomCanvas * CSng(dy(dnn - 1))), n)
                    End If
                End If
                ' Restoring the old brush makes SelectObject return the one created above, so
                ' deleting vlp frees it.
                vlp = SelectObject(phdc, hOldPen)
                Call DeleteObject(vlp)
                n = 3
            End If

            If FigType <> FigTypeConstants.FIG_GROUP Then
                ' When MfPrev is Nothing and MfHead is not Closed, a yellow start dot of radius n
                ' is drawn; otherwise a light blue dot of fixed radius 2 is drawn.
                If MfPrev Is Nothing AndAlso Not MfHead.Closed Then
                    hPen = CreateSolidBrush(RGB(255, 255, 0))
                    hOldPen = SelectObject(phdc, hPen)
                    Call Circ(phdc, CInt(ZoomCanvas * StartX), CInt(ZoomCanvas * StartY), n)
                    vlp = SelectObject(phdc, hOldPen)
                    Call DeleteObject(vlp)
                Else
                    hPen = CreateSolidBrush(RGB(128, 128, 255))
                    hOldPen = SelectObject(phdc, hPen)
                    Call Circ(phdc, CInt(ZoomCanvas * StartX), CInt(ZoomCanvas * StartY), 2)
                    vlp = SelectObject(phdc, hOldPen)
                    Call DeleteObject(vlp)
                End If

                ' The end dot follows the same rule with MfNext: red at radius n, otherwise light
                ' blue at radius 2.
                If MfNext Is Nothing AndAlso Not MfHead.Closed Then
                    hPen = CreateSolidBrush(RGB(255, 0, 0))
                    hOldPen = SelectObject(phdc, hPen)
                    Call Circ(phdc, CInt(ZoomCanvas * TermX), CInt(ZoomCanvas * TermY), n)
                    vlp = SelectObject(phdc, hOldPen)
                    Call DeleteObject(vlp)
                Else
                    hPen = CreateSolidBrush(RGB(128, 128, 255))
                    hOldPen = SelectObject(phdc, hPen)
                    Call Circ(phdc, CInt(ZoomCanvas * TermX), CInt(ZoomCanvas * TermY), 2)
                    vlp = SelectObject(phdc, hOldPen)
                    Call DeleteObject(vlp)
                End If

            End If
        End If
    End Sub

End Class
