Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Module modMain

    ''' <summary>
    ''' Kind of a figure, and the drawing mode of the tool bar. The value is written to the .mfx
    ''' file (FIGTYPE), so the numbers must stay. Lines and curves are below 3, rectangle-like
    ''' figures (shapes, functions, groups) are 3 and above, and modes 1 to 5 draw new figures.
    ''' </summary>
    Public Enum FigTypeConstants
        FIG_NONE = -1
        FIG_POINTER = 0
        FIG_LINE = 1
        FIG_CURVE = 2
        FIG_FUNDAMENTAL = 3
        FIG_RECTANGLE = 3
        FIG_QSPLINE = 3
        FIG_FUNC1 = 4
        FIG_FUNC2 = 5
        FIG_GROUP = 6
        FIG_DATA = 7
        FIG_DATASOURCE = 8
        FIG_FUNCXYZ = 9
        FIG_TEXT = 10
        FIG_CAPTION = 11
        FIG_BITMAP = 12
        FIG_METAFILE = 13
        FIG_EXTERNAL = 14
        FIG_CIRCLE = 15
        FIG_ARC = 16
        FIG_POLYLINE = 17
        FIG_DELPT = 20
        FIG_ADDPT = 21
        FIG_BIND = 22
        FIG_SEPARATE = 23
        FIG_UNKNOWN = 99
    End Enum

    ''' <summary>
    ''' Fill of a closed figure. 0 to 7 follow the GDI brushes (solid, hollow, then the six hatch
    ''' styles as 2 + HS_*, see SelectBrush); the others are painted by DrawFill.
    ''' </summary>
    Public Enum FillStyleConstants
        FSSolid = 0
        FSTransparent = 1
        FSHorizontal = 2
        FSVertical = 3
        FSRightDiagonal = 4
        FSLeftDiagonal = 5
        FSCross = 6
        FSDiagonalCross = 7
        FSGray = 8
        FSVerticalBrick = 9
        FSGradationRight = 10
        FSGradationLeft = 11
        FSGradationDown = 12
        FSGradationUp = 13
        FSGradationRightDown = 14
        FSGradationRightUp = 15
        FSGradationLeftDown = 16
        FSGradationLeftUp = 17
        FSGradationLeftRight = 18
        FSGradationUpDown = 19
        FSAlphaBlend = 20
        FSGradationRect = 21
        FSGradationEllipse = 22
    End Enum

    Public Enum DeformModeConstants
        DEFORMMODE_LEFTTOP = 0
        DEFORMMODE_CENTER = 1
        DEFORMMODE_GUIDE = 2
        DEFORMMODE_VALUE = 3
    End Enum

    ''' <summary>Whether the evaluator shows its own error message.</summary>
    Public Enum EvalErrorMode
        EEM_DefaultShow = 0
        EEM_NoShow = 1
    End Enum

    ''' <summary>What the evaluator does with a name that has no value.</summary>
    Public Enum AllowUndefinedMode
        AUD_DefaultAllow = 0
        AUD_RaiseError = 1
    End Enum

    ''' <summary>Where CenterAlign places a dialog vertically.</summary>
    Public Enum DLG_VERTPOS
        DVP_Center = 0
        DVP_Upper = 1
        DVP_Lower = 2
        DLG_UP = DVP_Upper
        DLG_DOWN = DVP_Lower
    End Enum

    Public Enum ClipboardConstants
        Text = 1
    End Enum

    Public Enum BunpuTypeConstants
        BunpuSD = 0
        BunpuSE = 1
        BunpuSDn = 2
        BunpuCI = 3
        BunpuBox = 4
        BunpuNoGraph = 5
    End Enum

    Public Enum ErrorOccurred
        ERROR_NONE = 0
        ERROR_OCCURRED = 1
    End Enum

    ''' <summary>
    ''' Size mode of an echo: the low bits align in X, the next in Y, and elAbsolute takes the
    ''' sizes as given instead of as percentages of the bounds.
    ''' </summary>
    <Flags()>
    Public Enum EchoSizeModeConstants
        esBoundLimitsPercent = 0
        elLeft = 0
        elHCenter = 1
        elRight = 2
        elAlignXMask = 3
        elTop = 0
        elVCenter = 4
        elBottom = 8
        elAlignYMask = 12
        elAbsolute = 16
    End Enum

    Public Enum EchoLineStyleConstants
        elInvisible = 0
        elIndependent = 1
        elFillColor = 2
    End Enum

    Public Enum DropShadowModeConstants
        DSNone = 0
    End Enum

    ''' <summary>
    ''' A complex number as the evaluator returns it by value. Real and Imag are properties, so
    ''' callers may also write .Real().
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure Complex
        Public Property Real As Double
        Public Property Imag As Double
    End Structure

    Public Structure DoubleLong
        Public Index As Integer
        Public Value As Double
        Public Text As String
    End Structure

    ''' <summary>A header or footer of the printed page: its figure and where it stands.</summary>
    Public Class HeaderFooter
        Public m As MfMake
        Public HAlign As Integer
        Public HLength As Single
        Public VAlign As Integer
        Public VLength As Single
    End Class

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Structure BrowseInfo
        Public hwndOwner As Integer
        Public pidlRoot As Integer
        Public pszDisplayName As String
        Public lpszTitle As String
        Public ulFlags As Integer
        Public lpfnCallback As Integer
        Public lParam As Integer
        Public iImage As Integer
    End Structure

    Public Delegate Function EnumChildCallback(ByVal hWnd As Integer, ByVal lpParam As Integer) As Integer

    ''' <summary>The evaluator calls this for a function name it does not know.</summary>
    Public Delegate Function EvalCallbackDelegate(ByRef FuncName As String, ByRef nPara As Short, ByRef x1 As Complex, ByRef X2 As Complex, ByRef x3 As Complex) As Complex

    ''' <summary>
    ''' The callback that the command plot hands to the evaluator: PX and PY scale by the
    ''' plot's units (DrawplotCallback).
    ''' </summary>
    ' The evaluator keeps the callback's pointer, so the delegate stays referenced here.
    Private ReadOnly EvalCallbackKeep As EvalCallbackDelegate = AddressOf EvalCallbackProc

    Public Function EvalCallbackProc(ByRef FuncName As String, ByRef nPara As Short, ByRef x1 As Complex, ByRef X2 As Complex, ByRef x3 As Complex) As Complex
        Return DrawplotCallback(FuncName, nPara, x1, X2, x3)
    End Function

    ''' <summary>
    ''' CInt that rounds halves away from zero and clips to the Integer range instead of
    ''' raising an overflow; NaN gives 0.
    ''' </summary>
    Public Function CInt2(ByVal v As Double) As Integer
        If Double.IsNaN(v) Then Return 0
        v = Math.Round(v, MidpointRounding.AwayFromZero)
        If v > Integer.MaxValue Then Return Integer.MaxValue
        If v < Integer.MinValue Then Return Integer.MinValue
        Return CInt(v)
    End Function

    ''' <summary>A colour written as a number (decimal or &amp;H hex) or as "red,green,blue" back to its RGB value.</summary>
    Public Function DecodeRGB(ByVal s As String) As Integer
        Dim v() As String = Split(Trim(s), ",")
        If UBound(v) = 2 Then Return RGB(CInt2(Val(v(0))), CInt2(Val(v(1))), CInt2(Val(v(2))))
        Return CInt2(Val(Trim(s)))
    End Function

End Module
