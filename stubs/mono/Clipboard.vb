' Stand-in for My.Computer.Clipboard (Microsoft.VisualBasic's ClipboardProxy) under Mono, part of
' stubs/mono (glue for Mono). Mono's X11 clipboard hands out no image: GetImage gives Nothing both
' for a picture this program put there (Clipboard.SetImage) and for a PNG that another X11
' program offers. Here GetImage takes the first from Mono's own clipboard state while Mono owns
' the CLIPBOARD selection, and asks the selection's owner for image/png (Xlib, ICCCM, also INCR)
' otherwise; ContainsImage follows GetImage. The other members the program calls are Mono's.
' Off Mono every member is the framework's own.
Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property Clipboard As New MonoClipboard
    End Class

    Friend Class MonoClipboard
        Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
        Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal d As IntPtr) As Integer
        Private Declare Ansi Function XInternAtom Lib "libX11.so.6" (ByVal d As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
        Private Declare Function XGetSelectionOwner Lib "libX11.so.6" (ByVal d As IntPtr, ByVal selection As IntPtr) As IntPtr
        Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal d As IntPtr) As IntPtr
        Private Declare Function XCreateSimpleWindow Lib "libX11.so.6" (ByVal d As IntPtr, ByVal parent As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal w As UInteger, ByVal h As UInteger, ByVal bw As UInteger, ByVal border As IntPtr, ByVal bg As IntPtr) As IntPtr
        Private Declare Function XSelectInput Lib "libX11.so.6" (ByVal d As IntPtr, ByVal w As IntPtr, ByVal mask As IntPtr) As Integer
        Private Declare Function XConvertSelection Lib "libX11.so.6" (ByVal d As IntPtr, ByVal selection As IntPtr, ByVal target As IntPtr, ByVal prop As IntPtr, ByVal w As IntPtr, ByVal time As IntPtr) As Integer
        Private Declare Function XCheckTypedWindowEvent Lib "libX11.so.6" (ByVal d As IntPtr, ByVal w As IntPtr, ByVal type As Integer, ByVal ev() As IntPtr) As Boolean
        Private Declare Function XGetWindowProperty Lib "libX11.so.6" (ByVal d As IntPtr, ByVal w As IntPtr, ByVal prop As IntPtr, ByVal offset As IntPtr, ByVal length As IntPtr, ByVal delete As Boolean, ByVal reqType As IntPtr, ByRef actualType As IntPtr, ByRef actualFormat As Integer, ByRef nItems As IntPtr, ByRef bytesAfter As IntPtr, ByRef data As IntPtr) As Integer
        Private Declare Function XFree Lib "libX11.so.6" (ByVal data As IntPtr) As Integer

        Private Shared ReadOnly X11Driver As Type = If(Type.GetType("Mono.Runtime") Is Nothing, Nothing, GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11"))

        Public Function GetImage() As Image
            If X11Driver Is Nothing Then Return Windows.Forms.Clipboard.GetImage()
            Dim fl = BindingFlags.NonPublic Or BindingFlags.Static
            Dim d = XOpenDisplay(IntPtr.Zero)
            If d = IntPtr.Zero Then Return Nothing
            Try
                Dim sel = XInternAtom(d, "CLIPBOARD", False)
                ' asked on Mono's connection, whose own SetSelectionOwner may still wait in its buffer
                If XGetSelectionOwner(CType(X11Driver.GetField("DisplayHandle", fl).GetValue(Nothing), IntPtr), sel) = CType(X11Driver.GetField("FosterParent", fl).GetValue(Nothing), IntPtr) Then
                    Dim state = X11Driver.GetField("Clipboard", fl).GetValue(Nothing)
                    Dim own = CType(state.GetType().GetMethod("GetImage", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(state, Nothing), Image)
                    Return If(own Is Nothing, Nothing, New Bitmap(own))     ' a copy, as the framework's
                End If
                Dim w = XCreateSimpleWindow(d, XDefaultRootWindow(d), 0, 0, 1, 1, 0, IntPtr.Zero, IntPtr.Zero)
                Dim prop = XInternAtom(d, "MFCOMP_CLIP", False), ev(23) As IntPtr
                XSelectInput(d, w, New IntPtr(&H400000))        ' PropertyChangeMask, for INCR
                XConvertSelection(d, sel, XInternAtom(d, "image/png", False), prop, w, IntPtr.Zero)
                If Not WaitEvent(d, w, 31, ev) OrElse ev(7) = IntPtr.Zero Then Return Nothing   ' SelectionNotify, refused
                Dim bytes As New IO.MemoryStream
                Dim incr = ReadProperty(d, w, prop, bytes) = XInternAtom(d, "INCR", False)
                Do While incr
                    ' INCR: each chunk comes as a new value of the property, an empty one ends it
                    ' (a notice of a value already taken finds no property)
                    If Not WaitEvent(d, w, 28, ev) Then Return Nothing     ' PropertyNotify
                    If ev(5) = prop AndAlso (ev(7).ToInt64 And &HFFFFFFFFL) = 0 Then
                        Dim n = bytes.Length
                        incr = ReadProperty(d, w, prop, bytes) = IntPtr.Zero OrElse bytes.Length > n
                    End If
                Loop
                Return If(bytes.Length = 0, Nothing, New Bitmap(bytes))
            Catch ex As ArgumentException
                Return Nothing
            Finally
                XCloseDisplay(d)
            End Try
        End Function

        Private Shared Function WaitEvent(ByVal d As IntPtr, ByVal w As IntPtr, ByVal type As Integer, ByVal ev() As IntPtr) As Boolean
            Dim t = Stopwatch.StartNew()
            Do Until XCheckTypedWindowEvent(d, w, type, ev)
                If t.ElapsedMilliseconds > 3000 Then Return False
                Threading.Thread.Sleep(5)
            Loop
            Return True
        End Function

        ' Appends the property's bytes (and deletes it, which asks an INCR owner for more); gives its type.
        Private Shared Function ReadProperty(ByVal d As IntPtr, ByVal w As IntPtr, ByVal prop As IntPtr, ByVal bytes As IO.MemoryStream) As IntPtr
            Dim type, n, after, data As IntPtr, fmt As Integer
            XGetWindowProperty(d, w, prop, IntPtr.Zero, New IntPtr(&H7FFFFFFF), True, IntPtr.Zero, type, fmt, n, after, data)
            If data = IntPtr.Zero Then Return type
            If fmt = 8 Then
                Dim b(n.ToInt32 - 1) As Byte
                Marshal.Copy(data, b, 0, b.Length)
                bytes.Write(b, 0, b.Length)
            End If
            XFree(data)
            Return type
        End Function

        Public Function ContainsImage() As Boolean
            Return GetImage() IsNot Nothing
        End Function

        Public Sub Clear()
            Windows.Forms.Clipboard.Clear()
        End Sub

        Public Function ContainsText() As Boolean
            Return Windows.Forms.Clipboard.ContainsText()
        End Function

        Public Function GetText() As String
            Return Windows.Forms.Clipboard.GetText()
        End Function

        Public Sub SetText(ByVal text As String)
            Windows.Forms.Clipboard.SetText(text)
        End Sub

        Public Sub SetImage(ByVal image As Image)
            Windows.Forms.Clipboard.SetImage(image)
        End Sub
    End Class
End Namespace
