' Answers geometry queries on a figure and edits its points in place. The raw points live in
' dx/dy/dn, and the resampled points used for the queries live in zpx/zpy/zn. Every method here
' that changes dx or dy ends by calling CalcPoints(False), so zpx/zpy/zn are refreshed before the
' next query. Group figures pass ScalePosition and AdjustCoordinate down to their Children
' recursively, and the paste checks also look through single-child groups to the child. Pasted
' data is converted from axis values to page coordinates before it replaces the stored points. The
' arrow helpers map arrow style codes onto smaller sets of styles.
Option Strict Off
Option Explicit On

Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Friend Class MfMake
    '基本データ

    '子オブジェクト

    Public Function QueryX(ByVal y As Single, ByRef nStartIndex As Integer, ByVal nDirection As Integer) As Single
        '座標(x,y)で水平線を引き、図形と交わる点のx座標の1つを返す
        'その後、更に右側のx座標が必要ならnStartIndexをそのまま残して呼び出し
        Dim i As Integer
        ' -1.0E+33 is the result when no segment crosses y. nStartIndex then points past the
        ' scanned range, so a repeated call finds nothing as well.
        QueryX = -1.0E+33
        ' Forward scan over segments (i, i+1) of the computed points. A product <= 0 means y lies
        ' between the two endpoints, endpoints included. Horizontal segments are skipped, which
        ' also keeps the divisor nonzero.
        If nDirection > 0 Then
            For i = nStartIndex To zn - 2
                If (zpy(i) - y) * (zpy(i + 1) - y) <= 0 AndAlso zpy(i) <> zpy(i + 1) Then
                    ' Linear interpolation along the segment. Example: points (0,0) and (10,4)
                    ' with y=1 give (0*3 + 10*1)/4 = 2.5. A crossing that lands exactly on a
                    ' shared vertex can be returned by both segments that touch it.
                    QueryX = (zpx(i) * (zpy(i + 1) - y) + zpx(i + 1) * (y - zpy(i))) / (zpy(i + 1) - zpy(i))
                    ' Resume at the next segment, so repeated calls with the same variable walk
                    ' the crossings from left to right in point order.
                    nStartIndex = i + 1
                    Exit Function
                End If
            Next i
            ' zn makes the next forward call's loop empty, so that call returns the sentinel.
            nStartIndex = zn
        Else
            ' Backward scan. zpy(i + 1) is read, so nStartIndex must be at most zn - 2 when this
            ' branch starts.
            For i = nStartIndex To 0 Step -1
                If (zpy(i) - y) * (zpy(i + 1) - y) <= 0 AndAlso zpy(i) <> zpy(i + 1) Then
                    QueryX = (zpx(i) * (zpy(i + 1) - y) + zpx(i + 1) * (y - zpy(i))) / (zpy(i + 1) - zpy(i))
                    ' Step back past the matched segment for the next backward call.
                    nStartIndex = i - 1
                    Exit Function
                End If
            Next i
            ' -1 makes the next backward call's loop empty.
            nStartIndex = -1
        End If
    End Function

    ''' <summary>
    ''' zn is the number of computed points that QueryX scans, so it bounds the useful range of
    ''' nStartIndex.
    ''' </summary>
    Public Function GetZnCount() As Integer
        GetZnCount = zn
    End Function

    Public Function QueryMinX(ByVal bFullSelection As Boolean, ByVal OrgValue As Single) As Single
        'データのx座標の最小値を返す
        Dim i As Integer
        Dim Res As Single
        ' bFullSelection chooses whether the extent comes from MinX2 or from MinX.
        If bFullSelection Then
            Res = MinX2()
        Else
            Res = MinX()
        End If
        ' When the stored extent equals OrgValue and the figure is a function type, the extent is
        ' measured again from the curve itself. A throwaway copy is resampled at spacing "0.1",
        ' and its smallest zpx is taken. This object is left unchanged, and cpy must end up with
        ' at least one point because zpx(0) is read.
        If Res = OrgValue AndAlso (FigType = FigTypeConstants.FIG_FUNC1 Or FigType = FigTypeConstants.FIG_FUNC2) Then
            Dim cpy As MfMake
            cpy = New MfMake
            CopyObject(cpy, False, False)
            cpy.PointMode = InterpolateConstants.INTP_BYDISTANCE
            cpy.DistanceStr = "0.1"
            cpy.CalcPoints(False)
            Res = cpy.zpx(0)
            For i = 1 To cpy.zn - 1
                If cpy.zpx(i) < Res Then Res = cpy.zpx(i)
            Next i
        End If
        QueryMinX = Res
    End Function

    Public Function QueryMaxX(ByVal bFullSelection As Boolean, ByVal OrgValue As Single) As Single
        'データのx座標の最大値を返す
        Dim i As Integer
        Dim Res As Single
        If bFullSelection Then
            Res = MaxX2()
        Else
            Res = MaxX()
        End If
        ' Same fallback as QueryMinX, but the largest resampled x is kept.
        If Res = OrgValue AndAlso (FigType = FigTypeConstants.FIG_FUNC1 Or FigType = FigTypeConstants.FIG_FUNC2) Then
            Dim cpy As MfMake
            cpy = New MfMake
            CopyObject(cpy, False, False)
            cpy.PointMode = InterpolateConstants.INTP_BYDISTANCE
            cpy.DistanceStr = "0.1"
            cpy.CalcPoints(False)
            Res = cpy.zpx(0)
            For i = 1 To cpy.zn - 1
                If cpy.zpx(i) > Res Then Res = cpy.zpx(i)
            Next i
        End If
        QueryMaxX = Res
    End Function

    Public Function QueryMinY(ByVal bFullSelection As Boolean, ByVal OrgValue As Single) As Single
        'データのy座標の最小値を返す
        Dim i As Integer
        Dim Res As Single
        If bFullSelection Then
            Res = MinY2()
        Else
            Res = MinY()
        End If
        ' Same fallback as QueryMinX, applied to the resampled y values.
        If Res = OrgValue AndAlso (FigType = FigTypeConstants.FIG_FUNC1 Or FigType = FigTypeConstants.FIG_FUNC2) Then
            Dim cpy As MfMake
            cpy = New MfMake
            CopyObject(cpy, False, False)
            cpy.PointMode = InterpolateConstants.INTP_BYDISTANCE
            cpy.DistanceStr = "0.1"
            cpy.CalcPoints(False)
            Res = cpy.zpy(0)
            For i = 1 To cpy.zn - 1
                If cpy.zpy(i) < Res Then Res = cpy.zpy(i)
            Next i
        End If
        QueryMinY = Res
    End Function

    Public Function QueryMaxY(ByVal bFullSelection As Boolean, ByVal OrgValue As Single) As Single
        'データのy座標の最大値を返す
        Dim i As Integer
        Dim Res As Single
        If bFullSelection Then
            Res = MaxY2()
        Else
            Res = MaxY()
        End If
        ' Same fallback as QueryMinX, keeping the largest resampled y.
        If Res = OrgValue AndAlso (FigType = FigTypeConstants.FIG_FUNC1 Or FigType = FigTypeConstants.FIG_FUNC2) Then
            Dim cpy As MfMake
            cpy = New MfMake
            CopyObject(cpy, False, False)
            cpy.PointMode = InterpolateConstants.INTP_BYDISTANCE
            cpy.DistanceStr = "0.1"
            cpy.CalcPoints(False)
            Res = cpy.zpy(0)
            For i = 1 To cpy.zn - 1
                If cpy.zpy(i) > Res Then Res = cpy.zpy(i)
            Next i
        End If
        QueryMaxY = Res
    End Function

    Public Function Distance(ByVal X As Single, ByVal Y As Single) As Single
        '座標とオブジェクトのバウンディングボックスまでの距離を算出
        Dim dx As Single
        Dim dy As Single
        If X < dxmin Then
            dx = dxmin - X
        End If
        If X > dxmax Then
            dx = X - dxmax
        End If
        If Y < dymin Then
            dy = dymin - Y
        End If
        If Y > dymax Then
            dy = Y - dymax
        End If
        ' Euclidean distance to the nearest edge or corner, and 0 inside the box. Example: with a
        ' box x 0..10, y 0..5, the point (13,9) gives dx=3 and dy=4, so the result is 5.
        Distance = Sqrt(dx * dx + dy * dy)
    End Function

    ''' <summary>
    ''' True only for a plain group (FundType empty) whose every child is FIG_FUNDAMENTAL or is
    ''' itself such a group, checked recursively. A group with no children returns True.
    ''' </summary>
    Public Function IsGroupFundamental() As Boolean
        Dim MFT As MfMake
        If FigType <> FigTypeConstants.FIG_GROUP Then
            IsGroupFundamental = False
            Exit Function
        End If
        If FundType <> "" Then
            IsGroupFundamental = False
            Exit Function
        End If
        For Each MFT In Children
            If MFT.FigType <> FigTypeConstants.FIG_FUNDAMENTAL Then
                If MFT.IsGroupFundamental() = False Then
                    IsGroupFundamental = False
                    Exit Function
                End If
            End If
        Next MFT
        IsGroupFundamental = True
    End Function

    ''' <summary>
    ''' Moves a figure so that its centre keeps the same logical value when the axis mapping
    ''' changes. Physical ranges p1..p2 and q1..q2 map first to u1..u2/v1..v2 and afterwards to
    ''' X1..X2/Y1..Y2. Only the position changes, not the size.
    ''' </summary>
    Public Sub ScalePosition(ByVal p1 As Double, ByVal q1 As Double, ByVal p2 As Double, ByVal q2 As Double, ByVal u1 As Double, ByVal v1 As Double, ByVal u2 As Double, ByVal v2 As Double, ByVal bLogX1 As Boolean, ByVal bLogY1 As Boolean, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal bLogX2 As Boolean, ByVal bLogY2 As Boolean)
        '座標の移動
        Dim MFT As MfMake
        Dim DoneFlag As Boolean
        If FigType = FigTypeConstants.FIG_GROUP Then '選択したオブジェクトの中での最上位のグループ
            If FundType = "" Then
                ' IsGroupBounded is read before the children move. GroupComplete runs afterwards
                ' only when it was true.
                DoneFlag = IsGroupBounded()
                For Each MFT In Children
                    MFT.ScalePosition(p1, q1, p2, q2, u1, v1, u2, v2, bLogX1, bLogY1, X1, Y1, X2, Y2, bLogX2, bLogY2)
                Next MFT
                If DoneFlag Then
                    GroupComplete(0, 0, 0, 0)
                End If
            End If
        ElseIf FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso FundType <> "rectarea" AndAlso FundType <> "pagearea" Then '選択したオブジェクトの中で最上位の図形
            Dim u0 As Double '中心座標
            Dim v0 As Double
            Dim uLogic As Double '論理座標系での座標
            Dim vLogic As Double
            Dim xNew As Double '移動後の中心座標
            Dim yNew As Double
            'まず現在のオブジェクトの中心座標を求める
            u0 = (dxmin + dxmax) / 2
            v0 = (dymin + dymax) / 2
            '対数の場合には対数で直線的な場所で計算
            If bLogX1 Then
                u1 = Log10(u1)
                u2 = Log10(u2)
            End If
            If bLogX2 Then
                X1 = Log10(X1)
                X2 = Log10(X2)
            End If
            If bLogY1 Then
                v1 = Log10(v1)
                v2 = Log10(v2)
            End If
            If bLogY2 Then
                Y1 = Log10(Y1)
                Y2 = Log10(Y2)
            End If
            '論理座標系と物理座標系の対応により求める
            If bLogX1 = bLogX2 Then
                If u1 <> X1 Or u2 <> X2 Then
                    uLogic = u1 + (u0 - p1) * (u2 - u1) / (p2 - p1)
                    xNew = p1 + (uLogic - X1) * (p2 - p1) / (X2 - X1)
                Else
                    ' When neither range end changed, the centre stays put and the division by X2
                    ' - X1 is not reached.
                    xNew = u0
                End If
            Else
                ' When the scale type changes, the logical value is taken out of old log space
                ' with 10^ and into new log space with Log10 before it is mapped back.
                uLogic = u1 + (u0 - p1) * (u2 - u1) / (p2 - p1)
                If bLogX1 Then uLogic = 10 ^ uLogic
                If bLogX2 Then uLogic = Log10(uLogic)
                xNew = p1 + (uLogic - X1) * (p2 - p1) / (X2 - X1)
            End If
            If bLogY1 = bLogY2 Then
                If v1 <> Y1 Or v2 <> Y2 Then
                    ' Y is inverted: q2 pairs with v1/Y1 and q1 pairs with v2/Y2.
                    vLogic = v1 + (v0 - q2) * (v2 - v1) / (q1 - q2)
                    yNew = q2 + (vLogic - Y1) * (q1 - q2) / (Y2 - Y1)
                Else
                    yNew = v0
                End If
            Else
                vLogic = v1 + (v0 - q2) * (v2 - v1) / (q1 - q2)
                If bLogY1 Then vLogic = 10 ^ vLogic
                If bLogY2 Then vLogic = Log10(vLogic)
                yNew = q2 + (vLogic - Y1) * (q1 - q2) / (Y2 - Y1)
            End If
            ' Shifts the whole figure by the difference between the new centre and the old one.
            OffsetData(CSng(xNew - u0), CSng(yNew - v0))
        End If
    End Sub

    Public Function SetStartX(ByVal X As Single) As Boolean
        '先頭点のX座標設定
        'TRUEを返した場合、関数を呼び出した側で点を削除する必要がある 
        If MfPrev Is Nothing AndAlso MfNext Is Nothing Then
            If dn > 2 Then
                dx(0) = X
            ElseIf X = dx(1) AndAlso dy(0) = dy(1) Then
                SetStartX = True
            Else
                dx(0) = X
            End If
        Else
            MfHead.StartX = X
        End If
    End Function

    Public Function SetStartY(ByVal Y As Single) As Boolean
        '先頭点のY座標設定
        'TRUEを返した場合、関数を呼び出した側で点を削除する必要がある 
        If MfPrev Is Nothing AndAlso MfNext Is Nothing Then
            If dn > 2 Then
                dy(0) = Y
            ElseIf dx(0) = dx(1) AndAlso Y = dy(1) Then
                SetStartY = True
            Else
                dy(0) = Y
            End If
        Else
            MfHead.StartY = Y
        End If
    End Function

    Public Function SetStartXY(ByVal X As Single, ByVal Y As Single) As Boolean
        '先頭点の座標設定
        'TRUEを返した場合、関数を呼び出した側で点を削除する必要がある 
        If MfPrev Is Nothing AndAlso MfNext Is Nothing Then
            If dn > 2 Then
                dx(0) = X
                dy(0) = Y
            ElseIf X = dx(1) AndAlso Y = dy(1) Then
                SetStartXY = True
            Else
                dx(0) = X
                dy(0) = Y
            End If
        Else
            MfHead.StartX = X
            MfHead.StartY = Y
        End If
    End Function

    Public Function SetTermX(ByVal X As Single) As Boolean
        '終端点のX座標設定
        'TRUEを返した場合、関数を呼び出した側で点を削除する必要がある 
        If MfPrev Is Nothing AndAlso MfNext Is Nothing Then
            ' With more than two points the last point is dx(dn - 1). Otherwise the end is dx(1),
            ' which assumes exactly two points.
            If dn > 2 Then
                dx(dn - 1) = X
            ElseIf dx(0) = X AndAlso dy(0) = dy(1) Then
                SetTermX = True
            Else
                dx(1) = X
            End If
        Else
            MfTail.TermX = X
        End If
    End Function

    Public Function SetTermY(ByVal Y As Single) As Boolean
        '終端点のY座標設定
        'TRUEを返した場合、関数を呼び出した側で点を削除する必要がある 
        If MfPrev Is Nothing AndAlso MfNext Is Nothing Then
            If dn > 2 Then
                dy(dn - 1) = Y
            ElseIf dx(0) = dx(1) AndAlso dy(0) = Y Then
                SetTermY = True
            Else
                dy(1) = Y
            End If
        Else
            MfTail.TermY = Y
        End If
    End Function

    Public Function SetTermXY(ByVal X As Single, ByVal Y As Single) As Boolean
        '終端点の座標設定
        'TRUEを返した場合、関数を呼び出した側で点を削除する必要がある 
        If MfPrev Is Nothing AndAlso MfNext Is Nothing Then
            If dn > 2 Then
                dx(dn - 1) = X
                dy(dn - 1) = Y
            ElseIf dx(0) = X AndAlso dy(0) = Y Then
                SetTermXY = True
            Else
                dx(1) = X
                dy(1) = Y
            End If
        Else
            MfTail.TermX = X
            MfTail.TermY = Y
        End If
    End Function

    Public Sub PasteData(ByVal newdx() As Single, ByVal newdy() As Single, ByVal newdn As Integer, ByVal pxmin As Single, ByVal pymin As Single, ByVal pxmax As Single, ByVal pymax As Single, ByVal vxmin As Single, ByVal vymin As Single, ByVal vxmax As Single, ByVal vymax As Single, ByVal bLogX As Boolean, ByVal bLogY As Boolean)
        'XYデータを貼り付ける
        Dim i As Integer
        Dim BIN As Integer
        Dim bError As Boolean
        ' Only line and curve figures accept pasted XY data.
        If FigType <> FigTypeConstants.FIG_LINE And FigType <> FigTypeConstants.FIG_CURVE Then Exit Sub
        '対数の場合チェック
        If bLogX Then
            For i = 0 To newdn - 1
                If newdx(i) <= 0 Then
                    bError = True
                    Exit For
                End If
            Next i
            If bError Then
                GMsgBox("対数軸のX座標に0以下の値を貼り付けようとしました。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Sub
            End If
        End If
        If bLogY Then
            For i = 0 To newdn - 1
                If newdy(i) <= 0 Then
                    bError = True
                    Exit For
                End If
            Next i
            If bError Then
                GMsgBox("対数軸のY座標に0以下の値を貼り付けようとしました。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Sub
            End If
        End If
        '座標の計算
        If bLogX Then
            ' Natural log is used. Any log base gives the same result because the base cancels in
            ' the ratio. Arrays are reference types, so this overwrites the caller's newdx
            ' elements.
            For i = 0 To newdn - 1
                newdx(i) = CType(pxmin + (Log(CDbl(newdx(i))) - Log(CDbl(vxmin))) * (pxmax - pxmin) / (Log(CDbl(vxmax)) - Log(CDbl(vxmin))), Single)
            Next i
        Else
            For i = 0 To newdn - 1
                ' Linear map from value to page coordinates. Example: values 0..10 to page
                ' 100..200 turns 5 into 150.
                newdx(i) = pxmin + (newdx(i) - vxmin) * (pxmax - pxmin) / (vxmax - vxmin)
            Next i
        End If
        If bLogY Then
            For i = 0 To newdn - 1
                ' Y is inverted: vymin maps to pymax and vymax to pymin.
                newdy(i) = CType(pymax + (Log(CDbl(newdy(i))) - Log(CDbl(vymin))) * (pymin - pymax) / (Log(CDbl(vymax)) - Log(CDbl(vymin))), Single)
            Next i
        Else
            For i = 0 To newdn - 1
                ' Example: values 0..10 to page 0..50 turns 2 into 50 + 2*(-50)/10 = 40.
                newdy(i) = pymax + (newdy(i) - vymin) * (pymin - pymax) / (vymax - vymin)
            Next i
        End If
        'コピー
        BIN = CInt(100 * Int(newdn / 100) + 99)
        If BIN < newdn - 1 Then BIN = BIN + BIN100
        ReDim dx(BIN)
        ReDim dy(BIN)
        dn = newdn
        ' Copies 4 bytes per Single straight into the resized arrays. newdn must be at least 1,
        ' because element 0 of each array is referenced.
        RtlMoveMemorySS(dx(0), newdx(0), 4 * dn)
        RtlMoveMemorySS(dy(0), newdy(0), 4 * dn)
        CalcPoints(False)
    End Sub

    Public Sub PasteDataY(ByVal newdy() As Single, ByVal pymin As Single, ByVal pymax As Single, ByVal vymin As Single, ByVal vymax As Single, ByVal bLogY As Boolean)
        'Y座標データを貼り付ける
        Dim i As Integer
        Dim bError As Boolean
        ' Replaces only the y values of the existing dn points and keeps x. newdy must therefore
        ' hold at least dn values.
        If FigType <> FigTypeConstants.FIG_LINE And FigType <> FigTypeConstants.FIG_CURVE Then Exit Sub
        If bLogY Then
            '対数の場合チェック
            For i = 0 To dn - 1
                If newdy(i) <= 0 Then
                    bError = True
                    Exit For
                End If
            Next i
            ' On a log-axis error only the message is shown and dy stays as it was, but the
            ' CalcPoints below still runs.
            If bError Then
                GMsgBox("対数軸のY座標に0以下の値を貼り付けようとしました。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Else
                'Y座標の計算
                For i = 0 To dn - 1
                    dy(i) = CType(pymax + (Log(CDbl(newdy(i))) - Log(CDbl(vymin))) * (pymin - pymax) / (Log(CDbl(vymax)) - Log(CDbl(vymin))), Single)
                Next i
            End If
        Else
            For i = 0 To dn - 1
                dy(i) = pymax + (newdy(i) - vymin) * (pymin - pymax) / (vymax - vymin)
            Next i
        End If
        CalcPoints(False)
    End Sub

    Public Function CanPasteText() As Boolean
        '文字列貼り付けが可能ならTrueを返す
        Dim MFT As MfMake
        Try
            ' A plain group with exactly one child is judged by that child. Children is indexed
            ' from 1.
            If FigType = FigTypeConstants.FIG_GROUP AndAlso FundType = "" AndAlso ChildrenCount() = 1 Then
                MFT = Children(1)
            End If
            If MFT Is Nothing Then MFT = Me
            If MFT.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                ' Only fundamental figures accept text, and only when the clipboard holds
                ' non-empty text.
                If Clipboard.ContainsText Then
                    CanPasteText = Len(Clipboard.GetText) > 0
                Else
                    CanPasteText = False
                End If
            Else
                CanPasteText = False
            End If
        Catch ex As Exception
            CanPasteText = False
        End Try
    End Function

    Public Function CanPaste() As Boolean
        ' Errors resume at the next statement, so a failed lookup or clipboard check leaves the
        ' result at its default of False.
        On Error Resume Next
        Select Case FigType
            Case FigTypeConstants.FIG_FUNDAMENTAL
                ' A picture figure needs the matching clipboard format: an image for bitmaps, EMF
                ' for metafiles. Fundamentals without a picture return False.
                If Len(PictureName) > 0 Then
                    Dim MP As MfPicture
                    MP = MfPicCollection(PictureName)
                    If MP.IsBitmap Then
                        CanPaste = Clipboard.ContainsImage
                        Exit Function
                    ElseIf MP.IsMetafile Then
                        CanPaste = ClipboardGetFormatEMF(My.Forms.frmMain)
                        Exit Function
                    End If
                End If
            Case FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                CanPaste = Clipboard.ContainsText
            Case FigTypeConstants.FIG_GROUP
                ' Groups of lines, bargraph/bunpu groups and plain groups made of those accept
                ' text. A plain single-child group defers to its child.
                If IsGroupLine() Then
                    CanPaste = Clipboard.ContainsText
                    Exit Function
                End If
                Select Case FundType
                    Case "bargraph", "bunpu"
                        CanPaste = Clipboard.ContainsText
                        Exit Function
                End Select
                If FundType = "" Then
                    If ChildrenCount() = 1 Then
                        CanPaste = Children(1).CanPaste
                        Exit Function
                    End If
                    If IsGroupOf("bargraph") Then
                        CanPaste = Clipboard.ContainsText
                        Exit Function
                    End If
                    If IsGroupOf("bunpu") Then
                        CanPaste = Clipboard.ContainsText
                        Exit Function
                    End If
                End If
        End Select
    End Function

    ''' <summary>
    ''' Moves every point whose x exactly equals FromX, not just the first one found.
    ''' </summary>
    Public Sub MovePointX(ByVal FromX As Single, ByVal ToX As Single)
        'X座標をFromXからToXへ移動
        Dim i As Integer
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        For i = 0 To dn - 1
            If dx(i) = FromX Then dx(i) = ToX
        Next i
        CalcPoints(False)
    End Sub

    ''' <summary>
    ''' Moves every point whose y exactly equals FromY. Data-source figures are never changed.
    ''' </summary>
    Public Sub MovePointY(ByVal FromY As Single, ByVal ToY As Single)
        'Y座標をFromYからToYへ移動
        Dim i As Integer
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        For i = 0 To dn - 1
            If dy(i) = FromY Then dy(i) = ToY
        Next i
        CalcPoints(False)
    End Sub

    ''' <summary>
    ''' nMode 0 snaps each point to the nearest multiple of v. Any other nMode shifts the whole
    ''' figure so that one reference point lands on the grid.
    ''' </summary>
    Public Sub AdjustCoordinate(ByVal v As Single, ByVal nMode As Integer, ByVal nDir As Integer)
        'ある単位で座標整列
        'nDir == 0:XY  1:X方向のみ  2:Y方向のみ
        Dim i As Integer
        Dim MFT As MfMake
        Dim dx1 As Single
        Dim dy1 As Single
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        ' A plain group passes the adjustment to each child first, then goes on to process its own
        ' dx/dy.
        If FigType = FigTypeConstants.FIG_GROUP AndAlso FundType = "" Then
            For Each MFT In Children
                MFT.AdjustCoordinate(v, nMode, nDir)
            Next MFT
        End If
        Dim tmp As Single

        ' Round is Math.Round, which rounds halves to even. Example: v=5 and x=12.5 give
        ' Round(2.5)=2, which snaps to 10.
        tmp = 1 / v
        If nMode = 0 Then
            Select Case nDir
                Case 0
                    For i = 0 To dn - 1
                        dx(i) = CType(Round(dx(i) * tmp) * v, Single)
                        dy(i) = CType(Round(dy(i) * tmp) * v, Single)
                    Next i
                Case 1
                    For i = 0 To dn - 1
                        dx(i) = CType(Round(dx(i) * tmp) * v, Single)
                    Next i
                Case 2
                    For i = 0 To dn - 1
                        dy(i) = CType(Round(dy(i) * tmp) * v, Single)
                    Next i
            End Select
            CalcPoints(False)
        Else
            Select Case FigType
                ' Lines, curves and arcs snap their first point. Other figures snap the minimum
                ' corner of their bounding box. Example: v=5 and dx(0)=12 give a shift of
                ' 10-12=-2.
                Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_ARC
                    Select Case nDir
                        Case 0
                            dx1 = CType(Round(dx(0) * tmp) * v - dx(0), Single)
                            dy1 = CType(Round(dy(0) * tmp) * v - dy(0), Single)
                        Case 1
                            dx1 = CType(Round(dx(0) * tmp) * v - dx(0), Single)
                        Case 2
                            dy1 = CType(Round(dy(0) * tmp) * v - dy(0), Single)
                    End Select
                Case Else
                    Select Case nDir
                        Case 0
                            dx1 = CType(Round(dxmin * tmp) * v - dxmin, Single)
                            dy1 = CType(Round(dymin * tmp) * v - dymin, Single)
                        Case 1
                            dx1 = CType(Round(dxmin * tmp) * v - dxmin, Single)
                        Case 2
                            dy1 = CType(Round(dymin * tmp) * v - dymin, Single)
                    End Select
            End Select
            If dx1 <> 0 Then
                For i = 0 To dn - 1
                    dx(i) += dx1
                Next i
            End If
            If dy1 <> 0 Then
                For i = 0 To dn - 1
                    dy(i) += dy1
                Next i
            End If
            ' The points are recomputed only when a shift actually happened.
            If dx1 <> 0 Or dy1 <> 0 Then CalcPoints(False)
        End If
    End Sub

    Private Function OldArrow(ByVal a As ArrowStyleConstants) As ArrowStyleConstants
        ' An arrow value holds two styles, low = a Mod BIN100 and high = a \ BIN100. Each part is
        ' mapped on its own and the two are recombined as low + BIN100*high.
        OldArrow = OldArrowSub(a Mod BIN100) + BIN100 * OldArrowSub(a \ BIN100)
    End Function

    Private Function OldArrowSub(ByVal a As ArrowStyleConstants) As ArrowStyleConstants
        ' Semi and "2" variants fold to the base line/triangle/sharp styles. Circle2 and the small
        ' rhombus styles become ARROW_CIRCLE, and small circle2 and the rhombus styles become
        ' ARROW_SMALLCIRCLE.
        Select Case a
            Case ArrowStyleConstants.ARROW_SEMILINE_A, ArrowStyleConstants.ARROW_SEMILINE_B
                OldArrowSub = ArrowStyleConstants.ARROW_LINE
            Case ArrowStyleConstants.ARROW_TRIANGLE2, ArrowStyleConstants.ARROW_SEMITRIANGLE_A, ArrowStyleConstants.ARROW_SEMITRIANGLE_B, ArrowStyleConstants.ARROW_SEMITRIANGLE_A2, ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
                OldArrowSub = ArrowStyleConstants.ARROW_TRIANGLE
            Case ArrowStyleConstants.ARROW_SHARP2, ArrowStyleConstants.ARROW_SEMISHARP_A, ArrowStyleConstants.ARROW_SEMISHARP_B, ArrowStyleConstants.ARROW_SEMISHARP_A2, ArrowStyleConstants.ARROW_SEMISHARP_B2
                OldArrowSub = ArrowStyleConstants.ARROW_SHARP
            Case ArrowStyleConstants.ARROW_CIRCLE2, ArrowStyleConstants.ARROW_SMALLRMBS, ArrowStyleConstants.ARROW_SMALLRMBS2
                OldArrowSub = ArrowStyleConstants.ARROW_CIRCLE
            Case ArrowStyleConstants.ARROW_SMALLCIRCLE2, ArrowStyleConstants.ARROW_RMBS, ArrowStyleConstants.ARROW_RMBS2
                OldArrowSub = ArrowStyleConstants.ARROW_SMALLCIRCLE
            Case Else
                OldArrowSub = a
        End Select
    End Function
    Private Function OldArrow2(ByVal a As ArrowStyleConstants) As ArrowStyleConstants
        ' Same two-part split and recombination as OldArrow, using the finer mapping in
        ' OldArrowSub2.
        OldArrow2 = OldArrowSub2(a Mod BIN100) + BIN100 * OldArrowSub2(a \ BIN100)
    End Function

    Private Function OldArrowSub2(ByVal a As ArrowStyleConstants) As ArrowStyleConstants
        ' Unlike OldArrowSub, the "2" variants stay separate. Semi styles fold to their own base
        ' or "2" style, and each rhombus style maps to a circle of the matching variant.
        Select Case a
            Case ArrowStyleConstants.ARROW_SEMILINE_A, ArrowStyleConstants.ARROW_SEMILINE_B
                OldArrowSub2 = ArrowStyleConstants.ARROW_LINE
            Case ArrowStyleConstants.ARROW_SEMITRIANGLE_A, ArrowStyleConstants.ARROW_SEMITRIANGLE_B
                OldArrowSub2 = ArrowStyleConstants.ARROW_TRIANGLE
            Case ArrowStyleConstants.ARROW_SEMITRIANGLE_A2, ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
                OldArrowSub2 = ArrowStyleConstants.ARROW_TRIANGLE2
            Case ArrowStyleConstants.ARROW_SEMISHARP_A, ArrowStyleConstants.ARROW_SEMISHARP_B
                OldArrowSub2 = ArrowStyleConstants.ARROW_SHARP
            Case ArrowStyleConstants.ARROW_SEMISHARP_A2, ArrowStyleConstants.ARROW_SEMISHARP_B2
                OldArrowSub2 = ArrowStyleConstants.ARROW_SHARP2
            Case ArrowStyleConstants.ARROW_RMBS
                OldArrowSub2 = ArrowStyleConstants.ARROW_SMALLCIRCLE
            Case ArrowStyleConstants.ARROW_RMBS2
                OldArrowSub2 = ArrowStyleConstants.ARROW_SMALLCIRCLE2
            Case ArrowStyleConstants.ARROW_SMALLRMBS
                OldArrowSub2 = ArrowStyleConstants.ARROW_CIRCLE
            Case ArrowStyleConstants.ARROW_SMALLRMBS2
                OldArrowSub2 = ArrowStyleConstants.ARROW_CIRCLE2
            Case Else
                OldArrowSub2 = a
        End Select
    End Function
End Class
