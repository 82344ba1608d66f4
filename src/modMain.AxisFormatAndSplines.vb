' Shared helpers for axis labels, cubic splines, dialog placement and the current page's object
' list. AxisFormat evaluates an expression string with Eval and turns the number into a label made
' of inline tags such as <minus>, <pi> and <frac ...>, driven by markers in the optional unit
' format. Spline or Spline_x fills a second-derivative array that SplInt or SplInt2 then reads,
' and PSpline fills the z array that PSplInt reads, so the coefficient routine must run on the
' same X and Y arrays before any interpolation. The DDA callbacks share the DDAFlip counter, which
' InitDDA resets before each line. The MfItem helpers change the page MfCollection(MfPage) and
' keep each object's PageObject in step with it.
Partial Module modMain
    ''' <summary>
    ''' Indices 0 to 501 give 502 page slots; ClearOperation and the MfItem helpers work on the slot
    ''' selected by MfPage.
    ''' </summary>
    Public MfCollection(501) As MfPageObj 'メタファイルコレクション
    Public MasterPage As New MfPageObj 'マスターページ
    Public ClipCollection As New MfPageObj 'クリップボード用コレクション
    Public MfPicCollection As New Collection

    Public pubUseImgCtl As Boolean = True 'ImgCtlイメージコントロールを使用していればTrue
#Region "  文字列操作  "
    ''' <summary>
    ''' s is an expression string passed to Eval, and fmt holds formatting markers. Several branches
    ''' return early, every other path ends at the minus-tag step, and any exception returns s
    ''' unchanged.
    ''' </summary>
    Public Function AxisFormat(ByVal s As String, Optional ByVal fmt As String = "") As String
        Try
            If fmt = "なし" Then fmt = ""  '単位記号にnoneが選ばれた場合
            If fmt = "none" Then fmt = ""  '単位記号にnoneが選ばれた場合
            Dim buf As String
            Dim pp, p As Integer
            Dim sgn1, sgn2 As String
            If fmt <> "" Then
                'まず明示的な書式制御があるかチェック
                pp = InStr(fmt, "<*", CompareMethod.Binary) '乗算記号、定数名    Len("<*")=2
                If pp = 0 Then pp = InStr(fmt, "</", CompareMethod.Binary) '除算記号  Len("</")=2
                If pp = 0 Then pp = InStr(fmt, "<+", CompareMethod.Binary) '加算記号
                If pp = 0 Then pp = InStr(fmt, "<-", CompareMethod.Binary) '減算記号
                If pp = 0 Then pp = InStr(fmt, "<^", CompareMethod.Binary) 'べき乗記号
                If pp > 0 Then
                    p = InStr(pp, fmt, ">", CompareMethod.Binary)
                    If p > 0 Then
                        s = Eval(s & Mid(fmt, pp + 1, p - pp - 1)).Real
                        fmt = Left(fmt, pp - 1) & Mid(fmt, p + 1)
                    End If
                End If
                ' Only these two exact formats select angle output as multiples of π. sgn1 holds
                ' the π tag, sgn2 holds the minus tag, and fmt is cleared so the later markers
                ' find nothing.
                If fmt = "n<pi>" Then sgn1 = "<pos+20><pi>" : sgn2 = "<minus>" : fmt = ""
                If fmt = "n<u.pi>" Then sgn1 = "<u.pi>" : sgn2 = "<u.minus>" : fmt = ""
                ' sgn1 is Nothing unless one of the two angle formats matched, and in that case
                ' Len returns 0.
                If Len(sgn1) Then  'SIがあれば角度を出力する
                    If Math.Abs(Eval(s).Real) < 0.000000000001 Then AxisFormat = "0" : Exit Function
                    Dim R As Single
                    R = Eval(s).Real / C_PI
                    ' Whole multiples of π come first. A value of 2π gives R=2 and
                    ' "2<cur+10><pi>", while -π gives the minus tag followed by the π tag.
                    If System.Math.Abs(R) = Int(System.Math.Abs(R)) Then
                        Select Case R
                            Case 0 : Return "0"
                            Case 1 : Return "<cur+10>" & sgn1
                            Case -1 : Return sgn2 & "<cur+10>" & sgn1
                            Case Is < 0 : Return sgn2 & (-R) & "<cur+10>" & sgn1
                            Case Else : Return R & "<cur+10>" & sgn1
                        End Select
                    Else
                        ' Denominators 2 to 10 are tried and the first whole ratio wins. For 3π/4,
                        ' p=2 gives 1.5 and p=3 gives 2.25, but p=4 gives R=3, so the result is a
                        ' fraction with 3 over 4 followed by π. With no match the code falls
                        ' through to plain formatting with an empty fmt.
                        For p = 2 To 10
                            R = Eval(s).Real / (C_PI / p)
                            If System.Math.Abs(R) = Int(System.Math.Abs(R)) Then
                                Select Case R
                                    Case 1 : Return "<pos-100><frac 0.5,5,5>[" & sgn1 & "][" & p & "]"
                                    Case -1 : Return "<pos-80>" & sgn2 & "<pos-20><frac 0.5,5,5>[" & sgn1 & "][" & p & "]"
                                    Case Is < 0 : Return "<pos-80>" & sgn2 & "<pos-20><frac 0.5,5,5>[" & (-R) & "][" & p & "]" & sgn1
                                    Case Else : Return "<pos-100><frac 0.5,5,5>[" & R & "][" & p & "]" & sgn1
                                End Select
                            End If
                        Next

                    End If
                End If
                ' With the "(0)" marker, a zero value returns "0" directly; otherwise the marker
                ' is removed and formatting continues.
                p = InStr(fmt, "(0)", CompareMethod.Binary)
                If p Then
                    If Eval(s).Real = 0.0 Then Return "0"
                    fmt = Left(fmt, p - 1) & Mid(fmt, p + 3)
                End If
                ' "(E)" replaces the value by its rounded base-10 exponent. Because Int floors,
                ' 1000 gives Int(3.5)=3 and 0.01 gives Int(-1.5)=-2.
                p = InStr(fmt, "(E)", CompareMethod.Binary)
                If p Then
                    fmt = Left(fmt, p - 1) & Mid(fmt, p + 3)
                    s = Int(Math.Log10(Eval(s).Real) + 0.5)
                End If
                ' "(10^)" replaces the value by ten to its power, so 2 becomes 100.
                p = InStr(fmt, "(10^)", CompareMethod.Binary)
                If p Then
                    fmt = Left(fmt, p - 1) & Mid(fmt, p + 5)
                    s = 10 ^ Eval(s).Real
                End If
                ' "(10E)" returns at once as a power-of-ten label. For example, 0.001 gives
                ' Int(-2.5)=-3 and the label "10<cur+10><pos+50><sup><minus>3".
                p = InStr(fmt, "(10E)", CompareMethod.Binary)
                If p Then
                    s = Int(Math.Log10(Eval(s).Real) + 0.5)
                    If Left(s, 1) = "-" Then s = "<minus>" & Mid(s, 2)
                    Return "10<cur+10><pos+50><sup>" & s
                End If
                ' Text from the first "<" onward is a tag suffix: only the part before it goes to
                ' MyFormat, and the rest is appended after the number unchanged.
                p = InStr(fmt, "<", CompareMethod.Binary)
                If p > 0 Then
                    buf = MyFormat(Eval(s).Real, Left(fmt, p - 1)) & Mid(fmt, p)
                Else
                    buf = MyFormat(Eval(s).Real, fmt)
                End If
                ' When the result carries <pi>, everything from the tag onward is dropped, the
                ' number is tidied, and the tag is rebuilt. The coefficients 1 and -1 drop the
                ' digit and 0 becomes "0"; for example, "2.<pi>" becomes "2<pos+20><pi>".
                p = InStr(buf, "<pi>", CompareMethod.Binary)
                If p > 0 Then
                    buf = Left(buf, p - 1)
                    If Right(buf, 1) = "." Then buf = Left(buf, Len(buf) - 1)
                    If buf = "" Then buf = "0"
                    If Left(buf, 1) = "." Then buf = "0" & buf
                    If Left(buf, 2) = "-." Then buf = "-0." & Mid(buf, 3)
                    Select Case CSng(Eval(buf).Real)
                        Case 0 : buf = "0"
                        Case 1 : buf = "<pos+20><pi>"
                        Case -1 : buf = "<minus><pos+20><pi>"
                        Case Else : buf = buf & "<pos+20><pi>"
                    End Select
                End If
                ' This works the same way as the <pi> case but without the spacing tag, and it
                ' compares the value without the CSng conversion.
                p = InStr(buf, "<u.pi>", CompareMethod.Binary)
                If p > 0 Then
                    buf = Left(buf, p - 1)
                    If Right(buf, 1) = "." Then buf = Left(buf, Len(buf) - 1)
                    If buf = "" Then buf = "0"
                    If Left(buf, 1) = "." Then buf = "0" & buf
                    If Left(buf, 2) = "-." Then buf = "-0." & Mid(buf, 3)
                    Select Case Eval(buf).Real
                        Case 0 : buf = "0"
                        Case 1 : buf = "<u.pi>"
                        Case -1 : buf = "<minus><u.pi>"
                        Case Else : buf = buf & "<u.pi>"
                    End Select
                End If

            Else
                ' Without a format, numeric strings are kept as written and other strings are
                ' evaluated. A trailing "." is removed, and a leading "." or "-." gets a zero
                ' before it.
                If IsNumeric(s) Then buf = s Else buf = Eval(s).Real
                If Right(buf, 1) = "." Then buf = Left(buf, Len(buf) - 1)
                If buf = "" Then buf = "0"
                If Left(buf, 1) = "." Then buf = "0" & buf
                If Left(buf, 2) = "-." Then buf = "-0." & Mid(buf, 3)
                ' Val reads only the leading numeric part, so text that Val takes as zero while
                ' the expression is non-zero is replaced by the trimmed input.
                If Val(buf) = 0.0 And Eval(s).Real <> 0.0 Then buf = Trim(s)
            End If
            ' Every path that reaches this line swaps a leading "-" for the <minus> tag.
            If Left(buf, 1) = "-" Then buf = "<minus>" & Mid(buf, 2)
            Return buf
        Catch
            Return s
        End Try
    End Function

#End Region

    Public EPSFontUsed(3, 3) As Boolean
    Public ToolTips As New Collection
    Private Const TB_GETTOOLTIPS As Decimal = &H423
    Private Const TTM_GETTEXTA As Decimal = &H400 + 11

    Private Function KeyExists(ByVal Key As String) As Boolean
        ' Indexing a Collection by a missing key raises an error. Resume Next lets Err.Number
        ' report it, so the function returns True only when the lookup and the CStr conversion
        ' both succeed. An empty collection returns False without a lookup.
        On Error Resume Next

        If ToolTips.Count Then
            Dim sTip As String = CStr(ToolTips(Key))

            If Err.Number Then
                Err.Clear()
            Else
                KeyExists = True
            End If
        End If
    End Function

#Region "  スプライン係数  "
    '----- ＣＳＰ係数計算 -----
    Public Sub Spline(ByRef X() As Single, ByRef Y() As Single, ByVal n As Integer, ByVal YP1 As Single, ByVal YPN As Single, ByRef Y2() As Single)
        ' This solves the tridiagonal system for the second derivatives at points 0 to n-1, which
        ' SplInt and SplInt2 read later. YP1 and YPN are end slopes. X must be strictly
        ' increasing, because equal neighbours divide by zero.
        Dim sig, P, QN, un As Single
        Dim i As Integer
        Dim U(n) As Single

        ' A start slope of 1e30 or more gives a natural start with zero second derivative. The end
        ' test below uses strictly greater, so exactly 1e30 is used as the end slope.
        If YP1 >= 1.0E+30 Then
            Y2(0) = 0.0 : U(0) = 0.0
        Else
            Y2(0) = -0.5
            U(0) = (3.0! / (X(1) - X(0))) * ((Y(1) - Y(0)) / (X(1) - X(0)) - YP1)
        End If

        ' In this forward sweep, Y2 temporarily holds the elimination factors and U holds the
        ' reduced right-hand sides.
        For i = 1 To n - 2
            sig = (X(i) - X(i - 1)) / (X(i + 1) - X(i - 1))
            P = sig * Y2(i - 1) + 2.0!
            Y2(i) = (sig - 1.0!) / P
            U(i) = (6.0! * ((Y(i + 1) - Y(i)) / (X(i + 1) - X(i)) - (Y(i) - Y(i - 1)) / (X(i) - X(i - 1))) / (X(i + 1) - X(i - 1)) - sig * U(i - 1)) / P
        Next i

        If YPN > 1.0E+30 Then
            QN = 0.0 : un = 0.0
        Else
            QN = 0.5
            un = (3.0! / (X(n - 1) - X(n - 2))) * (YPN - (Y(n - 1) - Y(n - 2)) / (X(n - 1) - X(n - 2)))
        End If

        ' The last unknown comes from the end condition; back substitution then overwrites each
        ' factor with the final second derivative.
        Y2(n - 1) = (un - QN * U(n - 2)) / (QN * Y2(n - 2) + 1.0!)
        For i = n - 2 To 0 Step -1
            Y2(i) = Y2(i) * Y2(i + 1) + U(i)
        Next i
    End Sub

    '----- ＣＳＰ座標値補間(x軸自然スプライン) -----
    Public Sub Spline_x(ByRef X() As Single, ByRef Y() As Single, ByVal n As Integer, ByVal YP1 As Single, ByVal YPN As Single, ByRef Y2() As Single)
        ' Here YP1 and YPN are end second derivatives, not slopes: they are stored divided by 6
        ' and restored by the final loop, so YP1=3 is stored as 0.5 and ends as 3. X(2) is read,
        ' so n must be at least 3. D first holds the segment slopes in D(1) to D(n-1) and is later
        ' reused as the diagonal.
        Dim i As Integer
        Dim aa As Single
        Dim H(n) As Single, D(n) As Single

        If YP1 < 1.0E+30 Then Y2(0) = YP1 / 6.0! _
       Else Y2(0) = 0.0
        If YPN < 1.0E+30 Then Y2(n - 1) = YPN / 6.0! _
       Else Y2(n - 1) = 0.0

        For i = 0 To n - 2
            H(i) = X(i + 1) - X(i)
            D(i + 1) = (Y(i + 1) - Y(i)) / H(i)
        Next
        ' The first right-hand side moves the known Y2(0) term over, and then D(1) becomes the
        ' first diagonal element once its slope value has been used.
        Y2(1) = D(2) - D(1) - H(0) * Y2(0)
        D(1) = 2 * (X(2) - X(0))
        For i = 1 To n - 3
            aa = H(i) / D(i)
            Y2(i + 1) = D(i + 2) - D(i + 1) - Y2(i) * aa
            D(i + 1) = 2 * (X(i + 2) - X(i)) - H(i) * aa
        Next i
        ' The known end value Y2(n-1) is moved to the right-hand side before back substitution.
        Y2(n - 2) = Y2(n - 2) - H(n - 2) * Y2(n - 1)
        For i = n - 2 To 1 Step -1
            Y2(i) = (Y2(i) - H(i) * Y2(i + 1)) / D(i)
        Next i
        For i = 0 To n - 1
            Y2(i) = Y2(i) * 6.0!
        Next i
    End Sub
#End Region

#Region "  スプライン補間(3次) "
    '----- ＣＳＰ補間　-----
    Public Function SplInt(ByRef xa() As Single, ByRef ya() As Single, ByRef Y2A() As Single, ByVal n As Integer, ByVal X As Single) As Single
        ' A binary search finds the interval that brackets X. For xa = 0,1,2,3 and X=1.5, k=1 sets
        ' klo=1 and then k=2 sets khi=2, so B=Q=0.5. An X outside the range extrapolates the end
        ' interval.
        Dim klo, khi, k As Integer
        Dim H, B, Q As Single
        klo = 0 : khi = n - 1
        Do While (khi - klo > 1)
            k = (khi + klo) \ 2
            If (xa(k) > X) Then khi = k Else klo = k
        Loop
        H = xa(khi) - xa(klo)
        B = (xa(khi) - X) / H : Q = (X - xa(klo)) / H
        SplInt = B * ya(klo) + Q * ya(khi) + ((B * B * B - B) * Y2A(klo) + (Q * Q * Q - Q) * Y2A(khi)) * (H * H) / 6.0!
    End Function

    ''' <summary>
    ''' This evaluates the same cubic as SplInt, but at fraction b of the known interval nIndex to
    ''' nIndex+1, without a search. b=0 gives ya(nIndex) and b=1 gives ya(nIndex+1), so nIndex must
    ''' be at most n-2.
    ''' </summary>
    Public Function SplInt2(ByRef xa() As Single, ByRef ya() As Single, ByRef Y2A() As Single, ByVal nIndex As Integer, ByVal b As Single) As Single
        Dim klo, khi As Integer
        Dim H, a, Q As Single
        klo = nIndex : khi = nIndex + 1
        H = xa(khi) - xa(klo)
        a = 1 - b : Q = b
        SplInt2 = a * ya(klo) + Q * ya(khi) + ((a * a * a - a) * Y2A(klo) + (Q * Q * Q - Q) * Y2A(khi)) * (H * H) / 6.0!
    End Function
#End Region

#Region "  スプライン係数(periodic)  "

    '----- ＣＳＰ係数計算 -----
    Public Sub PSpline(ByRef X() As Single, ByRef Y() As Single, ByVal n As Integer, ByRef z() As Single)
        ' n counts intervals here, so X, Y and z use indices 0 to n, and the result wraps with
        ' z(0)=z(n). PSplInt's cubic uses z as the second derivative divided by 6.
        Dim i As Integer
        Dim t As Single
        Dim H(), d(), c() As Single

        ReDim H(n)
        ReDim d(n)
        ReDim c(n)

        ' At this point c holds each segment's slope. c(n)=c(0) wraps the last point onto the
        ' first segment, so the right-hand side z(n) joins the last and first segments.
        For i = 0 To n - 1
            H(i) = X(i + 1) - X(i)
            c(i) = (Y(i + 1) - Y(i)) / H(i)
        Next i
        c(n) = c(0)
        For i = 1 To n - 1
            d(i) = 2.0! * (X(i + 1) - X(i - 1))
        Next i
        d(n) = 2.0! * (H(n - 1) + H(0))

        For i = 1 To n
            z(i) = c(i) - c(i - 1)
        Next i
        ' c is reused as the extra column of the cyclic system, and it is non-zero only next to
        ' the ends.
        c(1) = H(0)
        c(n - 1) = H(n - 1)
        c(n) = d(n)
        For i = 2 To n - 2
            c(i) = 0.0
        Next i

        ' The forward elimination updates the right-hand side, the diagonal and the extra column
        ' together.
        For i = 1 To n - 1
            t = H(i) / d(i)
            z(i + 1) = z(i + 1) - z(i) * t
            d(i + 1) = d(i + 1) - H(i) * t
            c(i + 1) = c(i + 1) - c(i) * t
        Next i
        c(0) = c(n)
        z(0) = z(n)
        For i = n - 2 To 0 Step -1
            t = H(i) / d(i + 1)
            z(i) = z(i) - z(i + 1) * t
            c(i) = c(i) - c(i + 1) * t
        Next i
        ' Once the closing unknown is known, the value is shared by both ends, and each inner z is
        ' solved from its own row.
        t = z(0) / c(0)
        z(0) = t : z(n) = t
        For i = 1 To n - 1
            z(i) = (z(i) - c(i) * t) / d(i)
        Next i

    End Sub

    Public Function PSplInt(ByRef X() As Single, ByRef Y() As Single, ByRef z() As Single, ByVal n As Integer, ByVal t As Single) As Single
        ' The search finds the first index with X >= t in 0 to n, then steps back one. For
        ' X=0,1,2,3 and t=1.5 it finds 2 and uses interval 1. A t below X(0) uses interval 0, and
        ' a t beyond X(n) uses interval n-1.
        Dim lower As Integer, upper As Integer, mid As Integer
        upper = n : lower = 0
        Do While (lower < upper)
            mid = (lower + upper) \ 2
            If X(mid) < t Then
                lower = mid + 1
            Else
                upper = mid
            End If
        Loop
        If lower > 0 Then lower = lower - 1
        ' t becomes the offset inside the interval, and the cubic is evaluated in Horner form.
        t = t - X(lower)
        Dim u As Single = X(lower + 1) - X(lower)
        PSplInt = (((z(lower + 1) - z(lower)) * t / u + z(lower) * 3.0!) * t + ((Y(lower + 1) - Y(lower)) / u - (2.0! * z(lower) + z(lower + 1)) * u)) * t + Y(lower)
    End Function

#End Region

#Region "  距離(Twip)  "
    Public Function Dist(ByVal X As Single, ByVal Y As Single) As Single
        ' The vector length is scaled by ZoomCanvas. The squares are summed in Single before the
        ' square root is taken in Double.
        Return CSng(ZoomCanvas * Math.Sqrt(CDbl(X * X + Y * Y)))
    End Function
#End Region

#Region "  複素数  "
    '----- 絶対値 -----
    Public Function CAbs(ByVal X As Double, ByVal Y As Double) As Double
        Return Math.Sqrt(X * X + Y * Y)
    End Function

    Public Function CAbs(ByVal X As Complex) As Double
        Return Math.Sqrt(X.Real * X.Real + X.Imag * X.Imag)
    End Function
#End Region

#Region "  等しいかどうか  "
    Public Function IsZero(ByVal X As Single, ByVal Y As Single) As Boolean
        ' This returns True when the two values differ by less than 0.001; for example, 1.0 and
        ' 1.0005 match.
        Return Math.Abs(X - Y) < 0.001
    End Function
#End Region

    Private Function GetToolTips(ByVal form As Windows.Forms.Form) As List(Of Windows.Forms.ToolTip)

        ' The search reflects over the non-public instance fields of the form's runtime type.
        ' GetFields does not return private fields declared on base classes, and fields that hold
        ' Nothing are skipped.
        Dim lstToolTips As New List(Of Windows.Forms.ToolTip)()

        For Each fielditem As System.Reflection.FieldInfo In form.[GetType]().GetFields(System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)

            If GetType(System.Windows.Forms.ToolTip).IsAssignableFrom(fielditem.FieldType) Then
                Dim tip As System.Windows.Forms.ToolTip = TryCast(fielditem.GetValue(form), System.Windows.Forms.ToolTip)
                If tip IsNot Nothing Then
                    lstToolTips.Add(tip)
                End If
            End If
        Next

        Return lstToolTips

    End Function

    Private Sub ConvertTooltips(fm As Form)
        ' Only direct children in fm.Controls are visited, so controls nested inside containers
        ' keep their text. The two characters backslash and n become CRLF.
        Dim lsttips As List(Of ToolTip) = GetToolTips(fm)

        If lsttips.Count > 0 Then
            For Each tt As System.Windows.Forms.ToolTip In lsttips

                'コントロールへのトリップのセット
                For Each cCntrl As Control In fm.Controls
                    Dim s As String = tt.GetToolTip(cCntrl)
                    If (Len(s) > 0) AndAlso (InStr(s, "\n") > 0) Then
                        s = Replace(s, "\n", vbCrLf, , , CompareMethod.Binary)
                        tt.SetToolTip(cCntrl, s)
                    End If
                Next cCntrl
            Next

        End If
    End Sub
#Region "  [User32.dll]を使用してフォームを中央に配置する  "
    Public Sub CenterAlign(ByRef fm As Form, Optional ByRef nVertPos As DLG_VERTPOS = DLG_VERTPOS.DVP_Center)
        ' Resume Next lets placement continue past any failing step, including the late-bound
        ' "Centered" calls.
        On Error Resume Next
        Dim ms(3) As Integer
        GetMonitorExtent(ms)

        Dim bOutRange As Boolean
        bOutRange = False
        With fm 'ウインドウがモニタ範囲外にあったら
            ' ms(0) and ms(1) act as the minimum corner of the monitor extent, and ms(2) and ms(3)
            ' as the maximum corner. The form counts as off-screen only if it lies entirely
            ' outside.
            If .Location.X > ms(2) Then bOutRange = True
            If .Location.Y > ms(3) Then bOutRange = True
            If .Location.X + .Size.Width < ms(0) Then bOutRange = True
            If .Location.Y + .Size.Height < ms(1) Then bOutRange = True
        End With
        If bOutRange = False Then
            ' A form that is on-screen and already marked Centered is left where it is.
            If CBool(CallByName(fm, "Centered", CallType.Get)) Then Exit Sub
        End If

        Dim popuppos As Point = System.Windows.Forms.Control.MousePosition

        Dim cnt As Integer = GetMonitorCount()
        Dim prcWork As Rectangle, i As Integer

        If cnt > 1 Then
            For i = 0 To cnt - 1
                GetMonitorSize(i, prcWork)
                ' A product of two edge offsets that is zero or less means the mouse lies between
                ' those edges. For Left=0, Right=1920 and X=100, (0-100)*(1920-100) is below zero.
                ' If no monitor matches, prcWork keeps the last monitor's area.
                If (prcWork.Left - popuppos.X) * (prcWork.Right - popuppos.X) <= 0 AndAlso _
                   (prcWork.Top - popuppos.Y) * (prcWork.Bottom - popuppos.Y) <= 0 Then
                    Exit For
                End If
            Next i
        Else
            GetMonitorSize(0, prcWork)
        End If

        Dim x As Integer, y As Integer
        ' Tooltips are converted only when the form is actually repositioned.
        ConvertTooltips(fm)

        With fm
            .StartPosition = FormStartPosition.Manual
            ' For a work area 1000 high and a form 400 high, Upper gives Top+200, Lower gives
            ' Top+400 and Center gives Top+300.
            Select Case nVertPos
                Case DLG_VERTPOS.DVP_Upper
                    y = prcWork.Top + (prcWork.Height - .Height) / 3
                Case DLG_VERTPOS.DVP_Lower
                    y = prcWork.Top + (prcWork.Height - .Height) * 2 / 3
                Case Else 'Optional...Center
                    y = prcWork.Top + (prcWork.Height - .Height) / 2
            End Select
            x = prcWork.Left + (prcWork.Width - .Width) / 2
            .Location = New Point(x, y)
        End With
        ' Setting Centered makes later calls return early at the check above while the form stays
        ' on-screen.
        Call CallByName(fm, "Centered", CallType.Let, True)
    End Sub

#End Region

#Region "  操作関連  "
    Public Sub ClearOperation()
        ' Each iteration writes only its own object's flag, so running the loop in parallel clears
        ' Operated on every object of the current page.
        Parallel.ForEach(Of MfMake)(MfCollection(MfPage).Cast(Of MfMake)(), _
                                   Sub(m)
                                       m.Operated = False
                                   End Sub)
    End Sub

    '線画，交点検出用 DDASample ->DDASampleSafeに変更
    Public Sub LineDDAPtInRegion(ByVal X As Integer, ByVal Y As Integer, _
                            ByVal lpData As Int32) '// object to draw
        ' Each point inside the region overwrites the stored point, so after the run the last hit
        ' remains.
        If PtInRegion(lpData, X, Y) Then
            DDAIntersect = 1
            DDAIntersectX = X
            DDAIntersectY = Y
        End If
    End Sub


    Public Sub LineDDAProcSafe(ByVal X As Integer, ByVal Y As Integer, _
                            ByVal lpData As Int32) '// object to draw

        ' DDAFlip cycles through 0 to 3: step 0 stores a start point, step 2 draws from it to the
        ' current point, and steps 1 and 3 do nothing, which gives a dashed line.
        If DDAFlip = 0 Then
            DDAX = X : DDAY = Y
        ElseIf DDAFlip = 2 Then
            MoveToEx(lpData, DDAX, DDAY, 0)
            LineTo(lpData, X, Y)
        End If
        DDAFlip = (DDAFlip + 1) Mod 4
    End Sub

    Public Sub LineDDAProcPixel(ByVal X As Integer, ByVal Y As Integer, _
                            ByVal lpData As Int32) '// object to draw

        ' The same four-step cycle gives two guide-colour pixels followed by two white pixels.
        If DDAFlip < 2 Then SetPixel(lpData, X, Y, pubGuideColor) _
        Else SetPixel(lpData, X, Y, ColorTranslator.ToOle(Color.White))
        DDAFlip = (DDAFlip + 1) Mod 4
    End Sub

    Public Sub InitDDA()
        ' This must be called before each DDA run so that the dash pattern starts at the beginning
        ' of the line.
        DDAFlip = 0
    End Sub
#End Region

#Region "  MfMakeのプロパティシートのコピー  "
    Public Sub CopyStyle(ByRef MfDest As MfMake, ByRef MfSrc As MfMake)
        ' Line, fill and background properties are copied; arrow and font settings have their own
        ' routines below.
        With MfDest
            .LineStyle = MfSrc.LineStyle
            .LineColor = MfSrc.LineColor
            .LineWidth = MfSrc.LineWidth
            .LinePitch = MfSrc.LinePitch
            .LineAlphaInverse = MfSrc.LineAlphaInverse
            .PitchMode = MfSrc.PitchMode
            .FillStyle = MfSrc.FillStyle
            .FillColor = MfSrc.FillColor
            .FillAlpha = MfSrc.FillAlpha
            .FillPitch = MfSrc.FillPitch
            .FillWidth = MfSrc.FillWidth
            .PolyFillMode = MfSrc.PolyFillMode
            .BkMode = MfSrc.BkMode
            .BkColor = MfSrc.BkColor
            .GeometricPen = MfSrc.GeometricPen
            .GradationMode = MfSrc.GradationMode
        End With
    End Sub

    Public Sub CopyArrowStyle(ByVal MfDest As MfMake, ByVal MfSrc As MfMake)
        With MfDest
            .ArrowAngle = MfSrc.ArrowAngle
            .ArrowLength = MfSrc.ArrowLength
            .ArrowLineWidth = MfSrc.ArrowLineWidth
            .ArrowRotation = MfSrc.ArrowRotation
            .ArrowStyle = MfSrc.ArrowStyle
        End With
    End Sub

    Public Sub CopyFontStyle(ByRef MfDest As MfMake, ByRef MfSrc As MfMake)
        With MfDest
            ' The destination's old font is disposed and replaced by a clone, so the two objects
            ' never share one Font. MfSrc.m_Font must not be Nothing.
            If .m_Font IsNot Nothing Then .m_Font.Dispose()
            .m_Font = CType(MfSrc.m_Font.Clone, Font)
            .FontEscapement = MfSrc.FontEscapement
            .FontBaseline = MfSrc.FontBaseline
            .TextColor = MfSrc.TextColor
            .BkColor = MfSrc.BkColor
            .BkMode = MfSrc.BkMode
            '同じ色なら透明とする
            If MfSrc.BkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                If MfSrc.TextColor = MfSrc.BkColor Then .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
            End If
        End With
    End Sub
#End Region

#Region "  ファイル名を返す  "

    Public Function GetTitle(ByVal fname As String) As String
        If String.IsNullOrEmpty(fname) Then
            Return ""
        End If
        ' LastIndexOf returns -1 with no path separator, so p is 0 and the whole name is returned.
        ' "C:\a\b.mfc" gives "b.mfc", and a trailing separator gives "".
        Dim p As Integer = fname.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1
        If p Then
            Return fname.Substring(p)
        Else
            Return fname
        End If
    End Function

#End Region

    '現在のページからオブジェクトを削除
    '関数の返り値は常にFalse
    Public Function RemoveMfItem(ByRef m As MfMake, Optional bRemoveChildren As Boolean = False) As Boolean
        ' Children are removed first when asked. The object's key must be in the current page, and
        ' its PageObject is cleared once it leaves the page.
        If bRemoveChildren Then m.DeleteChildren(False)
        MfCollection(MfPage).Remove(m.Key)
        m.PageObject = Nothing
        Return False
    End Function

    '現在のページにオブジェクトを追加
    Public Sub AddMfItem(ByRef m As MfMake)
        ' The key must be unique within the page, because Collection.Add raises an error on a
        ' duplicate. PageObject then points at the page that holds the object.
        MfCollection(MfPage).Add(m, m.Key)
        m.PageObject = MfCollection(MfPage)
    End Sub

    '現在のページの特定のオブジェクトの次にオブジェクトを追加
    Public Sub AddMfItemAfter(ByRef mNew As MfMake, ByRef mAfter As MfMake)
        ' mAfter's key must already be in the current page, and the new object is placed directly
        ' after it.
        MfCollection(MfPage).Add(mNew, mNew.Key, , mAfter.Key)
        mNew.PageObject = MfCollection(MfPage)
    End Sub

    '現在のページの特定のキーの次にオブジェクトを追加
    Public Sub AddMfItemAfterKey(ByRef mNew As MfMake, ByRef keyAfter As String)
        ' keyAfter must name an object in the current page, and the new object's key must not
        ' already be there.
        MfCollection(MfPage).Add(mNew, mNew.Key, , keyAfter)
        mNew.PageObject = MfCollection(MfPage)
    End Sub

End Module
