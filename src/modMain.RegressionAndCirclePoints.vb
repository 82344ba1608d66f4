' Computes fit statistics for an equation run through the expression evaluator, and builds a
' circle-point figure with error bars as child MfMake objects. It also holds GDI line drawing,
' clipboard, font, formatting and string helpers, and the marker layout for a horizontal
' distribution plot. The three statistic functions share the evaluator's variable table in the
' same order: VarClear, then the optional Param assignments, then NumShared binding "X" to a
' local, then Eq evaluated once per point after that local is set. UpdateCircPoint reads its
' settings from the figure, validates them, then, unless testing, creates children and registers
' them in the item list.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices
Imports MetafileComposer.CheckExcel

Partial Module modMain



    ''' <summary>
    ''' Returns the squared Pearson correlation between the observed Y values and the model values
    ''' Eq gives at each X. Example: Y = 1,2,3 and model = 2,4,6 give meanY 2 and m 4, so sum1 = 2,
    ''' sum2 = 8 and sumr = 4, and the result is 16/8/2 = 1. It returns 0 when the count is zero or
    ''' when either series has no variance.
    ''' </summary>
    Public Function RSquare(ByRef c_DataX() As Double, ByRef c_DataY() As Double, ByVal c_DataCount As Integer, ByVal Param As String, ByVal Eq As String) As Double
        Dim i As Integer
        Dim meanY As Double, m As Double, sum1 As Double, sum2 As Double
        Dim sumr As Double
        Dim cdatY As Double
        Dim dX As Double
        If c_DataCount = 0 Then Exit Function

        ' Clears leftover variables so Param and Eq see only the values set here.
        Call VarClear()
        If Len(Param) <> 0 Then
            Call Eval(Param)
        End If
        NumShared("X", dX)
        meanY = 0 : m = 0
        ' The first pass only gathers the two means. The second pass needs them to form the
        ' centred sums, so Eq is evaluated twice per point.
        For i = 0 To c_DataCount - 1
            meanY = meanY + c_DataY(i)
            dX = c_DataX(i)
            cdatY = Eval(Eq).Real
            m = m + cdatY
        Next
        meanY = meanY / c_DataCount
        m = m / c_DataCount
        sumr = 0
        sum1 = 0 : sum2 = 0
        For i = 0 To c_DataCount - 1
            sum1 = sum1 + (c_DataY(i) - meanY) ^ 2
            dX = c_DataX(i)
            cdatY = Eval(Eq).Real
            sum2 = sum2 + (cdatY - m) ^ 2
            sumr = sumr + (cdatY - m) * (c_DataY(i) - meanY)
        Next
        If (sum2 <> 0#) And (sum1 <> 0#) Then RSquare = ((sumr * sumr) / sum2) / sum1
        ' 内部変数をクリア
        Call VarClear()
    End Function

    ''' <summary>
    ''' Returns 1 - SSres/SStot, where the residuals are taken against Eq itself rather than against
    ''' its mean. Example: Y = 1,2,3 and model = 1,2,4 give m = 2, sum1 = 2 and sum2 = 1, so the
    ''' result is 0.5. The result goes negative when the model fits worse than the flat mean, and it
    ''' is 0 for a zero count or for constant Y.
    ''' </summary>
    Public Function CoefDet(ByVal c_DataX() As Double, ByVal c_DataY() As Double, ByVal c_DataCount As Integer, ByVal Param As String, ByVal eq As String) As Double
        Dim i As Integer
        Dim m As Double, s As Double, sum1 As Double, sum2 As Double

        If c_DataCount = 0 Then Exit Function
        Dim cdatY As Double

        Call VarClear()
        If Len(Param) <> 0 Then
            Call Eval(Param)
        End If
        ' Binds X to s, so each assignment to s below sets the X that Eq reads.
        NumShared("X", s)
        For i = 0 To c_DataCount - 1
            m = m + c_DataY(i)
        Next
        m = m / c_DataCount
        For i = 0 To c_DataCount - 1
            s = c_DataX(i)
            cdatY = Eval(eq).Real
            sum1 = sum1 + (c_DataY(i) - m) ^ 2
            sum2 = sum2 + (c_DataY(i) - cdatY) ^ 2
        Next
        If sum1 <> 0# Then CoefDet = 1.0# - sum2 / sum1
        ' 内部変数をクリア
        Call VarClear()

    End Function

    ''' <summary>
    ''' Computes the correlation r between the observed Y values and the model values, as in
    ''' RSquare. It then forms the t statistic r*sqrt(n-2)/sqrt(1-r²) and returns twice the value
    ''' the evaluator's p_t function gives for it with n-2 degrees of freedom.
    ''' </summary>
    Public Function PRegression(ByVal c_DataX() As Double, ByVal c_DataY() As Double, ByVal c_DataCount As Long, ByVal Param As String, ByVal eq As String) As Double
        Dim i As Integer
        Dim meanY As Double, m As Double, sum1 As Double, sum2 As Double
        Dim sumr As Double, pr As Double, d1 As Double
        Dim dX As Double
        If c_DataCount = 0 Then Exit Function
        Dim cdatY As Double
        Call VarClear()
        If Len(Param) <> 0 Then
            Call Eval(Param)
        End If
        NumShared("X", dX)
        meanY = 0 : m = 0
        For i = 0 To c_DataCount - 1
            meanY = meanY + c_DataY(i)
            dX = c_DataX(i)
            cdatY = Eval(eq).Real
            m = m + cdatY
        Next
        meanY = meanY / c_DataCount
        m = m / c_DataCount
        sumr = 0
        sum1 = 0 : sum2 = 0
        For i = 0 To c_DataCount - 1
            sum1 = sum1 + (c_DataY(i) - meanY) ^ 2
            dX = c_DataX(i)
            cdatY = Eval(eq).Real
            sum2 = sum2 + (cdatY - m) ^ 2
            sumr = sumr + (cdatY - m) * (c_DataY(i) - meanY)
        Next
        If (sum2 <> 0#) And (sum1 <> 0#) Then
            pr = Sqrt((sumr * sumr) / sum2 / sum1)
            ' Example: r = 0.8 with n = 11 gives 0.8*3/0.6 = 4. A perfect fit with r = 1 makes the
            ' divisor zero.
            d1 = pr * Sqrt(c_DataCount - 2) / Sqrt(1 - pr * pr)
            ' d1 is joined into the expression text as a string, so the evaluator parses the
            ' number back from that text.
            PRegression = 2 * Eval("p_t(" & d1 & "," & CStr(c_DataCount - 2) & ")").Real
        End If
        ' 内部変数をクリア
        Call VarClear()
    End Function


    ''' <summary>
    ''' Paints a checked tool button: fills the rectangle, shrunk by one pixel on each side, with a
    ''' solid colour, then draws the button image at X,Y. One key colour is made transparent, and
    ''' the source and destination are the same SIF_TRACKPOS-sided square, so the image is not
    ''' scaled.
    ''' </summary>
    Public Sub ToolButtonCheck(ByVal sender As Object, ByVal g As Graphics, ByVal r As Rectangle, ByVal X As Integer, ByVal Y As Integer)
        Dim im As Image, ia As Imaging.ImageAttributes
        im = CType(sender, Windows.Forms.ToolStripButton).Image
        ia = New Imaging.ImageAttributes
        ia.SetColorKey(ColorTranslator.FromOle(&HFF00), ColorTranslator.FromOle(&HFF00))
        r.Inflate(-1, -1)
        g.FillRectangle(New SolidBrush(ColorTranslator.FromOle(&H80C0FF)), r)
        g.DrawImage(im, New Rectangle(X, Y, SIF_TRACKPOS, SIF_TRACKPOS), 0, 0, SIF_TRACKPOS, SIF_TRACKPOS, GraphicsUnit.Pixel, ia)
        ia.Dispose()
    End Sub


    ''' <summary>
    ''' Rebuilds the children of a circle-point figure: an optional horizontal bar, an optional
    ''' vertical bar and an optional marker, all placed in page coordinates. With bTest it only
    ''' validates and returns True when the settings can make something. It returns False after
    ''' showing a message for log-axis values at or below zero, or when there is nothing to draw.
    ''' mout receives the object that should end up current.
    ''' </summary>
    Public Function UpdateCircPoint(ByVal gg As MfMake, ByRef mout As MfMake, ByVal bTest As Boolean) As Boolean

        ' Errors from Eval or Log do not stop the routine. The log-axis branches below test
        ' Err.Number to catch them.
        On Error Resume Next


        Dim strMinX As String, strMaxX As String, xfunc As String, yfunc As String, pstr As String, sTmp As String
        Dim bXFunc As Boolean, bYFunc As Boolean, bProportion As Boolean
        Dim bRelateL As Boolean, bRelateU As Boolean, bRelateV As Boolean, p As Integer

        Dim dX1 As Single, dY As Single, p0 As Single
        Dim xf1 As Single, xf2 As Single, yf1 As Single, yf2 As Single
        Dim X1 As Single, X2 As Single, X3 As Single, Y1 As Single, Y2 As Single, Y3 As Single
        Dim x1t As Single, x2t As Single, y1t As Single, y2t As Single
        Dim dArrow As Single
        Dim gX As MfMake, gY As MfMake, gP As MfMake
        Dim m As MfMake

        With gg
            ' A figure that already has children is being re-edited. Its old parts are discarded,
            ' except in test mode, where nothing must change.
            bRelateL = (.ChildrenCount <> 0)
            If bRelateL And Not bTest Then Call .DeleteChildren(False)
            strMinX = Narrow(.MinStr)
            strMaxX = Narrow(.MaxStr)
            sTmp = Narrow(.XFuncStr)
            ' A first parameter of 1 enables the bar. The spec evaluated below is whatever sTmp
            ' holds after GetParam.
            bXFunc = Val(GetParam(sTmp)) = 1
            xfunc = sTmp
            sTmp = Narrow(.YFuncStr)
            bYFunc = Val(GetParam(sTmp)) = 1
            yfunc = sTmp
            pstr = Narrow(.PointStr)
            bProportion = (.PointMode = InterpolateConstants.INTP_BYDISTANCE)
        End With

        '中心座標

        p = InStr(strMinX, ",")
        ' MinStr holds the centre as "x,y". MaxStr is the marker size, so halving it gives the
        ' half-width p0.
        dX1 = Eval(Left(strMinX, p - 1)).Real
        dY = Eval(Mid(strMinX, p + 1)).Real
        p0 = Eval(strMaxX).Real * 0.5

        'X座標

        If bXFunc Then
            p = InStr(xfunc, ",")

            If p = 0 Then
                If xfunc Like "[+-]*" Then
                    xf1 = dX1
                    xf2 = dX1 + Eval(xfunc).Real
                Else
                    bRelateU = True
                    xf1 = dX1 - Eval(xfunc).Real
                    xf2 = dX1 + Eval(xfunc).Real
                End If
            Else
                xf1 = dX1 + Eval(Left(xfunc, p - 1)).Real
                xf2 = dX1 + Eval(Mid(xfunc, p + 1)).Real
                bRelateU = True
            End If
        End If

        'Y座標

        If bYFunc Then
            p = InStr(yfunc, ",")

            If p = 0 Then
                If yfunc Like "[+-]*" Then
                    yf1 = dY
                    yf2 = dY + Eval(yfunc).Real
                Else
                    yf1 = dY - Eval(yfunc).Real
                    yf2 = dY + Eval(yfunc).Real
                    bRelateV = True
                End If
            Else
                yf1 = dY + Eval(Left(yfunc, p - 1)).Real
                yf2 = dY + Eval(Mid(yfunc, p + 1)).Real
                bRelateV = True
            End If
        End If

        dArrow = Eval(pstr).Real

        With gg
            x1t = Eval(.LimX1Str).Real : x2t = Eval(.LimX2Str).Real
            If .LogX Then
                ' Log mapping: the position is MinX plus the fraction of log(value) between
                ' log(LimX1) and log(LimX2), times SizeX.
                X3 = .MinX() + (Log(dX1) - Log(x1t)) / (Log(x2t) - Log(x1t)) * .SizeX
                If bXFunc Then
                    X1 = .MinX() + (Log(xf1) - Log(x1t)) / (Log(x2t) - Log(x1t)) * .SizeX
                    X2 = .MinX() + (Log(xf2) - Log(x1t)) / (Log(x2t) - Log(x1t)) * .SizeX
                End If
                ' Log gives NaN or -Infinity for 0 and below instead of an error, so those values are
                ' checked as well.
                If Err.Number <> 0 Or dX1 <= 0 Or (bXFunc And (xf1 <= 0 Or xf2 <= 0)) Then
                    Call GMsgBox("対数軸では0以下のX座標を表示できません。", MsgBoxStyle.Exclamation)
                    Exit Function
                End If
            Else
                ' Linear example: limits 0..10, MinX 100 and SizeX 200 put the value 5 at 100 +
                ' 0.5*200 = 200.
                X3 = .MinX() + (dX1 - x1t) / (x2t - x1t) * .SizeX()
                If bXFunc Then
                    X1 = .MinX() + (xf1 - x1t) / (x2t - x1t) * .SizeX
                    X2 = .MinX() + (xf2 - x1t) / (x2t - x1t) * .SizeX
                End If
            End If

            y1t = Eval(.LimY1Str).Real() : y2t = Eval(.LimY2Str).Real()
            If .LogY Then
                ' On the Y axis LimY2 maps to MinY and LimY1 maps to MinY+SizeY. Y2 is the
                ' centre's row, while Y1 and Y3 are the bar ends from yf1 and yf2.
                Y2 = .MinY() + (Log(dY) - Log(y2t)) / (Log(y1t) - Log(y2t)) * .SizeY
                If bYFunc Then
                    Y1 = .MinY() + (Log(yf1) - Log(y2t)) / (Log(y1t) - Log(y2t)) * .SizeY
                    Y3 = .MinY() + (Log(yf2) - Log(y2t)) / (Log(y1t) - Log(y2t)) * .SizeY
                End If
                If Err.Number <> 0 Or dY <= 0 Or (bYFunc And (yf1 <= 0 Or yf2 <= 0)) Then
                    Call GMsgBox("対数軸では0以下のY座標を表示できません。", MsgBoxStyle.Exclamation)
                    Exit Function
                End If
            Else
                Y2 = .MinY() + (dY - y2t) / (y1t - y2t) * .SizeY
                If bYFunc Then
                    Y1 = .MinY() + (yf1 - y2t) / (y1t - y2t) * .SizeY
                    Y3 = .MinY() + (yf2 - y2t) / (y1t - y2t) * .SizeY
                End If
            End If
        End With


        ' With no bar and no marker size there would be no child, and the final steps need at
        ' least one.
        If Not bXFunc And Not bYFunc And p0 <= 0 Then

            Call GMsgBox("オブジェクトを作成できません。", MsgBoxStyle.Exclamation)
            Exit Function

        End If

        UpdateCircPoint = True
        ' Test mode stops here, once every value has been computed and checked but before any
        ' object is created.
        If bTest Then Exit Function

        ' The horizontal bar runs at the centre's row Y2, between the mapped X ends X1 and X2.
        If bXFunc Then
            gX = New MfMake
            Call CopyStyle(gX, gg)

            'V軸バー作成

            With gX
                .FigType = FigTypeConstants.FIG_LINE
                .GeometricPen = GeometricPenConstants.GPEN_RECT

                Call .AddData(X1, Y2)
                Call .AddData(X2, Y2)
                Call .CalcPoints(False)

                If dArrow > 0 Then
                    .ArrowLength = dArrow
                    ' A two-sided spec gets arrowheads at both ends. The one-sided form uses the
                    ' start-only multiplier.
                    If bRelateU Then
                        .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_TRIANGLE * MfMake.ArrowStyleConstants.ARROW_START_END_MUL
                    Else
                        .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_TRIANGLE * MfMake.ArrowStyleConstants.ARROW_START_MUL
                    End If
                End If

            End With
            Call gg.Children.Add(gX)
        End If
        ' The vertical bar runs at the centre's column X3, between the mapped Y ends Y1 and Y3.
        If bYFunc Then
            gY = New MfMake
            Call CopyStyle(gY, gg)

            'H軸バー作成

            With gY
                .FigType = FigTypeConstants.FIG_LINE
                .GeometricPen = GeometricPenConstants.GPEN_RECT

                Call .AddData(X3, Y1)
                Call .AddData(X3, Y3)
                Call .CalcPoints(False)

                If dArrow > 0 Then
                    .ArrowLength = dArrow
                    If bRelateV Then
                        .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_TRIANGLE * MfMake.ArrowStyleConstants.ARROW_START_END_MUL
                    Else
                        .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_TRIANGLE * MfMake.ArrowStyleConstants.ARROW_START_MUL
                    End If
                End If

            End With
            Call gg.Children.Add(gY)
        End If

        If p0 > 0 Then
            ' LoopStr supplies the marker's shape and pen/fill settings as successive parameters,
            ' consumed in the order assigned below.
            sTmp = gg.LoopStr
            gP = New MfMake
            Call CopyStyle(gP, gg)

            'マーカー作成

            With gP
                .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                .FundType = GetParam(sTmp)
                .LineWidth = GetParam(sTmp)
                .LineStyle = GetParam(sTmp)
                .LineColor = GetParam(sTmp)
                .FillStyle = GetParam(sTmp)
                .FillColor = GetParam(sTmp)
                .Isotropic = True
                ' A square of side 2*p0 centred on (X3, Y2). Isotropic keeps the shape from being
                ' stretched.
                Call .SetDiagonal(X3 - p0, Y2 + p0, X3 + p0, Y2 - p0, False)
                Call .CalcPoints(False)
            End With
            Call gg.Children.Add(gP)
        End If

        ' When PointMode is INTP_BYDISTANCE, gg stays as a parent of its children and mout is gg.
        ' Otherwise the children become separate selected items, and mout is the last child added:
        ' the marker when one was made. A figure that already had children is taken out of the
        ' list, because it is replaced.
        If bRelateL Then
            If bProportion Then
                For Each m In gg.Children
                    ' For an existing figure the children are inserted before it, so they take its
                    ' place in the item order.
                    Call AddMfItemBefore(m, gg)
                    m.MfParent = gg
                Next
                mout = gg
            Else
                For Each m In gg.Children
                    Call AddMfItem(m)
                    m.Selected = True
                Next
                Call RemoveMfItem(gg, False)
                mout = gg.Children(gg.ChildrenCount)
            End If
        Else
            If bProportion Then
                For Each m In gg.Children
                    Call AddMfItem(m)
                    m.MfParent = gg
                Next
                ' A new figure is added after its children.
                Call AddMfItem(gg)
                mout = gg
            Else
                For Each m In gg.Children
                    Call AddMfItem(m)
                    m.Selected = True
                Next
                mout = gg.Children(gg.ChildrenCount)
            End If
        End If

    End Function

    ''' <summary>
    ''' Draws a horizontal line with GDI MoveToEx/LineTo. As is usual for LineTo, the end pixel at
    ''' X2 is not drawn.
    ''' </summary>
    Public Sub SolidLineH(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal phdc As Integer)

        MoveToEx(phdc, X1, Y1, 0)
        LineTo(phdc, X2, Y1)

    End Sub

    ''' <summary>
    ''' Draws a horizontal dotted line as 2-pixel dashes every 4 pixels, with one PolyPolyline call.
    ''' Example: X1 = 0 and X2 = 10 give n = 3 dashes starting at 0, 4 and 8. X2 must not be left of
    ''' X1, or no dash is produced.
    ''' </summary>
    Public Sub DottedLineH(X1 As Integer, Y1 As Integer, X2 As Integer, phdc As Integer)
        Dim i As Integer, X As Integer, n As Integer
        n = (X2 - X1 + 4) \ 4

        Dim pc(n - 1, 3) As Integer, nc(n - 1) As Integer

        X = X1
        For i = 0 To n - 1
            pc(i, 0) = X : pc(i, 1) = Y1 : pc(i, 2) = X + 2 : pc(i, 3) = Y1
            nc(i) = 2
            X += 4
        Next
        ' pc holds each dash's two end points in row order, and nc gives every polyline a count of
        ' 2 points.
        Call PolyPolyline(phdc, pc(0, 0), nc(0), n)

    End Sub

    ''' <summary>
    ''' Vertical form of SolidLineH. The end pixel at Y2 is likewise left out by LineTo.
    ''' </summary>
    Public Sub SolidLineV(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal Y2 As Integer, ByVal phdc As Integer)

        MoveToEx(phdc, X1, Y1, 0)
        LineTo(phdc, X1, Y2)

    End Sub

    ''' <summary>
    ''' Vertical form of DottedLineH: 2-pixel dashes every 4 pixels from Y1 toward Y2.
    ''' </summary>
    Public Sub DottedLineV(X1 As Integer, Y1 As Integer, Y2 As Integer, phdc As Integer)
        Dim i As Integer, y As Integer, n As Integer
        n = (Y2 - Y1 + 4) \ 4

        Dim pc(n - 1, 3) As Integer, nc(n - 1) As Integer

        y = Y1
        For i = 0 To n - 1
            pc(i, 0) = X1 : pc(i, 1) = y : pc(i, 2) = X1 : pc(i, 3) = y + 2
            nc(i) = 2
            y += 4
        Next
        Call PolyPolyline(phdc, pc(0, 0), nc(0), n)

    End Sub

    ''' <summary>
    ''' Reads the integer as an OLE colour value, with red in the lowest byte.
    ''' </summary>
    Public Function ColorFromRGB(ByVal RGBValue As Integer) As Color
        ColorFromRGB = ColorTranslator.FromOle(RGBValue)
    End Function

    ''' <summary>
    ''' Before clearing, sends an Escape key-down and key-up (WM_KEYDOWN/WM_KEYUP) to the window
    ''' reported when Excel owns the clipboard. DoEvents and the short sleep give that window and
    ''' the clipboard time to settle. Failures of the Excel check are ignored.
    ''' </summary>
    Public Function ClearClipboard(Optional c As ClipboardConstants = ClipboardConstants.Text) As Boolean
        Dim hwnd As IntPtr
        Try
            Dim s As String = ""
            If IsClipboardOwnerExcel(hwnd, s) Then
                SendMessageA(CInt(hwnd), &H100, &H1B, &H0)
                SendMessageA(CInt(hwnd), &H101, &H1B, &H0)
            End If
        Catch ex As Exception
        End Try
        Application.DoEvents()
        Clipboard.Clear()
        Sleep(50)
        Return Err.Number = 0
    End Function

    ''' <summary>
    ''' Returns the GDI character set of the named font at size 10. If the font cannot be created,
    ''' the result is &amp;H80 when the name's ANSI byte length exceeds its character count, that
    ''' is, when it has multi-byte characters, and 0 otherwise.
    ''' </summary>
    Public Function GetCharSet(fname As String) As Integer
        On Error Resume Next
        Dim f As Font
        f = New Font(fname, 10)
        If f Is Nothing Then
            If Len(fname) < lstrlenA(fname) Then GetCharSet = &H80
        Else
            GetCharSet = f.GdiCharSet
            f.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Late-bound COM call. With errors suppressed, it returns Nothing when PowerPoint or an active
    ''' presentation is unavailable.
    ''' </summary>
    Public Function GetPresentation()
        On Error Resume Next
        GetPresentation = CreateObject("PowerPoint.Application").ActivePresentation
    End Function

    ''' <summary>
    ''' An empty format returns the value converted to text. "SINGLE" or "FLOAT", in any case,
    ''' returns a numeric value rounded to Single precision, and a non-numeric value unchanged. Any
    ''' other format goes through MyFormat.
    ''' </summary>
    Public Function FormatEx(ByVal v As Object, ByVal s As String) As String
        If Len(s) = 0 Then
            FormatEx = v
        Else
            Select Case UCase(s)
                Case "SINGLE", "FLOAT"
                    If IsNumeric(v) Then
                        Try
                            FormatEx = CSng(Val(v))
                        Catch ex As Exception
                            FormatEx = v
                        End Try
                    Else
                        FormatEx = v
                    End If
                Case Else
                    FormatEx = MyFormat(v, s)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Converts the value to a native VARIANT in a block of SIF_TRACKPOS bytes and formats it with
    ''' OLE Automation VarFormat using fmt. Any exception yields an empty string.
    ''' </summary>
    Public Function MyFormat(ByVal dt As Object, ByVal fmt As String) As String
        Dim a As IntPtr, s As String = String.Empty
        Try
            a = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(SIF_TRACKPOS)
            System.Runtime.InteropServices.Marshal.GetNativeVariantForObject(dt, a)
            VarFormat(a, fmt, 0, 0, 0, s)
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(a)
        Catch ex As Exception
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Looks for a top-level axis group on the current page whose position and size match m's
    ''' bounding box. It scans from the last item down, so the latest matching item wins, and
    ''' returns Nothing when none matches.
    ''' </summary>
    Public Function FindAxis(ByVal m As MfMake) As MfMake
        With m
            Dim x1 As Single = .MinX, x2 As Single = .MaxX, y1 As Single = .MinY, y2 As Single = .MaxY
            Dim ms As MfMake
            For i As Integer = MfCollection(MfPage).Count To 1 Step -1
                ms = MfCollection(MfPage)(i)
                With ms
                    If .NoParent AndAlso .FigType = FigTypeConstants.FIG_GROUP AndAlso .FundType = GROUP_AXIS AndAlso .PosSizeMatch(x1, y1, x2, y2, False) Then
                        FindAxis = ms
                        Exit Function
                    End If
                End With
            Next
        End With
        FindAxis = Nothing
    End Function

    ''' <summary>
    ''' Replaces every case-insensitive match of sfrom in s with sto. Only the upper-cased copy of s
    ''' is searched, so sfrom must be upper case to match. Example: s = "sin(x)", sfrom "SIN" and
    ''' sto "Sin" give "Sin(x)".
    ''' </summary>
    Public Sub UCaseReplace(ByRef s As String, ByVal sfrom As String, ByVal sto As String)
        Dim i As Integer
        Do
            ' Searching resumes one character after the last match start, so text inside sto can
            ' be matched again.
            i = InStr(i + 1, UCase(s), sfrom)
            If i = 0 Then
                Exit Do
            End If
            s = Left(s, i - 1) & sto & Mid(s, i + Len(sfrom))
        Loop

    End Sub

    ''' <summary>
    ''' Turns the tags "&lt;NAME&gt;" and "&lt;U.NAME&gt;" into " name ", lower-cased and padded
    ''' with spaces, matching case-insensitively. sfrom must be upper case. Example: sfrom "PI"
    ''' turns "2&lt;pi&gt;" into "2 pi ".
    ''' </summary>
    Public Sub UCaseReplace2(ByRef s As String, ByVal sfrom As String)
        Dim sto As String = " " & LCase(sfrom) & " "

        Dim i As Integer, b As String = "<" & sfrom & ">"
        Do
            i = InStr(i + 1, UCase(s), b)
            If i = 0 Then
                Exit Do
            End If
            s = Left(s, i - 1) & sto & Mid(s, i + Len(b))
        Loop
        b = "<U." & sfrom & ">"
        ' Restarts the search for the second tag form from the start of the string.
        i = 0
        Do
            i = InStr(i + 1, UCase(s), b)
            If i = 0 Then
                Exit Do
            End If
            s = Left(s, i - 1) & sto & Mid(s, i + Len(b))
        Loop

    End Sub

    ''' <summary>
    ''' Replaces each outermost ParOpen…ParClose group, nested groups included, with a single space.
    ''' An unclosed group cuts the string off at its opening. Example: "f(a(b))+c" with "(" and ")"
    ''' gives "f +c".
    ''' </summary>
    Public Sub SkipParentheses(ByRef s As String, ByVal ParOpen As String, ByVal ParClose As String)
        Dim a As Integer, i As Integer, c As Integer, n As Integer

        ' n is taken once from the starting length. Positions past the shortened string give an
        ' empty Mid, so an unmatched group still ends with i > n.
        n = Len(s)
        Do
            a = InStr(s, ParOpen)
            If a = 0 Then Exit Do
            c = 0
            For i = a + 1 To n
                Select Case Mid(s, i, 1)
                    Case ParClose
                        If c = 0 Then
                            Exit For
                        Else
                            c -= 1
                        End If
                    Case ParOpen
                        c += 1
                End Select
            Next
            If i > n Then
                s = Left(s, a - 1)
                Exit Sub
            End If
            s = Left(s, a - 1) & " " & Mid(s, i + 1)
        Loop

    End Sub

    ''' <summary>
    ''' Passes a colour through unchanged, except -1, which returns 0.
    ''' </summary>
    Public Function ColorColor(ByVal c As Integer) As Integer
        If c <> -1 Then
            ColorColor = c
        End If
    End Function

    ''' <summary>
    ''' Places one marker per value on a horizontal distribution plot. Each marker is a square of
    ''' side dsize copied from mMark's style, inserted before mSentinel in the item list and
    ''' parented to bg. Nothing is drawn when mMark has no shape type. cxpos, cypos and cdev are
    ''' caller-sized work arrays holding at least vnum entries.
    ''' </summary>
    Private Sub BunpuHorzData(ByVal bg As MfMake, ByVal mSentinel As MfMake, ByVal mMark As MfMake, ByVal vnum As Integer, ByVal ydatapos As Single,
                              ByVal ymid As Single, ByVal y1 As Single, ByVal y2 As Single, ByVal dpos As Single, ByVal xdatapos As Single,
                              ByVal x1 As Single, ByVal X2 As Single, ByVal vdata() As Single, ByVal vmin As Single,
                              ByVal vmax As Single, ByVal cxpos() As Single, ByVal cypos() As Single, ByVal bRelocated As Boolean,
                              ByVal cdev() As Single, ByVal dsize As Single)
        Dim m As MfMake, j As Integer, i As Integer
        If Len(mMark.FundType) = 0 Then Exit Sub
        For i = 0 To vnum - 1
            ' All markers share one row: ymid plus dpos percent of the plot height. Example: y1 =
            ' 0, y2 = 200 and dpos = 10 give ymid + 20.
            ydatapos = ymid + Abs(y1 - y2) * dpos / 100
            ' Linear map of vmin..vmax onto x1..X2. Example: x1 = 0, X2 = 100 and a value of 5 in
            ' the range 0..10 give 50.
            xdatapos = x1 + (X2 - x1) * (vdata(i) - vmin) / (vmax - vmin)
            cxpos(i) = xdatapos : cypos(i) = ydatapos
        Next i

        ' Spreads overlapping markers vertically. Two markers clash when they are closer than
        ' dsize horizontally and closer than 0.45*dsize vertically once their offsets are applied.
        ' Two passes let pairs pushed together by the first pass be separated again.
        If bRelocated Then
            For i = 0 To vnum - 1 : cdev(i) = 0 : Next i
            For j = 1 To 2
                For i = 0 To vnum - 1
                    For k As Integer = 0 To vnum - 1
                        If i <> k AndAlso Abs(cxpos(i) - cxpos(k)) < dsize AndAlso Abs(cypos(i) + cdev(i) - (cypos(k) + cdev(k))) < 0.45 * dsize Then
                            ' First clash: the pair splits symmetrically. Example: dsize = 10
                            ' gives -5 and +5. If one marker is already offset, it moves a further
                            ' half size in its own direction and the other takes the opposite
                            ' side. If both are offset, only marker i moves further out.
                            If cdev(i) = 0 And cdev(k) = 0 Then
                                cdev(i) = -0.5 * dsize
                                cdev(k) = 0.5 * dsize
                            ElseIf cdev(k) = 0 Then
                                If cdev(i) > 0 Then
                                    cdev(i) += 0.5 * dsize
                                    cdev(k) = -0.5 * dsize
                                ElseIf cdev(i) < 0 Then
                                    cdev(i) -= 0.5 * dsize
                                    cdev(k) = 0.5 * dsize
                                End If
                            ElseIf cdev(i) = 0 Then
                                If cdev(k) > 0 Then
                                    cdev(k) += 0.5 * dsize
                                    cdev(i) = -0.5 * dsize
                                ElseIf cdev(k) < 0 Then
                                    cdev(k) -= 0.5 * dsize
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
                    Next k
                Next i
            Next j
            For i = 0 To vnum - 1
                cypos(i) += cdev(i)
            Next i
        End If

        For i = 0 To vnum - 1
            m = New MfMake
            Call AddMfItemBefore(m, mSentinel)
            CopyStyle(m, mMark)
            With m
                .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                .Isotropic = True
                .FundType = mMark.FundType
                xdatapos = cxpos(i)
                ydatapos = cypos(i)
                .SetDiagonal(xdatapos - 0.5 * dsize, ydatapos - 0.5 * dsize, xdatapos + 0.5 * dsize, ydatapos + 0.5 * dsize, False)
                Call .CalcPoints(False)
            End With
            Call bg.Children.Add(m)
            m.MfParent = bg
        Next i

    End Sub

End Module
