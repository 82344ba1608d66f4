Option Strict Off
Option Explicit On

Partial Module modMain

    ' Win32 values that the edit, clipboard, help and bitmap code of modMain uses.
    Public Const DIB_RGB_COLORS As Integer = 0
    Public Const OBJ_FONT As Integer = 6
    Public Const CF_ENHMETAFILE As Integer = 14
    Public Const CF_METAFILEPICT As Integer = 3
    Public Const WM_GETTEXTLENGTH As Integer = &HE
    Public Const WM_CUT As Integer = &H300
    Public Const WM_COPY As Integer = &H301
    Public Const WM_PASTE As Integer = &H302
    Public Const WM_CLEAR As Integer = &H303
    Public Const WM_UNDO As Integer = &H304
    Public Const WM_GESTURE As Integer = &H119
    Public Const EM_GETSEL As Integer = &HB0
    Public Const EM_SETSEL As Integer = &HB1
    Public Const EM_SCROLLCARET As Integer = &HB7
    Public Const EM_REPLACESEL As Integer = &HC2
    Public Const EM_CANUNDO As Integer = &HC6
    Public Const EM_POSFROMCHAR As Integer = &HD6
    Public Const HH_CLOSE_ALL As Integer = &H12
    Public Const HH_INITIALIZE As Integer = &H1C
    Public Const HH_UNINITIALIZE As Integer = &H1D
    Public Const MONITOR_DEFAULTTONEAREST As Integer = 2
    Public Const ENUM_CURRENT_SETTINGS As Integer = -1

    Public Declare Ansi Function GetCurrentObject Lib "gdi32" (ByVal hdc As Integer, ByVal uObjectType As Integer) As Integer

    ' nEditFileAtom is the global atom that publishes the edited file's name (CommonFileName).
    Private nEditFileAtom As Integer
    ' sLastColorEq is the colour expression last given to the colour conversion, reused when none is given.
    Private sLastColorEq As String = ""

End Module
