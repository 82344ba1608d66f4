' Previews trapezoid deformations of figures on a GDI device context and applies a vertical shear
' to stored points. It also offers accessors for point data and splits a loop string of the form
' "{before}main{after}" into its three parts. The drawing and shear routines handle a figure,
' recurse into group children, then spread to MfPrev and MfNext. Operated is set on entry, and a
' figure whose Operated is already true is skipped, so it must be false for a figure to be
' processed. Group children receive the parent's reference box through mode 8, so a whole group
' deforms as one shape.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Partial Friend Class MfMake
    ''' <summary>
    ''' Draws the figure with its width scaled linearly by height. nIndex picks which y edge keeps
    ''' full width. nDeformMode picks the anchor column: 1 uses MinX2, 2 the midpoint, 4 MaxX2 and 8
    ''' the caller's box. kPercent is the width factor at the far edge.
    ''' </summary>
    Public Sub ShowTrpUD(ByVal phdc As Integer, ByVal nIndex As Integer, ByVal nDeformMode As Integer, ByVal kPercent As Single, Optional ByVal ValueX0 As Single = 0, Optional ByVal ValueY0 As Single = 0, Optional ByVal ValueX1 As Single = 0, Optional ByVal ValueY1 As Single = 0, Optional ByVal bNoMarker As Boolean = False)

        Dim d1x, d1y, d2x, d2y As Single
        ' Setting Operated first makes the MfPrev/MfNext spread at the end stop when it reaches a
        ' figure that has already been drawn.
        If Operated Then Exit Sub
        Operated = True
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        Dim i As Integer
        Dim vx, vy, k As Single
        ' For nIndex 0, d1y is MaxY2, so the row at MaxY2 keeps its width and the row at MinY2 is
        ' scaled by kPercent; the other branch swaps the two rows.
        If nIndex = 0 Then
            Select Case nDeformMode
                Case 3 : Exit Sub
                Case 1 : d1x = MinX2() : d1y = MaxY2() : d2x = MaxX2() : d2y = MinY2()
                Case 2 : d1x = (MinX2() + MaxX2()) / 2 : d1y = MaxY2() : d2x = MaxX2() : d2y = MinY2()
                Case 4 : d1x = MaxX2() : d1y = MaxY2() : d2x = MinX2() : d2y = MinY2()
                Case 8 : d1x = ValueX0 : d1y = ValueY0 : d2x = ValueX1 : d2y = ValueY1
                Case Else : Exit Sub
            End Select
        Else
            ' There is no Case Else here, so an unlisted mode leaves all four values at zero and
            ' the flat-box test below ends the call.
            Select Case nDeformMode
                Case 1 : d1x = MinX2() : d1y = MinY2() : d2x = MaxX2() : d2y = MaxY2()
                Case 2 : d1x = (MinX2() + MaxX2()) / 2 : d1y = MinY2() : d2x = MaxX2() : d2y = MaxY2()
                Case 4 : d1x = MaxX2() : d1y = MinY2() : d2x = MinX2() : d2y = MaxY2()
                Case 8 : d1x = ValueX0 : d1y = ValueY0 : d2x = ValueX1 : d2y = ValueY1
                Case 3 : Exit Sub
            End Select
        End If

        ' A flat box is skipped; equal y bounds would also make the divisor d2y - d1y zero.
        If d1x = d2x Or d1y = d2y Then Exit Sub

        ' The created pen is selected and the previous one kept in newpen. Every exit below
        ' reselects the old pen and deletes the created one in a single
        ' DeleteObject(SelectObject(...)).
        Dim verpen As Integer = CreatePen(PS_SOLID, 1, LineColor)
        Dim newpen As Integer = SelectObject(phdc, verpen)

        Select Case FigType
            ' Function and curve figures draw their computed polyline zpx/zpy of zn points, while
            ' plain lines use the data points dx/dy of dn points.
            Case FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2, FigTypeConstants.FIG_CURVE
                ' k runs linearly from 1 at d1y to kPercent at d2y, and x is scaled about d1x. For
                ' example, d1y=0, d2y=10, kPercent=0.5 and y=5 give k=(2.5+5)/10=0.75, so with
                ' d1x=0 a point at x=4 is drawn at x=3.
                vy = zpy(0) : k = ((zpy(0) - d1y) * kPercent + (d2y - zpy(0))) / (d2y - d1y)
                vx = d1x + k * (zpx(0) - d1x)
                ' Figure coordinates are multiplied by ZoomCanvas before they reach the device
                ' context.
                MoveToEx(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 0)
                For i = 1 To zn - 1
                    vy = zpy(i) : k = ((zpy(i) - d1y) * kPercent + (d2y - zpy(i))) / (d2y - d1y)
                    vx = d1x + k * (zpx(i) - d1x)
                    LineTo(phdc, ZoomCanvas * vx, ZoomCanvas * vy)
                Next i
            Case FigTypeConstants.FIG_LINE
                vy = dy(0) : k = ((dy(0) - d1y) * kPercent + (d2y - dy(0))) / (d2y - d1y)
                vx = d1x + k * (dx(0) - d1x)
                MoveToEx(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 0)
                For i = 1 To dn - 1
                    vy = dy(i) : k = ((dy(i) - d1y) * kPercent + (d2y - dy(i))) / (d2y - d1y)
                    vx = d1x + k * (dx(i) - d1x)
                    LineTo(phdc, ZoomCanvas * vx, ZoomCanvas * vy)
                Next i
            Case FigTypeConstants.FIG_GROUP
                ' Only plain groups and polypolygons are drawn through their children, each given
                ' mode 8, this group's box and no markers so they share one trapezoid. Other
                ' groups restore the pen and leave with no markers and no visit to MfPrev/MfNext.
                If Me.FundType = "" Or Me.FundType = "polypolygon" Then
                    For Each mp As MfMake In Children
                        mp.ShowTrpUD(phdc, nIndex, 8, kPercent, d1x, d1y, d2x, d2y, True)
                    Next
                Else
                    DeleteObject(SelectObject(phdc, newpen))
                    Exit Sub
                End If
        End Select
        DeleteObject(SelectObject(phdc, newpen))


        ' Markers are radius-2 circles at the deformed data points. For a curve with
        ' pubShowVector, the upper index is dnn - 1 for VECTOR_START_END, dnn - 2 for a single end
        ' vector and dnn - 3 otherwise; without pubShowVector it is always dnn - 3.
        If Not bNoMarker Then
            ' ベクター点
            If FigType = FigTypeConstants.FIG_CURVE Then
                If pubShowVector Then
                    Dim nn As Integer

                    Select Case UseVector
                        Case VectorStyleConstants.VECTOR_START_END : nn = dnn - 1
                        Case VectorStyleConstants.VECTOR_END, VectorStyleConstants.VECTOR_START : nn = dnn - 2
                        Case Else : nn = dnn - 3
                    End Select
                    For i = 0 To nn
                        vy = dy(i) : k = ((dy(i) - d1y) * kPercent + (d2y - dy(i))) / (d2y - d1y)
                        vx = d1x + k * (dx(i) - d1x)
                        Circ(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 2)
                    Next i
                Else
                    For i = 0 To dnn - 3
                        vy = dy(i) : k = ((dy(i) - d1y) * kPercent + (d2y - dy(i))) / (d2y - d1y)
                        vx = d1x + k * (dx(i) - d1x)
                        Circ(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 2)
                    Next i
                End If
            Else
                For i = 0 To dnn - 1
                    vy = dy(i) : k = ((dy(i) - d1y) * kPercent + (d2y - dy(i))) / (d2y - d1y)
                    vx = d1x + k * (dx(i) - d1x)
                    Circ(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 2)
                Next i
            End If
        End If

        ' Neighbours get the original mode, not 8, so each one computes its own bounding box.
        If MfPrev IsNot Nothing Then MfPrev.ShowTrpUD(phdc, nIndex, nDeformMode, kPercent)
        If MfNext IsNot Nothing Then MfNext.ShowTrpUD(phdc, nIndex, nDeformMode, kPercent)

    End Sub
    ''' <summary>
    ''' Left/right counterpart of ShowTrpUD, where k depends on x and heights are scaled about row
    ''' d1y. For nIndex 0, the column at MaxX2 keeps full height and MinX2 gets kPercent; modes 1, 2
    ''' and 4 anchor at MinY2, the midpoint and MaxY2.
    ''' </summary>
    Public Sub ShowTrpLR(ByRef phdc As Integer, ByVal nIndex As Integer, ByVal nDeformMode As Integer, ByVal kPercent As Single, Optional ByVal ValueX0 As Single = 0, Optional ByVal ValueY0 As Single = 0, Optional ByVal ValueX1 As Single = 0, Optional ByVal ValueY1 As Single = 0, Optional ByVal bNoMarker As Boolean = False)

        Dim d1x, d1y, d2x, d2y As Single
        If Operated Then Exit Sub
        Operated = True
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        Dim i As Integer
        Dim vx, vy, k As Single
        If nIndex = 0 Then
            Select Case nDeformMode
                Case 3 : Exit Sub
                Case 1 : d1x = MaxX2() : d1y = MinY2() : d2x = MinX2() : d2y = MaxY2()
                Case 2 : d1x = MaxX2() : d1y = (MaxY2() + MinY2()) / 2 : d2x = MinX2() : d2y = MaxY2()
                Case 4 : d1x = MaxX2() : d1y = MaxY2() : d2x = MinX2() : d2y = MinY2()
                Case 8 : d1x = ValueX0 : d1y = ValueY0 : d2x = ValueX1 : d2y = ValueY1
                Case Else : Exit Sub
            End Select
        Else
            Select Case nDeformMode
                Case 1 : d1x = MinX2() : d1y = MinY2() : d2x = MaxX2() : d2y = MaxY2()
                Case 2 : d1x = MinX2() : d1y = (MaxY2() + MinY2()) / 2 : d2x = MaxX2() : d2y = MaxY2()
                Case 4 : d1x = MinX2() : d1y = MaxY2() : d2x = MaxX2() : d2y = MinY2()
                Case 8 : d1x = ValueX0 : d1y = ValueY0 : d2x = ValueX1 : d2y = ValueY1
                Case 3 : Exit Sub
            End Select
        End If

        ' Equal x bounds would make the divisor d2x - d1x zero.
        If d1x = d2x Or d1y = d2y Then Exit Sub

        Dim verpen As Integer = CreatePen(PS_SOLID, 1, LineColor)
        Dim newpen As Integer = SelectObject(phdc, verpen)

        Select Case FigType
            Case FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2, FigTypeConstants.FIG_CURVE
                ' For example, d1x=10, d2x=0, kPercent=2 and x=5 give k=(-10-5)/(-10)=1.5, so with
                ' d1y=0 a point at y=4 is drawn at y=6.
                vx = zpx(0) : k = ((zpx(0) - d1x) * kPercent + (d2x - zpx(0))) / (d2x - d1x)
                vy = d1y + k * (zpy(0) - d1y)
                MoveToEx(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 0)
                For i = 1 To zn - 1
                    vx = zpx(i) : k = ((zpx(i) - d1x) * kPercent + (d2x - zpx(i))) / (d2x - d1x)
                    vy = d1y + k * (zpy(i) - d1y)
                    LineTo(phdc, ZoomCanvas * vx, ZoomCanvas * vy)
                Next i
            Case FigTypeConstants.FIG_LINE
                vx = dx(0) : k = ((dx(0) - d1x) * kPercent + (d2x - dx(0))) / (d2x - d1x)
                vy = d1y + k * (dy(0) - d1y)
                MoveToEx(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 0)
                For i = 1 To dn - 1
                    vx = dx(i) : k = ((dx(i) - d1x) * kPercent + (d2x - dx(i))) / (d2x - d1x)
                    vy = d1y + k * (dy(i) - d1y)
                    LineTo(phdc, ZoomCanvas * vx, ZoomCanvas * vy)
                Next i
            Case FigTypeConstants.FIG_GROUP
                ' The same group rule as in ShowTrpUD applies: children share this box through
                ' mode 8, and other group kinds leave early.
                If Me.FundType = "" Or Me.FundType = "polypolygon" Then
                    For Each mp As MfMake In Children
                        mp.ShowTrpLR(phdc, nIndex, 8, kPercent, d1x, d1y, d2x, d2y, True)
                    Next
                Else
                    DeleteObject(SelectObject(phdc, newpen))
                    Exit Sub
                End If
        End Select
        DeleteObject(SelectObject(phdc, newpen))


        If Not bNoMarker Then
            ' ベクター点
            If FigType = FigTypeConstants.FIG_CURVE Then
                If pubShowVector Then
                    Dim nn As Integer

                    Select Case UseVector
                        Case VectorStyleConstants.VECTOR_START_END : nn = dnn - 1
                        Case VectorStyleConstants.VECTOR_END, VectorStyleConstants.VECTOR_START : nn = dnn - 2
                        Case Else : nn = dnn - 3
                    End Select
                    For i = 0 To nn
                        vx = dx(i) : k = ((dx(i) - d1x) * kPercent + (d2x - dx(i))) / (d2x - d1x)
                        vy = d1y + k * (dy(i) - d1y)
                        Circ(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 2)
                    Next i
                Else
                    For i = 0 To dnn - 3
                        vx = dx(i) : k = ((dx(i) - d1x) * kPercent + (d2x - dx(i))) / (d2x - d1x)
                        vy = d1y + k * (dy(i) - d1y)
                        Circ(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 2)
                    Next i
                End If
            Else
                For i = 0 To dnn - 1
                    vx = dx(i) : k = ((dx(i) - d1x) * kPercent + (d2x - dx(i))) / (d2x - d1x)
                    vy = d1y + k * (dy(i) - d1y)
                    Circ(phdc, ZoomCanvas * vx, ZoomCanvas * vy, 2)
                Next i
            End If
        End If

        If MfPrev IsNot Nothing Then MfPrev.ShowTrpLR(phdc, nIndex, nDeformMode, kPercent)
        If MfNext IsNot Nothing Then MfNext.ShowTrpLR(phdc, nIndex, nDeformMode, kPercent)

    End Sub


    ''' <summary>
    ''' Shears the stored data points about column X: each y drops by TanR times its distance right
    ''' of X. For example, X=10 and TanR=0.5 move (14, 3) to (14, 1), and points at x=10 stay put.
    ''' Unlike the previews, this changes the figure's data.
    ''' </summary>
    Public Sub PlgVert(ByVal X As Single, ByVal TanR As Single)
        If Operated Then Exit Sub
        Operated = True
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        Dim i As Integer

        Select Case FigType
            Case FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_LINE
                For i = 0 To dn - 1
                    dy(i) -= TanR * (dx(i) - X)
                Next
            ' Children are sheared first, then GetChildrenRange refreshes this group's range from
            ' them; other group kinds stop without recalculating or spreading.
            Case FigTypeConstants.FIG_GROUP
                If Me.FundType = "" Or Me.FundType = "polypolygon" Then
                    For Each mp As MfMake In Children
                        mp.PlgVert(X, TanR)
                    Next
                    GetChildrenRange()
                Else
                    Exit Sub
                End If
        End Select
        ' CalcPoints(True) rebuilds the derived points after the change; figure types not listed
        ' above reach it with their data untouched.
        CalcPoints(True)

        If MfPrev IsNot Nothing Then MfPrev.PlgVert(X, TanR)
        If MfNext IsNot Nothing Then MfNext.PlgVert(X, TanR)

    End Sub
    Public Function DataCount() As Integer
        DataCount = dn
    End Function
    ''' <summary>
    ''' Capacity grows in blocks: the new upper bound is new_dn rounded down to a multiple of
    ''' BIN100, plus BIN99. The arrays are reallocated only when that exceeds the current bound, and
    ''' shrinking just lowers dn and keeps the arrays.
    ''' </summary>
    Public Sub SetDataCount(ByVal new_dn As Integer)
        Dim mm As Integer
        If new_dn > dn Then
            mm = BIN100 * (new_dn \ BIN100) + BIN99
            If mm > UBound(dx) Then
                ReDim Preserve dx(mm)
                ReDim Preserve dy(mm)
            End If
        End If
        dn = new_dn
    End Sub
    Public Function CoordinateCount() As Integer
        CoordinateCount = vtn
    End Function
    ''' <summary>
    ''' Closedness is read from MfHead rather than this figure, so figures sharing a head report the
    ''' same value.
    ''' </summary>
    Public Function IsClosed() As Boolean
        IsClosed = MfHead.Closed
    End Function
    ''' <summary>
    ''' The walk starts at the parent, so a figure is never its own offspring; the result is True
    ''' when m is any ancestor along MfParent.
    ''' </summary>
    Public Function IsOffspringOf(ByRef m As MfMake) As Boolean
        Dim mm As MfMake
        mm = MfParent
        Do While mm IsNot Nothing
            If mm Is m Then
                IsOffspringOf = True : Exit Function
            End If
            mm = mm.MfParent
        Loop
        IsOffspringOf = False
    End Function
    ''' <summary>
    ''' Unlike SetDataCount, this always reallocates, so it can also shrink the arrays and drop
    ''' entries past the new bound; it then recalculates with CalcPoints(False).
    ''' </summary>
    Public Sub SetLastIndex(ByVal i As Integer)
        dn = i + 1
        Dim ll As Integer = BIN100 * (dn \ BIN100)
        ReDim Preserve dx(ll + BIN99), dy(ll + BIN99)
        CalcPoints(False)
    End Sub
    ''' <summary>
    ''' Nothing is recalculated here, and an i outside the array bounds throws.
    ''' </summary>
    Public Sub SetDataXY(ByVal i As Integer, ByVal X As Single, ByVal Y As Single)
        dx(i) = X
        dy(i) = Y
    End Sub
    ''' <summary>
    ''' LoopStr is read as "{before}main{after}", where the leading group is optional. For example,
    ''' "{a}b{c}" gives "a", "b" and "c" from BeforeLoop, MainLoop and AfterLoop.
    ''' </summary>
    Public Function BeforeLoop() As String
        ' 繰り返しの前半部分を求める（'V:1{'Vの場合)
        Dim s As String = Trim(LoopStr)
        If Left(s, 1) <> "{" Then
            BeforeLoop = ""
        Else
            ' インデックスのを飛ばす
            Dim i As Integer = InStr(s, "}")
            ' With no "}", the rest of the string is the prefix and "}" is appended to LoopStr, so
            ' this call changes LoopStr for later calls.
            If i = 0 Then
                BeforeLoop = Trim(Mid(s, 2))
                LoopStr = LoopStr & "}" ' 補う
            Else
                ' InStr and Mid are 1-based, so Mid(s, 2, i - 2) is exactly the text between the
                ' first pair of braces.
                BeforeLoop = Trim(Mid(s, 2, i - 2))
            End If
        End If
    End Function
    Public Function MainLoop() As String
        ' 繰り返しの中心を求める
        Dim s As String = Trim(LoopStr)
        ' An unclosed leading "{" leaves no main part, so "" is returned.
        If Left(s, 1) = "{" Then
            Dim i As Integer = InStr(s, "}")
            If i = 0 Then
                MainLoop = "" : Exit Function
            End If
            s = Mid(s, i + 1) ' "}"の後ろを取り出す
        End If
        ' The main part ends at the next "{", or takes all remaining text when there is none.
        Dim j As Integer = InStr(s, "{")
        If j = 0 Then
            MainLoop = Trim(s) ' 繰り返しはない
        Else
            MainLoop = Trim(Left(s, j - 1)) ' 繰り返しの中心
        End If
    End Function
    ''' <summary>
    ''' Returns the text inside the first "{...}" after the main part. For example, "b{c" returns
    ''' "c" and turns LoopStr into "b{c}".
    ''' </summary>
    Public Function AfterLoop() As String
        ' 繰り返しの後半部分を求める
        Dim s As String = Trim(LoopStr)
        If Left(s, 1) = "{" Then
            Dim i As Integer = InStr(s, "}")
            If i = 0 Then
                AfterLoop = "" : Exit Function
            End If
            s = Mid(s, i + 1) ' "}"の後ろを取り出す
        End If
        Dim j As Integer = InStr(s, "{")
        If j = 0 Then
            AfterLoop = "" ' 繰り返しはない
        Else
            ' 最初の"{"の後を取り出す
            s = Mid(s, j + 1)
            j = InStr(s, "}")
            If j = 0 Then
                AfterLoop = Trim(s) ' 後ろに "{...}" はない
                LoopStr = LoopStr & "}" '補う
            Else
                AfterLoop = Trim(Left(s, j - 1))
            End If
        End If
    End Function

End Class
