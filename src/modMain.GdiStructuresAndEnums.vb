' Declares the Win32 interop structures and the drawing-option enums used elsewhere in modMain; it
' contains no methods. The structures copy native GDI, user-interface and monitor layouts field by
' field so they can be passed to or filled by native calls. The enums are bit masks or codes that
' callers combine and test, so numeric values and field order matter more than names.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Math

Partial Module modMain

    Public Enum RenderTarget
        RT_PictureBox = 0
        RT_UserControl = 1
        RT_Others = 2
    End Enum

    ''' <summary>
    ''' Mirrors the native DIBSECTION returned when GetObject is called on a DIB section handle. The
    ''' ByValArray attribute gives dsBitfields exactly three inline Integer slots so the fields
    ''' after it keep their native offsets.
    ''' </summary>
    Public Structure tagDIBSECTION
        Dim dsBm As tagBITMAP
        Dim dsBmih As tagBITMAPINFOHEADER
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Dim dsBitfields() As Integer
        Dim dshSection As IntPtr
        Dim dsOffset As Integer
    End Structure

    ''' <summary>
    ''' bmWidthBytes is the byte stride of one scan line, and bmBits points at the pixel memory.
    ''' </summary>
    Public Structure tagBITMAP
        Dim bmType As Integer
        Dim bmWidth As Integer
        Dim bmHeight As Integer
        Dim bmWidthBytes As Integer
        Dim bmPlanes As Short
        Dim bmBitsPixel As Short
        Dim bmBits As IntPtr
    End Structure

    ''' <summary>
    ''' In Win32 a positive biHeight means bottom-up rows and a negative one means top-down rows.
    ''' </summary>
    Public Structure tagBITMAPINFOHEADER
        Dim biSize As Integer
        Dim biWidth As Integer
        Dim biHeight As Integer
        Dim biPlanes As Short
        Dim biBitCount As Short
        Dim biCompression As Integer
        Dim biSizeImage As Integer
        Dim biXPelsPerMeter As Integer
        Dim biYPelsPerMeter As Integer
        Dim biClrUsed As Integer
        Dim biClrImportant As Integer
    End Structure

    ''' <summary>
    ''' The single-byte flag fields match the ANSI LOGFONT layout, and the four 8-byte Long fields
    ''' give 32 bytes of inline face-name storage.
    ''' </summary>
    Public Structure LOGFONT
        Dim lfHeight As Integer
        Dim lfWidth As Integer
        Dim lfEscapement As Integer
        Dim lfOrientation As Integer
        Dim lfWeight As Integer
        Dim lfItalic As Byte
        Dim lfUnderline As Byte
        Dim lfStrikeOut As Byte
        Dim lfCharSet As Byte
        Dim lfOutPrecision As Byte
        Dim lfClipPrecision As Byte
        Dim lfQuality As Byte
        Dim lfPitchAndFamily As Byte
        Dim lfFaceName1 As Long
        Dim lfFaceName2 As Long
        Dim lfFaceName3 As Long
        Dim lfFaceName4 As Long
    End Structure

    ''' <summary>
    ''' The Byte character fields match the ANSI TEXTMETRIC layout.
    ''' </summary>
    Public Structure TEXTMETRIC
        Dim tmHeight As Integer
        Dim tmAscent As Integer
        Dim tmDescent As Integer
        Dim tmInternalLeading As Integer
        Dim tmExternalLeading As Integer
        Dim tmAveCharWidth As Integer
        Dim tmMaxCharWidth As Integer
        Dim tmWeight As Integer
        Dim tmOverhang As Integer
        Dim tmDigitizedAspectX As Integer
        Dim tmDigitizedAspectY As Integer
        Dim tmFirstChar As Byte
        Dim tmLastChar As Byte
        Dim tmDefaultChar As Byte
        Dim tmBreakChar As Byte
        Dim tmItalic As Byte
        Dim tmUnderlined As Byte
        Dim tmStruckOut As Byte
        Dim tmPitchAndFamily As Byte
        Dim tmCharSet As Byte
    End Structure

    Public Structure LineCum
        Dim X1 As Double
        Dim Y1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim Used As Integer
    End Structure

    ''' <summary>
    ''' Its signature matches the per-point callback of Win32 LineDDA, which passes each X and Y on
    ''' the line plus the caller's data value.
    ''' </summary>
    Public Delegate Sub LineDDADelegate(ByVal X As Integer, ByVal Y As Integer, ByVal lpData As Integer)

    Public Structure VERTEX3D
        Dim X As Double
        Dim Y As Double
        Dim z As Double
    End Structure

    ' Scroll Info
    Public Structure SCROLLINFO
        ''' <summary>
        ''' Seven Integer fields make a 28-byte structure, and Win32 expects that size in cbSize.
        ''' </summary>
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim nMin As Integer
        Dim nMax As Integer
        Dim nPage As Integer
        Dim nPos As Integer
        Dim nTrackPos As Integer
    End Structure

    ' Gesture Info
    Public Structure GESTUREINFOTYPE
        Dim cbSize As Integer
        Dim dwFlags As Integer
        Dim dwID As Integer
        Dim hwndTarget As Integer
        Dim ptsLocationX As Short
        Dim ptsLocationY As Short
        Dim dwInstanceID As Integer
        Dim dwSequenceID As Integer
        Dim cbDummy1 As Integer
        ''' <summary>
        ''' ullArguments1 and ullArguments2 together hold one 64-bit value as two 32-bit halves.
        ''' </summary>
        Dim ullArguments1 As Integer
        Dim ullArguments2 As Integer
        Dim cbExtraArgs As Integer
        Dim cbDummy2 As Integer
    End Structure

    ' Gradient Fill
    Public Structure GRADIENTVERTEX
        Dim X As Integer
        Dim Y As Integer
        Dim RedL As Byte
        Dim RedH As Byte
        Dim GreenL As Byte
        Dim GreenH As Byte
        Dim BlueL As Byte
        Dim BlueH As Byte
        Dim AlphaL As Byte
        Dim AlphaH As Byte
    End Structure

    Public Structure GRADIENT_RECT
        ''' <summary>
        ''' Both fields are indices into a GRADIENTVERTEX array, not coordinates.
        ''' </summary>
        Dim UpperLeft As Integer
        Dim LowerRight As Integer
    End Structure

    Public Structure GRADIENT_TRIANGLE
        Dim Vertex1 As Integer
        Dim Vertex2 As Integer
        Dim Vertex3 As Integer
    End Structure

    ' Raster Operation
    Public Enum RasterOpConstants
        ''' <summary>
        ''' These are the standard GDI ternary raster-operation codes, so they must keep these exact
        ''' values.
        ''' </summary>
        Blackness = &H42
        SrcCopy = &HCC0020
        SrcAnd = &H8800C6
        SrcPaint = &HEE0086
        SrcInvert = &H660046
        NotSrcCopy = &H330008
        PatInvert = &H5A0049
        DstInvert = &H550009
        Whiteness = &HFF0062
    End Enum

    ' Undo Level
    Public Enum UndoLevelConstants
        UNDOLEVEL_MOVE = &H1
        UNDOLEVEL_PROP = &H2
        ''' <summary>
        ''' This is UNDOLEVEL_MOVE Or UNDOLEVEL_PROP (1 Or 2 = 3), so an And test against either
        ''' flag succeeds.
        ''' </summary>
        UNDOLEVEL_ALL = &H3
    End Enum

    Public Enum FundExtraConstants
        FUND_EX_NONE = 0
        FUND_EX_BARGRAPH = 1
        FUND_EX_AXIS = 2
        FUND_EX_PARENTHESIS = 3
        FUND_EX_PLOT3D = 4
        FUND_EX_TABLE = 5
        FUND_EX_IMPLICIT = 6
        FUND_EX_BUNPU = 7
        FUND_EX_DRAW = 8
        FUND_EX_SHOWGUIDE = 10
        FUND_EX_CLIPBOARD = 10
        FUND_EX_FILE = 11
        FUND_EX_TRACEDATA = 12
        FUND_EX_CUTBITMAP = 13
        FUND_EX_MAPDATA = 14
        FUND_EX_DATASHEET = 15
        FUND_EX_MAKEGROUP = 16
        FUND_EX_TRIMCANVAS = 17
        FUND_EX_DELVERTEX = 18
    End Enum

    Public Enum FundTypeConstants
        XFUND_RECT = 1
        XFUND_ELLIPSE = 2
        XFUND_ROUNDRECT = 3
        XFUND_TRIANGLEUP = 4
        XFUND_TRIANGLEDOWN = 5
        XFUND_RHOMBUS = 6
        ''' <summary>
        ''' It shares the value 6 with XFUND_RHOMBUS, so a comparison with it as the upper bound
        ''' covers the values 1 through 6.
        ''' </summary>
        XFUND_FILLSHAPEMAX = 6
        XFUND_PRODUCT = 7
        XFUND_CROSS = 8
    End Enum

    ' Text Align
    Public Enum TextAlignConstants
        ''' <summary>
        ''' The centre values are zero, meaning no bit is set in the matching mask. For example,
        ''' TA_LEFT Or TA_BOTTOM = &amp;H9: And TA_VERT_MASK gives &amp;H8 (bottom) and And
        ''' TA_HORZ_MASK gives &amp;H1 (left).
        ''' </summary>
        TA_VCENTER = &H0
        TA_HCENTER = &H0
        TA_LEFT = &H1
        TA_RIGHT = &H2
        TA_TOP = &H4
        TA_BOTH = &H11
        TA_BOTTOM = &H8
        TA_HORZ_MASK = &H13
        TA_VERT_MASK = &HC
    End Enum

    ' LineStyle
    Public Enum LineStyleConstants
        Solid = 0
        Dash = 1
        Dot = 2
        DashDot = 3
        DashDotDot = 4
        Invisible = 5
        InsideSolid = 6
        Circle = 100
        Box = 101
        Triangle = 102
        Rhombus = 103
        Cross = 104
        Plus = 105
    End Enum

    ' Geometric Pen
    Public Enum GeometricPenConstants
        ''' <summary>
        ''' The low nibble (GPEN_MASK) holds the cap/join code and GPEN_GDI is a separate bit above
        ''' it. For example, GPEN_GDI Or GPEN_ERECT_JFLAT = &amp;H17, and &amp;H17 And GPEN_MASK =
        ''' 7.
        ''' </summary>
        GPEN_NONE = &H0
        GPEN_ROUND = &H1
        GPEN_RECT = &H2
        GPEN_FLAT = &H3

        ''' <summary>
        ''' GPEN_COMPLEX and GPEN_EROUND_JRECT have the same value 4, so the two cannot be told
        ''' apart by value.
        ''' </summary>
        GPEN_COMPLEX = &H4
        GPEN_EROUND_JRECT = &H4
        GPEN_EROUND_JFLAT = &H5
        GPEN_ERECT_JROUND = &H6
        GPEN_ERECT_JFLAT = &H7
        GPEN_EFLAT_JROUND = &H8
        GPEN_EFLAT_JRECT = &H9
        GPEN_MASK = &HF
        GPEN_GDI = &H10
    End Enum

    ' Bitmap Stretch Mode
    Public Enum StretchBltModeConstants
        ''' <summary>
        ''' These are the Win32 SetStretchBltMode values, 3 for colour-on-colour deletion of scan
        ''' lines and 4 for halftone.
        ''' </summary>
        DeleteScans = 3
        HalfTone = 4
    End Enum

    ' Gradation
    Public Enum GradationConstants
        Linear = 0
        NonLinear1 = 1
        NonLinear2 = 2
        Asymmetric1 = 3
        Asymmetric2 = 4
        Asymmetric3 = 5
        Asymmetric4 = 6
    End Enum

    ' Interpolation
    Public Enum InterpolateConstants
        INTP_BYPOINTS = 0
        INTP_BYDISTANCE = 1
    End Enum

    Private Structure tagMONITORINFOEX
        Dim cbSize As Integer
        ''' <summary>
        ''' With VBFixedArray(3) the bounds are 0 to 3, giving four Integers per rectangle (left,
        ''' top, right, bottom).
        ''' </summary>
        <VBFixedArray(3)> Dim rcMonitor() As Integer
        <VBFixedArray(3)> Dim rcWork() As Integer
        Dim dwFlags As Integer
        <VBFixedArray(32 - 1)> Dim szName() As Byte
    End Structure

    ''' <summary>
    ''' Each rectangle is flattened into four Integer fields, so the whole structure is ten
    ''' Integers, or 40 bytes, for cbSize.
    ''' </summary>
    Private Structure tagMONITORINFO
        Dim cbSize As Integer
        Dim rcMonitor1 As Integer
        Dim rcMonitor2 As Integer
        Dim rcMonitor3 As Integer
        Dim rcMonitor4 As Integer
        Dim rcWork1 As Integer
        Dim rcWork2 As Integer
        Dim rcWork3 As Integer
        Dim rcWork4 As Integer
        Dim dwFlags As Integer
    End Structure

    Private Structure tagICONINFO
        Dim fIcon As Integer
        Dim xHotSpot As Integer
        Dim yHotSpot As Integer
        Dim hbmMask As Integer
        Dim hbmColor As Integer
    End Structure

    ' -----------------------------------------------------------
    ' RGB Color
    ' -----------------------------------------------------------
    Public Enum RGBColor
        ''' <summary>
        ''' The values are COLORREF order &amp;H00BBGGRR, so red sits in the low byte. For example,
        ''' LightBlue &amp;HFF8080 gives R = 128, G = 128 and B = 255.
        ''' </summary>
        Black = &H0  'RGB(0, 0, 0)
        Red = &HFF 'RGB(255, 0, 0)
        Green = &HFF00 'RGB(0, 255, 0)
        Cyan = &HFFFF00 'RGB(0, 255, 255)
        Magenta = &HFF00FF 'RGB(255, 0, 255)
        DeepGreen = &H8000 'RGB(0, 128, 0)
        Blue = &HFF0000 'RGB(0, 0, 255)
        Yellow = &HFFFF
        LightBlue = &HFF8080
        ButtonBlue = &HF6E0C6
        ButtonBright = &HFDFDFD
        White = &HFFFFFF
        LightYellow = &H80FFFF
        LightOrange = &H80C0FF
        Gray = &H808080
        LightGray = &HC0C0C0
        DarkGray = &H404040
    End Enum

End Module
