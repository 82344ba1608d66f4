Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Friend Class MfMake

    ''' <summary>
    ''' Set while CalcPoints works on this figure, so a call that comes back to the same figure
    ''' from a neighbour returns at once.
    ''' </summary>
    Private bInCalcPoints As Boolean

    ''' <summary>
    ''' Draws Caption in the figure's box on phdc: the text is laid out once (measuring pass) into
    ''' sctl in device units of pubRenderScaling, and the recorded items are then replayed onto
    ''' phdc, placed by TextAlign, turned by FontEscapement about the centre of the box and
    ''' folded at the box width when WrapMode is WRAP_FOLD. The measured size (in figure units)
    ''' is kept as CaptionWidth and CaptionHeight for the caption hit test.
    ''' </summary>
    Public Sub RenderText(ByVal phdc As Integer)
        If String.IsNullOrEmpty(Caption) Then Exit Sub
        Dim sc As Single = pubRenderScaling
        If sc <= 0 Then sc = 1
        Dim bWrap As Boolean = (WrapMode = WrapModeConstants.WRAP_FOLD)
        Dim x0 As Single = sc * (dxmin + RenderOffsetX)
        Dim x1 As Single = sc * (dxmax + RenderOffsetX)
        Dim y0 As Single = sc * (dymin + RenderOffsetY)
        Dim y1 As Single = sc * (dymax + RenderOffsetY)
        Dim useGdi As Boolean = pubInConvertToLine OrElse Not pubOutEMF
        If sctl Is Nothing Then sctl = New MfStr
        With sctl
            .Clear()
            .zc = sc
            .SetScaling(1)
            .SetAngle(FontEscapement)
            .SetStrAlign(TextAlign)
            .dxmin = Math.Min(x0, x1) : .dxmax = Math.Max(x0, x1)
            .dymin = Math.Min(y0, y1) : .dymax = Math.Max(y0, y1)
            ' At a quarter turn the lines run along the height of the box.
            Dim q As Integer = CInt(Math.Round(FontEscapement / 90.0!))
            If Math.Abs(FontEscapement - 90.0! * q) < 0.01! AndAlso (q And 1) = 1 Then
                .tw = .dymax - .dymin : .th = .dxmax - .dxmin
            Else
                .tw = .dxmax - .dxmin : .th = .dymax - .dymin
            End If
            .DropShadowMode = DropShadowMode
            .DropShadowWidth = DropShadowWidth
            .DropShadowColor = DropShadowColor
            .DropShadowDistance = DropShadowDistance
            .DropShadowAngle = DropShadowAngle
        End With

        ' Measuring pass, then the drawing pass replays what it recorded.
        If useGdi Then
            TextOutEx2(0, Caption & "<", FontSize, sc, bWrap)
        Else
            GTextOutEx2(0, Caption & "<", FontSize, sc, bWrap)
        End If
        CaptionWidth = sctl.GetMaxW() / sc
        CaptionHeight = sctl.GetMaxH() / sc
        If phdc = 0 Then Exit Sub
        sctl.StartPlay()
        Dim oldTextColor As Integer = SetTextColor(phdc, TextColor)
        If useGdi Then
            TextOutEx2(phdc, Caption & "<", FontSize, sc, bWrap)
        Else
            GTextOutEx2(phdc, Caption & "<", FontSize, sc, bWrap)
        End If
        SetTextColor(phdc, oldTextColor)
    End Sub

    ''' <summary>
    ''' Draws the open polyline pts(.., istart) to pts(.., iend - 1) (figure units) on phdc with
    ''' this figure's pen: width lw (device units), line style, colour, geometric pen and line
    ''' alpha, scaled by sc and moved by the render offset. A positive DropShadowMode puts the
    ''' shadow of the line under it, a negative one over it. The EPS and PowerPoint outputs get the same path.
    ''' Returns 1 when drawn (or nothing to draw) and 0 when the device refused the points.
    ''' </summary>
    Private Function PolylineEx(ByVal phdc As Integer, ByRef pts(,) As Single, ByRef ptp() As Byte, ByVal istart As Integer, ByVal iend As Integer, ByVal lw As Single, ByVal sc As Single) As Integer
        Dim n As Integer = iend - istart
        If n < 2 Then Return 1
        If LineStyle = LineStyleConstants.Invisible Then Return 1
        Dim pt(n - 1, 1) As Integer
        Dim gp(n - 1) As PointF
        Dim i As Integer
        For i = 0 To n - 1
            gp(i).X = sc * (pts(0, istart + i) + RenderOffsetX)
            gp(i).Y = sc * (pts(1, istart + i) + RenderOffsetY)
            pt(i, 0) = CInt2(Int(gp(i).X))
            pt(i, 1) = CInt2(Int(gp(i).Y))
        Next i
        ' A capture pass of a grouped shadow only collects the outline, nothing is drawn.
        If DropShadowMode > 0 OrElse (pubWaitForDropShadowGroup AndAlso hRgnDropShadowGroup <> 0) Then
            DropShadowPolylineBorder(phdc, pt, n, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
        End If
        If hRgnDropShadowGroup <> 0 Then Return 1
        If outPPT Then
            Dim ptPPT(n - 1, 1) As Single
            For i = 0 To n - 1
                ptPPT(i, 0) = gp(i).X
                ptPPT(i, 1) = gp(i).Y
            Next i
            SetPPTLineStyle(outPPTSlide.Shapes.AddPolyline(ptPPT), lw, LineStyle, LineColor, BkColor, CInt(LinePitch))
        End If

        Dim ret As Integer = 1
        If pubInConvertToLine OrElse pubRenderMetafile OrElse Not pubOutEMF Then
            Dim oldPen As Integer
            Dim lpPen As Integer = SelectPen(phdc, lw, LineStyle, LineColor, oldPen)
            ret = Polyline(phdc, pt(0, 0), n)
            RestoreObjects(phdc, oldPen, lpPen)
        Else
            Using g As Graphics = Graphics.FromHdc(CType(phdc, IntPtr))
                g.SmoothingMode = SmoothingMode.HighQuality
                Dim gPen As Pen
                If LineAlphaInverse > 0 Then
                    gPen = New Pen(Color.FromArgb(255 - LineAlphaInverse, ColorTranslator.FromOle(LineColor)), lw)
                Else
                    gPen = New Pen(ColorTranslator.FromOle(LineColor), lw)
                End If
                SetGeometricPen(gPen)
                If LineStyle < 5 Then gPen.DashStyle = CType(LineStyle, DashStyle)
                g.DrawLines(gPen, gp)
                gPen.Dispose()
            End Using
        End If
        If fidEPS Then
            PrintLine(fidEPS, "newpath")
            PrintLine(fidEPS, CStr(pt(0, 0) - xminEPS) & " " & CStr(ymaxEPS - pt(0, 1)) & " moveto")
            For i = 1 To n - 1
                PrintLine(fidEPS, CStr(pt(i, 0) - xminEPS) & " " & CStr(ymaxEPS - pt(i, 1)) & " lineto")
            Next i
            EPSDrawLine(lw, LineStyle, LineColor)
        End If
        If DropShadowMode < 0 AndAlso Not pubWaitForDropShadowGroup Then
            DropShadowPolylineBorder(phdc, pt, n, sc, lw, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
        End If
        Return If(ret <> 0, 1, 0)
    End Function

End Class
