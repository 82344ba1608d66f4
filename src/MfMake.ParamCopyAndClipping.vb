' Handles two jobs for a drawing object. It pulls copyable parameter values out of the object's
' command text or its least-squares comment, and it applies GDI/EPS clipping for basic shapes. It
' also maps the current pen position between rotated and unrotated coordinates, and moves the
' guide point between the start and end of the selection. It resizes the object's point set to fit
' its bitmap, and bilinearly warps points across children and linked neighbours. CanCopyParam
' tests the same conditions that make CopyParam return a non-Nothing array, so callers can check
' it first.
Imports System.Runtime.InteropServices

Partial Class MfMake

    '-------- コピーモード用フィールド --------

    '描画オブジェクトのコレクション
    '図形の最小外接矩形の座標
    '矩形のフォント回転
    Public Function CopyParam() As String()
        '現在のLoopStrからパラメータをコピーする。
        Dim r As String, lpstr As String
        ' s stays Nothing unless one of the two formats below matches, so callers get Nothing when
        ' there is nothing to copy.
        Dim p1 As Integer, nCount As Integer, s() As String = Nothing
        Dim NeedConvert As Boolean
        lpstr = Trim(LoopStr)
        ' First pass only counts the colon-separated segments between "{" and the first "}" that
        ' contain "="; the second pass below fills an array of exactly that size. Example:
        ' "{a=1:b:c=3}" counts 2, because "b" has no "=".
        If Left$(lpstr, 1) = "{" Then
            p1 = InStr(lpstr, "}")
            If p1 > 0 Then
                ' Keeps only the text between the braces and ignores anything after "}". "{}"
                ' yields an empty string, a count of 0, and a fall-through to the least-squares
                ' check.
                lpstr = Mid(lpstr, 2, p1 - 2)
                Do
                    p1 = InStr(lpstr, ":")
                    If p1 = 0 Then Exit Do
                    r = Left(lpstr, p1 - 1)
                    lpstr = Mid(lpstr, p1 + 1)
                    If InStr(r, "=") > 0 Then nCount += 1
                Loop
                ' The last segment has no trailing colon, so it is checked separately after the
                ' loop.
                If InStr(lpstr, "=") > 0 Then nCount += 1
            End If
        End If
        If nCount > 0 Then
            Dim w() As String = New String(nCount - 1) {}
            Dim p2 As Integer
            ' Re-parses LoopStr from scratch because the counting pass consumed lpstr. These guard
            ' branches can only fire if LoopStr changed between the passes.
            lpstr = Trim(LoopStr)
            If Left$(lpstr, 1) <> "{" Then
                s = Nothing
                GoTo CopyParam_EXIT
            End If
            p1 = InStr(lpstr, "}")
            If p1 = 0 Then
                s = Nothing
                GoTo CopyParam_EXIT
            End If
            lpstr = Mid(lpstr, 2, p1 - 2)
            nCount = 0
            Do
                p1 = InStr(lpstr, ":")
                If p1 = 0 Then Exit Do
                r = Left(lpstr, p1 - 1)
                lpstr = Mid(lpstr, p1 + 1)
                p2 = InStr(r, "=")
                If p2 > 0 Then
                    ' The value is everything after the first "=", so "x=a=b" copies "a=b". With
                    ' "{a=1:b:c=3}" the result is {"1", "3"}.
                    w(nCount) = Mid$(r, p2 + 1)
                    nCount = nCount + 1
                End If
            Loop
            p2 = InStr(lpstr, "=")
            If p2 > 0 Then
                w(nCount) = Mid$(lpstr, p2 + 1)
                nCount = nCount + 1
            End If
            s = w
            GoTo CopyParam_EXIT
        End If
        '最小二乗法の場合
        Dim t() As String = New String(4) {}
        r = CommentStr
        '「【最小二乗】」
        If InStr(r, "【最小二乗】" & vbCrLf & "y =") = 1 Then
            NeedConvert = True
        End If
        If InStr(r.ToLower, "[least squares fitting]" & vbCrLf & "y =") = 1 Then
            NeedConvert = True
        End If
        If NeedConvert Then
            ' Each label is searched only in the text left after the previous value, so the labels
            ' must appear in the order a, b, r, r2, p. Searching "r =" never matches "r2 =",
            ' because of the "2" before the space.
            p1 = InStr(r, "a =")                  '傾き
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            r = Mid(r, p1 + 3)
            p1 = InStr(r, vbCrLf)
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            t(0) = Left(r, p1 - 1)
            p1 = InStr(r, "b =")                 'Y切片
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            r = Mid(r, p1 + 3)
            p1 = InStr(r, vbCrLf)
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            t(1) = Left(r, p1 - 1)
            p1 = InStr(r, "r =")
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            r = Mid(r, p1 + 3)
            p1 = InStr(r, vbCrLf)
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            t(2) = Left(r, p1 - 1)
            p1 = InStr(r, "r2 =")
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            r = Mid(r, p1 + 4)
            p1 = InStr(r, vbCrLf)
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            t(3) = Left(r, p1 - 1)
            p1 = InStr(r, "p =")
            If p1 = 0 Then
                GoTo CopyParam_SET
            End If
            r = Mid(r, p1 + 3)
            ' The p value may be the last line without a trailing CRLF, so the rest of the text is
            ' taken as-is.
            p1 = InStr(r, vbCrLf)
            If p1 = 0 Then
                t(4) = r
            Else
                t(4) = Left(r, p1 - 1)
            End If
' Reached either after all five values or on the first missing label. Either way the partially
' filled array is returned rather than Nothing.
CopyParam_SET:
            s = t
        End If
CopyParam_EXIT:
        CopyParam = s
    End Function
    Public Function CanCopyParam() As Boolean
        Dim r As String, n1 As Integer
        Dim lpstr As String
        Dim nCount As Integer
        lpstr = Trim(LoopStr)
        ' Repeats CopyParam's brace-counting test. A True result on either branch guarantees
        ' CopyParam returns an array.
        If Left$(lpstr, 1) = "{" Then
            '描画命令
            n1 = InStr(lpstr, "}")
            If n1 > 0 Then
                lpstr = Mid(lpstr, 2, n1 - 2)
                Do
                    n1 = InStr(lpstr, ":")
                    If n1 = 0 Then Exit Do
                    r = Left(lpstr, n1 - 1)
                    lpstr = Mid(lpstr, n1 + 1)
                    If InStr(r, "=") > 0 Then nCount = nCount + 1
                Loop
                If InStr(lpstr, "=") > 0 Then nCount = nCount + 1
                If nCount > 0 Then
                    CanCopyParam = True
                    Exit Function
                End If
            End If
        End If
        '最小二乗法の場合
        If InStr(CommentStr, "【最小二乗】" & vbCrLf & "y =") = 1 Then
            CanCopyParam = True
        ElseIf InStr(CommentStr.ToLower(), "[least squares fitting]" & vbCrLf & "y =") = 1 Then
            CanCopyParam = True
        End If
    End Function

#Region "Fundamental"
    Private Function RenderFundamentalClip(ByVal phdc As Integer) As Boolean
        Dim rx2 As Single
        Dim i As Integer
        Dim hRgn As Integer

        ' Every shape below gets the same render scaling and the constant -1000 as its third
        ' argument, so all of them go through the shared shape drawers.
        rx2 = pubRenderScaling

        Select Case FundType
            ' An empty FundType selects the clip shape by the numeric PicSizeClip code instead.
            ' Codes 1–8 pick a shape, and any other code falls back to a rectangle.
            Case ""
                Select Case PicSizeClip
                    Case 1
                        DrawEllipse(phdc, rx2, -1000)
                    Case 2
                        DrawRoundRect(phdc, rx2, -1000)
                    Case 3
                        DrawTriangleUp(phdc, rx2, -1000)
                    Case 4
                        DrawTriangleDown(phdc, rx2, -1000)
                    Case 5
                        DrawTriangleLeft(phdc, rx2, -1000)
                    Case 6
                        DrawTriangleRight(phdc, rx2, -1000)
                    Case 7
                        DrawRhombus(phdc, rx2, -1000, False)
                    Case 8     'Custom
                        Dim xi() As String, yi() As String
                        ' MinStr and MaxStr hold "|"-separated x and y percentages of the bounding
                        ' box, one per vertex. Example: dxmin=0, dxmax=200, xi="50" gives x = rx2
                        ' * (100 + RenderOffsetX).
                        xi = Split(MinStr, "|")
                        yi = Split(MaxStr, "|")
                        Dim n As Integer
                        n = xi.Count()
                        '各頂点の座標
                        Dim p(,) As Integer = New Integer(n - 1, 1) {}
                        For i = 0 To n - 1
                            p(i, 0) = rx2 * (dxmin + 0.01 * (dxmax - dxmin) * Val(xi(i)) + RenderOffsetX)
                            p(i, 1) = rx2 * (dymin + 0.01 * (dymax - dymin) * Val(yi(i)) + RenderOffsetY)
                        Next

                        ' Passing p(0,0) hands GDI the start of the 2-D array. .NET stores it
                        ' row-major, so each vertex's x and y are contiguous, as the POINT array
                        ' expects.
                        hRgn = CreatePolygonRgn(p(0, 0), n, m_PolyFillMode)
                        SelectClipRgn(phdc, hRgn)
                        ' SelectClipRgn keeps its own copy of the region, so the handle is deleted
                        ' right away without losing the clip.
                        DeleteObject(hRgn)
                        ' The same polygon is written to the EPS output so the printed clip
                        ' matches the screen clip.
                        If fidEPS Then
                            EPSNewPath(p, n)
                            EPSClip()
                        End If
                    Case Else
                        DrawRect(phdc, rx2, -1000, False, 0)
                End Select
            Case "rect"
                DrawRect(phdc, rx2, -1000, False, 0)
            Case "ellipse"
                DrawEllipse(phdc, rx2, -1000)
            Case "oellipse"
                DrawOEllipse(phdc, rx2, -1000, False)
            Case "rrect"
                DrawRoundRect(phdc, rx2, -1000)
            Case "tridown"
                DrawTriangleDown(phdc, rx2, -1000)
            Case "triup"
                DrawTriangleUp(phdc, rx2, -1000)
            Case "trileft"
                DrawTriangleLeft(phdc, rx2, -1000)
            Case "triright"
                DrawTriangleRight(phdc, rx2, -1000)
            Case "rhombus"
                DrawRhombus(phdc, rx2, -1000, False)
        End Select
    End Function
#End Region

    'リソースが取得できないままエラーになることがあるため、
    'エラーをトラップし、確実に初期化してしまう。
    Private Sub TryResetClip(ByVal phdc As Integer)
        Try
            ' A region handle of 0 removes the clipping region from the device context.
            SelectClipRgn(phdc, 0)
            If fidEPS Then
                PrintLine(fidEPS, "initclip")
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub TrySelectClip(ByVal phdc As Integer, ByVal hRgn As Integer)
        Try
            SelectClipRgn(phdc, hRgn)
            If fidEPS Then
                PrintLine(fidEPS, "initclip")
            End If
        Catch ex As Exception

        End Try
    End Sub
    '現在の座標を調べる。
    Private Sub GetCurrentPositionEx2(ByVal hdc As Integer, ByRef pt() As Integer)
        ' Fills pt(0) and pt(1) from the API. When the font is rotated, (x, y) is turned into (y,
        ' -x), the reverse of MoveToEx2's mapping.
        GetCurrentPositionEx(hdc, pt(0))
        If bFontRotated Then
            Dim w As Integer
            w = pt(0)
            pt(0) = pt(1)
            pt(1) = -w
        End If
    End Sub
    '現在の座標を調べる。
    Private Sub GetCurrentPositionEx2(ByVal hdc As Integer, ByRef pt() As Single)
        Dim a(1) As Integer
        ' Reads into an Integer buffer and converts, because the API writes integer coordinates.
        ' The same rotation as the Integer overload applies.
        GetCurrentPositionEx(hdc, a(0))
        If bFontRotated Then
            pt(0) = a(1)
            pt(1) = -a(0)
        Else
            pt(0) = a(0)
            pt(1) = a(1)
        End If
    End Sub
    '現在の座標を設定する。(いわゆるMoveTo)
    Private Sub MoveToEx2(ByVal hdc As Integer, ByVal x As Single, ByVal y As Single)
        If bFontRotated Then
            ' Rotated mode sends (x, y) to (-y, x). A point read back by GetCurrentPositionEx2 and
            ' passed here returns to the same device position.
            MoveToEx(hdc, Sng2Int(-y), Sng2Int(x), 0)
        Else
            MoveToEx(hdc, Sng2Int(x), Sng2Int(y), 0)
        End If
    End Sub



    Public Sub RenderColorRect(ByVal pic As PictureBox, ByVal Color As Integer)
        Dim x(3) As Integer, PenAlpha As Integer, bOldPen As Integer, bOldBrush As Integer, BrushAlpha As Integer
        ' Bounds are multiplied by ZoomCanvas only, with no render offset, so the rectangle is in
        ' the picture box's zoomed pixel space.
        x(0) = dxmin * ZoomCanvas
        x(1) = dymin * ZoomCanvas
        x(2) = dxmax * ZoomCanvas
        x(3) = dymax * ZoomCanvas
        Using ndc As Graphics = pic.CreateGraphics()
            Dim phdc As Integer = ndc.GetHdc().ToInt32()
            PenAlpha = SelectPen(phdc, 1!, 0, Color, bOldPen)
            ' The brush is white, so the rectangle's interior is painted white inside the colored
            ' outline.
            BrushAlpha = SelectBrush(phdc, 1, &HFFFFFF, bOldBrush)
            ' GDI Rectangle excludes the right and bottom edge, so +1 makes the outline reach
            ' dxmax and dymax.
            Rectangle(phdc, x(0), x(1), x(2) + 1, x(3) + 1)
            RestoreObjects(phdc, bOldPen, PenAlpha)
            RestoreObjects(phdc, bOldBrush, BrushAlpha)
            ' The HDC must be released before the Graphics object is disposed, so the release sits
            ' inside the Using block.
            ndc.ReleaseHdc()
        End Using
    End Sub

    ''' <summary>
    ''' Toggles pubGuideX/pubGuideY between the head object's start point and the tail object's end
    ''' point. A group counts only when it has no FundType and exactly one child.
    ''' </summary>
    Public Sub GuideToStartOrEnd(ByVal bFullSelected As Boolean)
        Dim x As Single, y As Single
        If bFullSelected Then
            '制御点(始点)座標を調べる
            x = -1.0E+33
            Select Case MfHead.FigType
                Case FigTypeConstants.FIG_GROUP
                    If MfHead.FundType = "" AndAlso MfHead.ChildrenCount() = 1 Then
                        x = MfHead.Children(1).StartX
                        y = MfHead.Children(1).StartY
                    End If
                Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                    x = MfHead.StartX
                    y = MfHead.StartY
            End Select
            If x > -1.0E+33 Then
                ' Moves to the start only if the guide is not already there. Otherwise it falls
                ' through to the tail's end point, so repeated calls alternate.
                If pubGuideX <> x OrElse pubGuideY <> y Then
                    pubGuideX = x      '基点座標を修正
                    pubGuideY = y
                    Exit Sub
                End If
            End If
            Select Case MfTail.FigType
                Case FigTypeConstants.FIG_GROUP
                    If MfTail.FundType = "" AndAlso MfTail.ChildrenCount() = 1 Then
                        x = MfTail.Children(1).TermX
                        y = MfTail.Children(1).TermY
                    End If
                Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                    x = MfTail.TermX
                    y = MfTail.TermY
            End Select
            If x > -1.0E+33 Then
                pubGuideX = x      '基点座標を修正
                pubGuideY = y
            End If
        Else
            ' For a single object the guide alternates between its own start and end. A one-child
            ' group delegates to the child.
            Select Case FigType
                Case FigTypeConstants.FIG_GROUP
                    If FundType = "" AndAlso ChildrenCount() = 1 Then
                        Children(1).GuideToStartOrEnd(False)
                    End If
                Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                    If pubGuideX <> Me.StartX OrElse pubGuideY <> Me.StartY Then
                        pubGuideX = Me.StartX      '基点座標を修正
                        pubGuideY = Me.StartY
                    Else
                        pubGuideX = Me.TermX      '基点座標を修正
                        pubGuideY = Me.TermY
                    End If
            End Select
        End If
    End Sub



    Public Function NeedMovePoint(ByVal nIndex As Integer, ByVal x As Single, ByVal y As Single) As Boolean
        ' Returns False for an index outside 0..dn-1 or an unchanged coordinate, so callers can
        ' skip needless moves.
        If nIndex < 0 Or nIndex >= dn Then
            NeedMovePoint = False
        ElseIf x = dx(nIndex) And y = dy(nIndex) Then
            NeedMovePoint = False
        Else
            NeedMovePoint = True
        End If
    End Function

    Public Function BitmapMinY() As Single
        ' Only an isotropic picture fit at PicSizePercent 0 needs adjusting. All other cases
        ' return the stored bound.
        If FigType <> FigTypeConstants.FIG_FUNDAMENTAL OrElse Len(PictureName) = 0 OrElse Isotropic = False OrElse PicSizePercent > 0 Then
            BitmapMinY = dymin
        Else
            Dim pic As MfPicture
            pic = DirectCast(MfPicCollection(PictureName), MfPicture)
            Dim w As Integer, h As Integer
            w = pic.GetWidth()
            h = pic.GetHeight()
            Dim hh As Single
            ' The image height that fits the box width while keeping the aspect ratio. Example:
            ' box width 200, image 100x50 gives hh = 100.
            hh = Math.Abs(dxmax - dxmin) * h / w
            Select Case GVAlign
                Case 0 '上下中央
                    ' With dymin=0, dymax=300 and hh=100, the centered top is 100, which Smaller
                    ' then compares against dymin.
                    BitmapMinY = Smaller((dymin + dymax - hh) * 0.5, dymin)
                Case 1 '上端に寄せる
                    BitmapMinY = dymin
                Case 2 '下端に寄せる
                    BitmapMinY = Smaller(dymax - hh, dymin)
            End Select
        End If
    End Function
    Public Function BitmapMaxY() As Single
        If FigType <> FigTypeConstants.FIG_FUNDAMENTAL OrElse Len(PictureName) = 0 OrElse Isotropic = False OrElse PicSizePercent > 0 Then
            BitmapMaxY = dymax
        Else
            Dim pic As MfPicture
            pic = DirectCast(MfPicCollection(PictureName), MfPicture)
            Dim w As Integer, h As Integer
            w = pic.GetWidth()
            h = pic.GetHeight()
            Dim hh As Single
            hh = Math.Abs(dxmax - dxmin) * h / w
            Select Case GVAlign
                Case 0 '上下中央
                    ' Mirrors BitmapMinY: the candidate bottom edge is compared against dymax by
                    ' Greater, following the same GVAlign cases.
                    BitmapMaxY = Greater((dymin + dymax + hh) * 0.5, dymax)
                Case 1 '上端に寄せる
                    BitmapMaxY = Greater(dymin + hh, dymax)
                Case 2 '下端に寄せる
                    BitmapMaxY = dymax
            End Select
        End If
    End Function
    '図のサイズをビットマップにあわせてリサイズする。
    Public Sub SizeToPicture()
        If Len(PictureName) = 0 Then Exit Sub '背景の場合
        Dim pic As MfPicture
        pic = DirectCast(MfPicCollection(PictureName), MfPicture)
        Dim w As Integer, h As Integer, hh As Single
        w = pic.GetWidth()
        h = pic.GetHeight()
        ' hh is the height for the current width at the image's aspect ratio. It is used only in
        ' the PicSizePercent = 0 branch.
        hh = Math.Abs(dxmax - dxmin) * h / w

        Dim mode As Integer
        'アスペクト比を維持している場合GVAlign
        'それ以外は上端に寄せる
        If Isotropic Then
            mode = GVAlign
        Else
            mode = 1
        End If

        Dim sidx As Integer, tidx As Integer
        ' Picks the diagonal pair standing for the top-left and bottom-right corners. It uses 0/2
        ' normally and 3/1 when the start/end layout is rotated 180°.
        If dy(2) > dy(0) Then '始点終点配置が180°回転している場合を判別
            sidx = 0 : tidx = 2
        Else
            sidx = 3 : tidx = 1
        End If

        Dim dxtotal As Single, dytotal As Single
        Dim rw As Integer, rh As Integer
        dxtotal = dxmin + dxmax
        dytotal = dymin + dymax
        ' At 0 percent the width is kept and the height is set to hh. Top alignment moves only the
        ' end corner, leaving the start corner where it is.
        If PicSizePercent = 0 Then
            Select Case mode
                Case 0 '上下中央
                    MovePoint(sidx, dxmin, (dytotal - hh) * 0.5, False)
                    MovePoint(tidx, dxmax, (dytotal + hh) * 0.5, False)
                Case 1 '上端に寄せる
                    MovePoint(tidx, dxmax, dymin + hh, False)
                Case 2 '下端に寄せる
                    MovePoint(sidx, dxmin, dymax - hh, False)
            End Select
            Exit Sub
        End If
        ' The percentage scales the image's pixel size directly into coordinates. Example: a
        ' 200-px-wide image at 50 percent gives rw = 100.
        rw = w * (0.01 * PicSizePercent)
        rh = h * (0.01 * PicSizePercent)
        ' In the remaining two digits, tens select vertical placement (0 middle, 1 top, 2 bottom)
        ' and ones select horizontal placement (0 center, 1 left, 2 right).
        Select Case PicSizeMode Mod BIN100  '百の位はクリッピングに用いられる
            Case 0 '中央
                MovePoint(sidx, (dxtotal - rw) * 0.5, (dytotal - rh) * 0.5, False)
                MovePoint(tidx, (dxtotal + rw) * 0.5, (dytotal + rh) * 0.5, False)
            Case 1 '左端中央
                MovePoint(sidx, dxmin, (dytotal - rh) * 0.5, False)
                MovePoint(tidx, dxmin + rw, (dytotal + rh) * 0.5, False)
            Case 2 '右端中央
                MovePoint(sidx, dxmax - rw, (dytotal - rh) * 0.5, False)
                MovePoint(tidx, dxmax, (dytotal + rh) * 0.5, False)
            Case 10 '上端中央
                MovePoint(sidx, (dxtotal - rw) * 0.5, dymin, False)
                MovePoint(tidx, (dxtotal + rw) * 0.5, dymin + rh, False)
            Case 11 '左上
                ' Top-left moves only the end corner, keeping the start point where it is.
                MovePoint(tidx, dxmin + rw, dymin + rh, False)
            Case 12 '右上
                MovePoint(sidx, dxmax - rw, dymin, False)
                MovePoint(tidx, dxmax, dymin + rh, False)
            Case 20 '下端中央
                MovePoint(sidx, (dxtotal - rw) * 0.5, dymax - rh, False)
                MovePoint(tidx, (dxtotal + rw) * 0.5, dymax, False)
            Case 21 '左下
                MovePoint(sidx, dxmin, dymax - rh, False)
                MovePoint(tidx, dxmin + rw, dymax, False)
            Case 22 '右下
                MovePoint(sidx, dxmax - rw, dymax - rh, False)
                MovePoint(tidx, dxmax, dymax, False)
        End Select
    End Sub
    Public Sub FreeTransform4(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal x3 As Single, ByVal y3 As Single, ByVal X4 As Single, ByVal Y4 As Single, ByVal u1 As Single, ByVal v1 As Single, ByVal u2 As Single, ByVal v2 As Single, ByVal u3 As Single, ByVal v3 As Single, ByVal u4 As Single, ByVal v4 As Single)
        Dim i As Integer
        Dim m As Single, n As Single
        Dim p As Single, q As Single
        Dim r As Single
        Dim dTmp As Single

        ' Operated marks the object as done and is not cleared here. This stops the recursion
        ' through children and MfPrev/MfNext from transforming any object twice.
        If Operated Then Exit Sub
        Operated = True

        ' Data sources are marked Operated but never moved, and they do not pass the transform on
        ' to neighbours.
        If FigType <> FigTypeConstants.FIG_DATASOURCE Then
            ' Children are transformed first, so the group-box recomputation below sees their new
            ' positions.
            If ChildrenCount() Then
                For Each c As MfMake In Children
                    c.FreeTransform4(X1, Y1, X2, Y2, x3, y3, X4, Y4, u1, v1, u2, v2, u3, v3, u4, v4)
                Next
            End If
            '変換後の座標値を求める。
            For i = 0 To dn - 1
                ' m and n normalize the point within the X1..x3 and Y1..y3 box, so x3 must differ
                ' from X1 and y3 from Y1.
                m = (dx(i) - X1) / (x3 - X1)
                n = (dy(i) - Y1) / (y3 - Y1)
                dTmp = u1 + (u4 - u1) * m
                p = u2 + (u3 - u2) * m
                q = v1 + (v2 - v1) * n
                r = v4 + (v3 - v4) * n
                ' Bilinear mapping: (X1,Y1)→(u1,v1), (x3,Y1)→(u4,v4), (X1,y3)→(u2,v2),
                ' (x3,y3)→(u3,v3). Check: m=1, n=0 gives x=dTmp=u4 and y=r=v4.
                dx(i) = (p - dTmp) * n + dTmp
                dy(i) = (r - q) * m + q
            Next

            Select Case FigType
                Case FigTypeConstants.FIG_GROUP
                    Dim maxx As Single
                    Dim minx As Single
                    Dim maxy As Single
                    Dim miny As Single
                    '外接長方形矩形を再計算
                    '***    再計算処理が簡単になる代わりに、
                    '***    グループブロックは、必ず
                    '***          (0)○--------○(1)
                    '***            |          |
                    '***          (3)○--------○(2)
                    '***    という配置になる。
                    maxx = -1.0E+33 : minx = 1.0E+33
                    ' The ±1.0E+33 seeds guarantee that the first child's extents replace them.
                    maxy = -1.0E+33 : miny = 1.0E+33
                    For Each c As MfMake In Children
                        With c
                            If .MinX() < minx Then minx = .MinX()
                            If .MaxX() > maxx Then maxx = .MaxX()
                            If .MinY() < miny Then miny = .MinY()
                            If .MaxY() > maxy Then maxy = .MaxY()
                        End With
                    Next
                    dx(0) = minx : dy(0) = miny
                    dx(1) = maxx : dy(1) = miny
                    dx(2) = maxx : dy(2) = maxy
                    dx(3) = minx : dy(3) = maxy
            End Select
            ' Called after the corner points are final, so points derived from dx/dy reflect the
            ' transformed shape.
            Call CalcPoints(True)
            '隣の図形に作用させる。(同じ命令をもつ図をグループ化しておき、その後グループ化を解く）
            If Not MfPrev Is Nothing Then
                ' Spreads the transform along the linked list in both directions. The Operated
                ' flag ends the walk at objects already done.
                MfPrev.FreeTransform4(X1, Y1, X2, Y2, x3, y3, X4, Y4, u1, v1, u2, v2, u3, v3, u4, v4)
            End If
            If Not MfNext Is Nothing Then
                MfNext.FreeTransform4(X1, Y1, X2, Y2, x3, y3, X4, Y4, u1, v1, u2, v2, u3, v3, u4, v4)
            End If
        End If
    End Sub

End Class
