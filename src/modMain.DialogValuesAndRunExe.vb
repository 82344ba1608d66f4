Option Strict Off
Option Explicit On

Partial Module modMain

    ' Values that the dialogs use.
    Public Const vbRed As Integer = &HFF
    Public Const vbBlue As Integer = &HFF0000
    Public Const vbYellow As Integer = &HFFFF
    Public Const GWL_STYLE As Integer = -16
    Public Const WS_VSCROLL As Integer = &H200000

    ''' <summary>The error code that EvalError gives; 0 is no error.</summary>
    Public Enum EvalErrorConstants
        EEC_NoError = 0
    End Enum

    ''' <summary>
    ''' Starts the program exe with the document doc as its argument, in a window of the given
    ''' AppWinStyle.
    ''' </summary>
    Public Sub RunExeWithDoc(ByVal exe As String, ByVal doc As String, ByVal style As Integer)
        Dim psi As New ProcessStartInfo(exe, """" & doc & """")
        psi.UseShellExecute = False
        If style = AppWinStyle.MinimizedFocus OrElse style = AppWinStyle.MinimizedNoFocus Then
            psi.WindowStyle = ProcessWindowStyle.Minimized
        ElseIf style = AppWinStyle.MaximizedFocus Then
            psi.WindowStyle = ProcessWindowStyle.Maximized
        End If
        Process.Start(psi)
    End Sub

End Module
