' Part of MfMake: enumerations of drawing, arrow, wrap and equation-error codes, plus helpers that
' work on figure data. ConvertXY maps each child line's points from page coordinates into the
' axis's value range, evaluates an expression there, and maps the result back, rotating the axis
' and group upright first when the axis is turned 90 or 270 degrees. GetLinReg fits a
' least-squares line over dx/dy. PageObject resolves the page through the copy source, then the
' top parent, then MfCollection. GroupOperated flags a whole subtree.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D

Partial Class MfMake

    ''' <summary>
    ''' Values match the Windows GDI background-mode constants TRANSPARENT (1) and OPAQUE (2).
    ''' </summary>
    Public Enum BkModeConstants
        BKM_TRANSPARENT = 1
        BKM_OPAQUE = 2
    End Enum

    ''' <summary>
    ''' Values match the GDI polygon fill modes ALTERNATE (1) and WINDING (2).
    ''' </summary>
    Public Enum PolyFillConstants
        PFM_ALTERNATE = 1
        PFM_WINDING = 2
    End Enum

    ''' <summary>
    ''' Bit flags: the low byte (VECTOR_MASK) holds START 1, FROMLINE 2, END 4 and TOLINE 8, so
    ''' VECTOR_END_TOLINE 12 is 4 Or 8; VECTOR_BACKWARD is a separate bit above the mask.
    ''' </summary>
    Public Enum VectorStyleConstants
        VECTOR_NONE = 0
        VECTOR_START = 1
        VECTOR_FROMLINE = 2
        VECTOR_START_FROMLINE = 3
        VECTOR_END = 4
        VECTOR_START_END = 5
        VECTOR_TOLINE = 8
        VECTOR_END_TOLINE = 12
        VECTOR_MASK = 255
        VECTOR_FORWARD = 0
        VECTOR_BACKWARD = 256
    End Enum
    Public Enum ArrowStyleConstants
        ARROW_NONE = 0
        ARROW_LINE = 1
        ARROW_TRIANGLE = 2
        ARROW_SHARP = 3
        ARROW_CIRCLE = 4
        ARROW_SMALLCIRCLE = 5
        ARROW_STOP = 6
        ARROW_TRIANGLE2 = 7
        ARROW_SHARP2 = 8
        ARROW_CIRCLE2 = 9
        ARROW_SMALLCIRCLE2 = 10
        ARROW_RMBS = 11
        ARROW_SMALLRMBS = 12
        ARROW_SEMILINE_A = 13
        ARROW_SEMILINE_B = 14
        ARROW_SEMITRIANGLE_A = 15
        ARROW_SEMITRIANGLE_B = 16
        ARROW_SEMISHARP_A = 17
        ARROW_SEMISHARP_B = 18
        ARROW_RMBS2 = 19
        ARROW_SMALLRMBS2 = 20
        ARROW_SEMITRIANGLE_A2 = 21
        ARROW_SEMITRIANGLE_B2 = 22
        ARROW_SEMISHARP_A2 = 23
        ARROW_SEMISHARP_B2 = 24
        ARROW_SEMISTOP_A = 25
        ARROW_SEMISTOP_B = 26
        ''' <summary>
        ''' A combined code is startStyle * ARROW_START_MUL + endStyle * ARROW_END_MUL; a start
        ''' circle with an end triangle is 4 + 2 * 100 = 204. ARROW_START_END_MUL puts one style at
        ''' both ends, e.g. 2 * 101 = 202.
        ''' </summary>
        ARROW_END_MUL = 100
        ARROW_START_MUL = 1
        ARROW_START_END_MUL = 101
        ' Error bars: a stop bar at the end only (ARROW_STOP * ARROW_END_MUL), or at both ends.
        ARROW_STOP_END = 600
        ARROW_BOTH = 606
    End Enum

    Public Enum WrapModeConstants
        WRAP_NOFOLD = 0
        WRAP_FOLD = 1
        WRAP_AUTOSIZE = 2
    End Enum

    Public Enum EqErrorConstants
        EQERR_MIN = 1
        EQERR_MAX = 2
        EQERR_POINTS = 3
        EQERR_XFUNC = 4
        EQERR_YFUNC = 5
        EQERR_LOOP = 6
        EQERR_EQUATION = 7
        EQERR_MIN2 = 8
        EQERR_MAX2 = 9
        EQERR_POINTS2 = 10
        EQERR_AZIMUTH = 11
        EQERR_ELEVATION = 12
        EQERR_NUMLINES = 13
        EQERR_NUMLINES2 = 14
        EQERR_NOCHANGE = 15
        EQERR_NOCHANGEREAL = 16
        EQERR_XFUNCIMAGINARY = 17
        EQERR_YFUNCIMAGINARY = 18
    End Enum

    ''' <summary>
    ''' Makes the statement list end with a bare ret segment whenever the ret= assignment is not
    ''' already last. With ret "y", "t=1:y=t*2:z=3" becomes "t=1:y=t*2:z=3:y", while "t=1:y=t*2" is
    ''' returned unchanged. Left(s, 2) lets the first branch match only a one-character ret.
    ''' </summary>
    Private Function ModifyFuncStr(ByVal s As String, ByVal ret As String) As String
        Dim a As Integer
        s = LCaseNoSpace(s)
        If Left(s, 2) = ret & "=" Then
            If InStr(s, ":") Then s = s & ":" & ret
        Else
            a = InStr(s, ":" & ret & "=")
            If a > 0 Then
                If InStrRev(s, ":") > a Then s = s & ":" & ret
            End If
        End If
        ModifyFuncStr = s
    End Function

    ''' <summary>
    ''' While DropShadowFrame is set, the getter reports the line width. The setter still stores
    ''' into m_DropShadowWidth, and that value shows again once the frame flag is cleared.
    ''' </summary>
    Public Property DropShadowWidth As Integer
        Get
            If DropShadowFrame Then
                Return m_LineWidth
            Else
                Return m_DropShadowWidth
            End If
        End Get
        Set(value As Integer)
            m_DropShadowWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as DropShadowWidth: the line colour wins while DropShadowFrame is set.
    ''' </summary>
    Public Property DropShadowColor As Integer
        Get
            If DropShadowFrame Then
                Return m_LineColor
            Else
                Return m_DropShadowColor
            End If
        End Get
        Set(value As Integer)
            m_DropShadowColor = value
        End Set
    End Property

    ''' <summary>
    ''' Counts the non-blank comma-separated entries, or returns Nothing for other figure kinds.
    ''' </summary>
    Public Function NumData()
        Dim s() As String
        Dim d As Integer
        Dim n As Integer

        Select Case FigType
            Case FigTypeConstants.FIG_GROUP
                Select Case FundType
                    Case "bargraph"
                        ' The first two fields of LoopStr are skipped. "a,b,1, ,3" counts 2. With
                        ' fewer than three fields the count falls through to Nothing.
                        s = Split(LoopStr, ",")
                        If UBound(s) < 2 Then Exit Select

                        For n = 2 To UBound(s)
                            If Len(Trim(s(n))) > 0 Then d = d + 1
                        Next n
                        NumData = d
                        Exit Function
                    Case "bunpu"
                        s = Split(BGValue, ",")
                        For n = 0 To UBound(s)
                            If Len(Trim(s(n))) > 0 Then d = d + 1
                        Next n
                        NumData = d
                        Exit Function
                    Case Else
                        Exit Select
                End Select
        End Select
        NumData = Nothing
    End Function
    Public Function YFunc()
        Select Case FigType
            Case FigTypeConstants.FIG_FUNC1
                ' A FIG_FUNC1 figure keeps its single y-function in XFuncStr.
                YFunc = XFuncStr
            Case FigTypeConstants.FIG_FUNC2
                YFunc = YFuncStr
            Case Else
                YFunc = Nothing
        End Select
    End Function
    Public Function XFunc()
        Select Case FigType
            Case FigTypeConstants.FIG_FUNC2
                XFunc = XFuncStr
            Case Else
                XFunc = Nothing
        End Select
    End Function
    ''' <summary>
    ''' Least-squares fit over the first dn points: b1 = sum((x-xb)(y-yb)) / sum((x-xb)^2), b0 = yb
    ''' - b1*xb. Points (0,1),(1,3),(2,5) give xb 1, yb 3, z 2, zx 4, so b1 2 and b0 1. bFix is only
    ''' ever set to True, so the caller must clear it beforehand.
    ''' </summary>
    Public Sub GetLinReg(ByRef b0 As Double, ByRef b1 As Double, ByRef bFix As Boolean)
        Dim i As Integer
        Dim xb, yb, z, zx As Double

        For i = 0 To dn - 1
            xb += dx(i)
            yb += dy(i)
        Next i
        xb /= dn
        yb /= dn
        For i = 0 To dn - 1
            z += (dx(i) - xb) * (dx(i) - xb)
            zx += (dx(i) - xb) * (dy(i) - yb)
        Next i
        ' All x equal (or dn zero) means no slope exists. The means are returned instead, and bFix
        ' signals a vertical line through x = b0.
        If z = 0.0# Then
            b0 = xb
            b1 = yb
            bFix = True
            Exit Sub
        End If
        b1 = zx / z
        b0 = yb - b1 * xb
    End Sub
    Public Sub ConvertXY(ByVal tx As String, ByVal bConvY As Boolean)
        Dim zx1, zx2, zy1, zy2, x, ry As Double
        Dim lx, ly As Boolean
        Dim m As MfMake
        Dim mr As MfMake
        Dim mx1, mx2, my1, my2 As Single
        Dim i, r As Integer

        If Not IsGroupLine() Then Exit Sub
        m = FindAxis(Me)
        If m Is Nothing Then Exit Sub
        r = LimitAngle(m.FontEscapement)
        mr = m
        mx1 = MinX()
        my1 = MinY()
        mx2 = MaxX()
        my2 = MaxY()
        ' For a rotated axis, both the axis and this group are turned upright about the group's
        ' bounds, so the linear mapping below can treat x as horizontal. The bounds are then
        ' re-read from the rotated shape.
        If r = 90 Then
            ClearOperation()
            mr.RotateRight(mx1, my1, my2)
            ClearOperation()
            RotateRight(mx1, my1, my2)
            mx1 = MinX()
            my1 = MinY()
            mx2 = MaxX()
            my2 = MaxY()
        ElseIf r = 270 Then
            ClearOperation()
            mr.RotateLeft(mx1, my1, mx2)
            ClearOperation()
            RotateLeft(mx1, my1, mx2)
            mx1 = MinX()
            my1 = MinY()
            mx2 = MaxX()
            my2 = MaxY()
        End If
        VarClear()
        With m
            zx1 = Eval(.LimX1Str).Real
            zx2 = Eval(.LimX2Str).Real
            zy1 = Eval(.LimY1Str).Real
            zy2 = Eval(.LimY2Str).Real
            lx = .LogX
            ly = .LogY
        End With
        ' Log axes are interpolated in log10 space. With limits 1 and 100, a point midway across
        ' maps to 10^1 = 10.
        If lx Then
            zx1 = Log10(zx1)
            zx2 = Log10(zx2)
        End If
        If ly Then
            zy1 = Log10(zy1)
            zy2 = Log10(zy2)
        End If
        ' x and ry are registered under the names X and Y. Each point writes its axis values into
        ' them before tx is evaluated.
        NumShared("X", x)
        NumShared("Y", ry)
        With Children
            For Each mm As MfMake In Children
                For i = 0 To mm.DataCount() - 1
                    ' Page y grows downward, so my2 (bottom) maps to zy1 and my1 to zy2. With mx1
                    ' 100, mx2 300 and an x range of 0..10, a point at 150 gives x = 2.5.
                    x = zx1 + (zx2 - zx1) * (mm(i) - mx1) / (mx2 - mx1)
                    ry = zy1 + (zy2 - zy1) * (mm.DataY(i) - my2) / (my1 - my2)
                    If lx Then x = 10 ^ x
                    If ly Then ry = 10 ^ ry
                    If bConvY Then
                        ry = Eval(tx).Real
                        If ly Then ry = Log10(ry)
                        ' An evaluation error leaves the remaining points of this child
                        ' unconverted. CalcPoints still runs, and the outer check then stops later
                        ' children. The earlier children stay converted.
                        If EvalError() Then Exit For
                        mm.DataY(i) = my2 + (my1 - my2) * (ry - zy1) / (zy2 - zy1)
                    Else
                        x = Eval(tx).Real
                        If lx Then x = Log10(x)
                        If EvalError() Then Exit For
                        mm(i) = mx1 + (mx2 - mx1) * (x - zx1) / (zx2 - zx1)
                    End If
                Next i
                mm.CalcPoints((False))
                If EvalError() Then Exit For
            Next mm
        End With
        ' The opposite rotation undoes the one applied above, and it runs even after an evaluation
        ' error.
        If r = 270 Then
            ClearOperation()
            mr.RotateRight(mx1, my1, my2)
            ClearOperation()
            RotateRight(mx1, my1, my2)
        ElseIf r = 90 Then
            ClearOperation()
            mr.RotateLeft(mx1, my1, mx2)
            ClearOperation()
            RotateLeft(mx1, my1, mx2)
        End If
    End Sub

    ''' <summary>
    ''' A copied object always reports its source's page. Otherwise a child defers to its top
    ''' parent.
    ''' </summary>
    Public Property PageObject As MfPageObj
        Get
            If MfCopySource Is Nothing Then
                If MfParent Is Nothing Then
                    If m_PageObject Is Nothing Then
                        ' Inside a Get accessor, assigning to the property name sets the return
                        ' value without calling Set. The looked-up page is therefore returned but
                        ' not stored in m_PageObject.
                        PageObject = MfCollection(MfPage)
                    Else
                        Return m_PageObject
                    End If
                Else
                    With MfTopParent
                        If .PageObject Is Nothing Then
                            PageObject = MfCollection(MfPage)
                        Else
                            Return .PageObject
                        End If
                    End With
                End If
            Else
                Return MfCopySource.PageObject
            End If
        End Get
        Set(value As MfPageObj)
            m_PageObject = value
        End Set
    End Property

    ''' <summary>
    ''' Recursively marks this object and every descendant as operated.
    ''' </summary>
    Public Overloads Sub GroupOperated()
        Operated = True
        If ChildrenCount() > 0 Then
            With Children
                For Each mm As MfMake In Children
                    mm.GroupOperated()
                Next mm
            End With
        End If
    End Sub
End Class
