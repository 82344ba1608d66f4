' Builds Windows cursors from bitmaps at the pointer size the user set in the registry. A resource
' name resolves to the first prefixed variant (X, U, L, M) whose size threshold is met and that
' exists. The chosen bitmap is stretched with GDI to that size. Pixels equal to a given
' transparent colour become see-through, and the rest are optionally colour-inverted. The pixels
' are split into a monochrome mask and a colour bitmap, packed as a 16-bit 5-6-5 .cur file in the
' temp folder, and loaded back with LoadImage before the file is deleted, while each method frees
' the DCs and bitmaps it created in Finally blocks or right after use.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Friend Module CustomCursors

    ''' <summary>
    ''' Mirrors the GDI BITMAPINFOHEADER layout field for field, so Marshal.SizeOf yields the
    ''' 40-byte size that callers store in biSize.
    ''' </summary>
    Private Structure BITMAPINFOHEADER
        Public biSize As UInteger
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As UShort
        Public biBitCount As UShort
        Public biCompression As UInteger
        Public biSizeImage As UInteger
        Public biXPelsPerMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As UInteger
        Public biClrImportant As UInteger
    End Structure

    ''' <summary>
    ''' The header is followed by a fixed 256-entry colour table, so the marshalled block has room
    ''' for a palette or the three 16-bit bitfield masks that GetDIBits reads or writes.
    ''' </summary>
    Private Structure BITMAPINFO
        Public bmiHeader As BITMAPINFOHEADER

        ''' <summary>
        ''' SizeConst fixes the marshalled length, which is why every caller allocates exactly 256
        ''' entries before passing the structure.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=256)>
        Public bmiColors() As UInteger
    End Structure

    ''' <summary>
    ''' Used as input to CreateIconIndirect and as output of GetIconInfo; with fIcon False the
    ''' hotspot fields take effect and the result is a cursor.
    ''' </summary>
    Private Structure ICONINFO
        ''' <summary>
        ''' Marshalled as a 4-byte BOOL to match the native structure layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.Bool)>
        Public fIcon As Boolean
        Public xHotspot As Integer
        Public yHotspot As Integer
        Public hbmMask As IntPtr
        Public hbmColor As IntPtr
    End Structure

    <DllImport("user32.dll", SetLastError:=True)>
    Private Function CreateIconIndirect(ByRef iconInfo As ICONINFO) As IntPtr
    End Function

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
    End Function

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Function DeleteDC(ByVal hdc As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Function CreateCompatibleBitmap(ByVal hdc As IntPtr, ByVal width As Integer, ByVal height As Integer) As IntPtr
    End Function

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Function SelectObject(ByVal hdc As IntPtr, ByVal h As IntPtr) As IntPtr
    End Function

    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll")>
    Private Function GetPixel(hdc As IntPtr, x As Integer, y As Integer) As Integer
    End Function

    <DllImport("gdi32.dll")>
    Private Function SetPixel(hdc As IntPtr, x As Integer, y As Integer, crColor As Integer) As Integer
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Function GetDC(hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Function ReleaseDC(hWnd As IntPtr, hDC As IntPtr) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Function GetSystemMetrics(ByVal nIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' The entry point is renamed so the managed name can carry this IntPtr signature; it is used
    ''' here to resample a source bitmap to the user's cursor size.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="StretchBlt", ExactSpelling:=True, SetLastError:=True)>
    Public Function StretchBltIntPtr(
                              ByVal hdcDest As IntPtr,
                              ByVal xDest As Integer,
                              ByVal yDest As Integer,
                              ByVal wDest As Integer,
                              ByVal hDest As Integer,
                              ByVal hdcSrc As IntPtr,
                              ByVal xSrc As Integer,
                              ByVal ySrc As Integer,
                              ByVal wSrc As Integer,
                              ByVal hSrc As Integer,
                              ByVal rop As Integer
                              ) As Boolean
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Private Function GetIconInfo(hIcon As IntPtr, ByRef pIconInfo As ICONINFO) As Boolean
    End Function

    ''' <summary>
    ''' The ByRef tagBITMAP lets the returned description fill the structure directly, and the
    ''' caller passes its marshalled size.
    ''' </summary>
    Private Declare Function GetObject Lib "gdi32.dll" (ByVal h As IntPtr, ByVal c As Integer, ByRef pv As tagBITMAP) As Integer

    Private Declare Function LoadCursor Lib "user32.dll" (ByVal hInstance As IntPtr, ByVal lpCursorName As Integer) As IntPtr

    Private Declare Function CreateBitmap Lib "gdi32.dll" (ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nPlanes As Integer, ByVal nBitCount As Integer, ByVal lpBits As IntPtr) As IntPtr

    Private Declare Function SetBkColor Lib "gdi32.dll" Alias "SetBkColor" (ByVal hdc As IntPtr, ByVal crColor As Integer) As Integer

    Private Declare Function PatBlt Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal nXLeft As Integer, ByVal nYLeft As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal dwRop As UInteger) As Boolean

    ''' <summary>
    ''' Declared Unicode so the temp .cur path is passed as a wide string.
    ''' </summary>
    Private Declare Unicode Function LoadImage Lib "user32.dll" (
    ByVal hInst As IntPtr,
    ByVal lpszName As String,
    ByVal uType As UInteger,
    ByVal cxDesired As Integer,
    ByVal cyDesired As Integer,
    ByVal fuLoad As UInteger
    ) As IntPtr

    <DllImport("user32.dll", SetLastError:=True)>
    Private Function DestroyCursor(ByVal hCursor As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' lpvBits receives the pixel rows, while lpbi both describes the requested format and receives
    ''' the colour table or masks.
    ''' </summary>
    <DllImport("gdi32.dll", SetLastError:=True)>
    Private Function GetDIBits(
    ByVal hdc As IntPtr,
    ByVal hbmp As IntPtr,
    ByVal uStartScan As UInteger,
    ByVal cScanLines As UInteger,
    ByVal lpvBits As Byte(),
    ByRef lpbi As BITMAPINFO,
    ByVal uUsage As UInteger
    ) As Integer
    End Function

    ''' <summary>
    ''' Returns a cursor of the user's base size from an in-memory bitmap; the hotspot is given in
    ''' the bitmap's own pixels and is rescaled to the target size.
    ''' </summary>
    Public Function CreateScalableCursorFromBitmap(
    CurBitmap As Bitmap,
    colScreen As Integer,
    nHotX As Integer,
    nHotY As Integer,
    Optional bInvert As Boolean = False) As Cursor

        Dim iUserCursorBaseSize As Integer = GetUserCursorBaseSizeOrDefault()

        ' The hotspot scales by target size over source size and is rounded by CInt, e.g. hotspot
        ' (8, 8) on a 32x32 bitmap with a base size of 48 becomes (12, 12).
        Dim nX2 As Integer = CInt(nHotX * iUserCursorBaseSize / CurBitmap.Width)
        Dim nY2 As Integer = CInt(nHotY * iUserCursorBaseSize / CurBitmap.Height)

        ' Clamping keeps the hotspot inside the square cursor, e.g. x = 40 on a 32-pixel bitmap at
        ' base 32 becomes 31.
        If nX2 < 0 Then nX2 = 0
        If nY2 < 0 Then nY2 = 0
        If nX2 >= iUserCursorBaseSize Then nX2 = iUserCursorBaseSize - 1
        If nY2 >= iUserCursorBaseSize Then nY2 = iUserCursorBaseSize - 1

        ' Resampling is skipped only when both dimensions already equal the base size, since the
        ' stretched target is always square.
        If iUserCursorBaseSize = CurBitmap.Width AndAlso iUserCursorBaseSize = CurBitmap.Height Then
            Return CreateCursorFromBitmapInternal(CurBitmap, colScreen, nX2, nY2, bInvert)
        End If

        ' Resampling goes through GDI: the source becomes an HBITMAP, both bitmaps are selected
        ' into screen-compatible memory DCs, and StretchBlt copies the whole source onto the
        ' square target.
        Dim hdcScreen As IntPtr = GetDC(IntPtr.Zero)
        Dim hdcSrcMem As IntPtr = CreateCompatibleDC(hdcScreen)
        Dim hdcDstMem As IntPtr = CreateCompatibleDC(hdcScreen)
        Dim hSrcBmp As IntPtr = CurBitmap.GetHbitmap()
        Dim hDstBmp As IntPtr = CreateCompatibleBitmap(hdcScreen, iUserCursorBaseSize, iUserCursorBaseSize)

        Dim hOldSrc As IntPtr = SelectObject(hdcSrcMem, hSrcBmp)
        Dim hOldDst As IntPtr = SelectObject(hdcDstMem, hDstBmp)

        Const SRCCOPY As Integer = &HCC0020 ' SRCCOPY Blt Mode

        StretchBltIntPtr(hdcDstMem, 0, 0,
                  iUserCursorBaseSize, iUserCursorBaseSize,' w,h
                  hdcSrcMem, 0, 0,
                  CurBitmap.Width, CurBitmap.Height, ' w,h
                  SRCCOPY)

        ' The previous bitmaps are selected back before the handles are deleted below, so neither
        ' DC still holds a bitmap being freed.
        SelectObject(hdcSrcMem, hOldSrc)
        SelectObject(hdcDstMem, hOldDst)

        ' The managed Bitmap is built from hDstBmp before that handle is deleted.
        Dim ScaledBitmap As Bitmap = Image.FromHbitmap(hDstBmp)

        DeleteObject(hSrcBmp)
        DeleteObject(hDstBmp)
        DeleteDC(hdcSrcMem)
        DeleteDC(hdcDstMem)
        ReleaseDC(IntPtr.Zero, hdcScreen)

        ' The scaled copy is disposed once the cursor has been made from it; CurBitmap stays with
        ' the caller.
        Using ScaledBitmap
            Return CreateCursorFromBitmapInternal(ScaledBitmap, colScreen, nX2, nY2, bInvert)
        End Using
    End Function

    ''' <summary>
    ''' Looks a bitmap up by resource name and, for large pointer sizes, prefers a variant stored
    ''' under the same name with a one-letter prefix. The hotspot arguments are in 32-pixel units
    ''' and are converted to the chosen image's pixels before being passed to the bitmap overload.
    ''' </summary>
    Public Function CreateScalableCursorFromBitmap(
    BitmapName As String,
    colScreen As Integer,
    nHotX As Integer,
    nHotY As Integer,
    Optional bInvert As Boolean = False) As Cursor

        ' An empty or null name is rejected before any resource lookup.
        If String.IsNullOrEmpty(BitmapName) Then
            Throw New ArgumentException("Invalid bitmap name.")
        End If

        ' ResourceManager.GetObject gives Nothing for an unknown name and DirectCast keeps it
        ' Nothing, so a missing resource ends in the ArgumentException below.
        Dim ResImageObject As Object = My.Resources.Resources.ResourceManager.GetObject(BitmapName)
        Dim ResImageBitmap As Bitmap = DirectCast(ResImageObject, Bitmap)

        If ResImageBitmap Is Nothing Then
            Throw New ArgumentException("Invalid bitmap name.")
        End If

        Dim iUserCursorBaseSize As Integer = GetUserCursorBaseSizeOrDefault()

        ' The thresholds are tried from largest to smallest, so the biggest existing variant the
        ' size allows wins; e.g. base 80 skips X and tries U, then L, then M.
        If iUserCursorBaseSize >= 96 Then
            Dim ResImageObjectX As Object = My.Resources.Resources.ResourceManager.GetObject("X" & BitmapName)
            Dim ResImageBitmapX As Bitmap = DirectCast(ResImageObjectX, Bitmap)
            If Not ResImageBitmapX Is Nothing Then
                ' A hotspot of 8 on a 96-pixel X image becomes 8 * 96 / 32 = 24 before CInt2, and
                ' with a base size of 100 the bitmap overload then rescales it to 24 * 100 / 96 =
                ' 25.
                Return CreateScalableCursorFromBitmap(ResImageBitmapX, colScreen, CInt2(nHotX * ResImageBitmapX.Width / 32.0R), CInt2(nHotY * ResImageBitmapX.Height / 32.0R), bInvert)
            End If
        End If

        If iUserCursorBaseSize >= 80 Then
            Dim ResImageObjectU As Object = My.Resources.Resources.ResourceManager.GetObject("U" & BitmapName)
            Dim ResImageBitmapU As Bitmap = DirectCast(ResImageObjectU, Bitmap)
            If Not ResImageBitmapU Is Nothing Then
                Return CreateScalableCursorFromBitmap(ResImageBitmapU, colScreen, CInt2(nHotX * ResImageBitmapU.Width / 32.0R), CInt2(nHotY * ResImageBitmapU.Height / 32.0R), bInvert)
            End If
        End If

        If iUserCursorBaseSize >= 64 Then
            Dim ResImageObjectL As Object = My.Resources.Resources.ResourceManager.GetObject("L" & BitmapName)
            Dim ResImageBitmapL As Bitmap = DirectCast(ResImageObjectL, Bitmap)
            If Not ResImageBitmapL Is Nothing Then
                Return CreateScalableCursorFromBitmap(ResImageBitmapL, colScreen, CInt2(nHotX * ResImageBitmapL.Width / 32.0R), CInt2(nHotY * ResImageBitmapL.Height / 32.0R), bInvert)
            End If
        End If

        ' The M variant serves base sizes from 48 upward when no larger variant matched or
        ' existed.
        If iUserCursorBaseSize >= 48 Then
            Dim ResImageObjectM As Object = My.Resources.Resources.ResourceManager.GetObject("M" & BitmapName)
            Dim ResImageBitmapM As Bitmap = DirectCast(ResImageObjectM, Bitmap)
            If Not ResImageBitmapM Is Nothing Then
                Return CreateScalableCursorFromBitmap(ResImageBitmapM, colScreen, CInt2(nHotX * ResImageBitmapM.Width / 32.0R), CInt2(nHotY * ResImageBitmapM.Height / 32.0R), bInvert)
            End If
        End If

        'No scaling
        Return CreateScalableCursorFromBitmap(ResImageBitmap, colScreen, nHotX, nHotY, bInvert)
    End Function

    ''' <summary>
    ''' Turns a bitmap into a Cursor by exposing its pixels through a memory DC, from which
    ''' CreateVb6StyleCursor reads them.
    ''' </summary>
    Private Function CreateCursorFromBitmapInternal(ByVal bmp As Bitmap, ByVal colScreen As Integer, ByVal hotX As Integer, ByVal hotY As Integer, ByVal bInvert As Boolean) As Cursor

        Dim width As Integer = bmp.Width
        Dim height As Integer = bmp.Height

        Dim hbmpColor As IntPtr = IntPtr.Zero
        Dim hdcMem As IntPtr = IntPtr.Zero
        Dim hOldBmp As IntPtr = IntPtr.Zero

        Try
            ' Pixels with transparency are drawn against black in this HBITMAP, so only their
            ' composited colour is later compared with colScreen.
            hbmpColor = bmp.GetHbitmap(Color.Black)
            If hbmpColor = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())

            hdcMem = CreateCompatibleDC(IntPtr.Zero)
            If hdcMem = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())

            hOldBmp = SelectObject(hdcMem, hbmpColor)
            ' SelectObject signals failure with a null handle or HGDI_ERROR (-1); both are checked
            ' here and again before restoring in Finally.
            If hOldBmp = IntPtr.Zero OrElse hOldBmp = New IntPtr(-1) Then Throw New Win32Exception(Marshal.GetLastWin32Error())

            ' Size and hotspot are passed through unchanged; the DC now holds the colour bitmap
            ' that the pixel loop reads.
            Dim hCur As IntPtr = CreateVb6StyleCursor(hdcMem, width, height, colScreen, hotX, hotY, bInvert)
            If hCur = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            ' The Cursor object wraps the handle that LoadImage produced from the temporary .cur
            ' file.
            Return New Cursor(hCur)

        Finally
            ' The original bitmap is reselected only when the selection succeeded; the DC and the
            ' HBITMAP from GetHbitmap are freed whether or not a cursor was produced.
            If hdcMem <> IntPtr.Zero AndAlso hOldBmp <> IntPtr.Zero AndAlso hOldBmp <> New IntPtr(-1) Then
                SelectObject(hdcMem, hOldBmp)
            End If
            If hdcMem <> IntPtr.Zero Then DeleteDC(hdcMem)
            If hbmpColor <> IntPtr.Zero Then DeleteObject(hbmpColor)
        End Try
    End Function

    ''' <summary>
    ''' Builds a cursor directly with CreateIconIndirect from two bitmaps compatible with hdc. In
    ''' the mask, transparent pixels are white and opaque ones black, and in the colour bitmap
    ''' transparent pixels are black. Under the AND-then-XOR rule, transparent pixels leave the
    ''' screen unchanged and opaque ones show their colour.
    ''' </summary>
    Private Function CreateCursorFromDC(ByVal hdc As IntPtr, ByVal width As Integer, ByVal height As Integer, ByVal colScreen As Integer, ByVal xHotSpot As Integer, ByVal yHotSpot As Integer, ByVal bInvert As Boolean) As IntPtr
        Dim hdcMem As IntPtr = IntPtr.Zero
        Dim hbmMask As IntPtr = IntPtr.Zero
        Dim hOldBmpMask As IntPtr = IntPtr.Zero
        Dim hdcCol As IntPtr = IntPtr.Zero
        Dim hbmCol As IntPtr = IntPtr.Zero
        Dim hOldBmpCol As IntPtr = IntPtr.Zero

        Try
            hdcMem = CreateCompatibleDC(hdc)
            If hdcMem = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            hbmMask = CreateCompatibleBitmap(hdc, width, height)
            If hbmMask = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            hOldBmpMask = SelectObject(hdcMem, hbmMask)
            If hOldBmpMask = IntPtr.Zero OrElse hOldBmpMask = New IntPtr(-1) Then Throw New Win32Exception(Marshal.GetLastWin32Error())

            'Color bitmap
            hdcCol = CreateCompatibleDC(hdc)
            If hdcCol = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            hbmCol = CreateCompatibleBitmap(hdc, width, height)
            If hbmCol = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            hOldBmpCol = SelectObject(hdcCol, hbmCol)
            If hOldBmpCol = IntPtr.Zero OrElse hOldBmpCol = New IntPtr(-1) Then Throw New Win32Exception(Marshal.GetLastWin32Error())

            Dim csrOutput As IntPtr
            Dim iconInfo As ICONINFO
            Dim x As Integer, y As Integer
            Dim colTmp As Integer

            ' Every pixel is read with GetPixel and compared as an exact COLORREF, so a colour
            ' differing by one unit from colScreen stays opaque.
            For y = 0 To height - 1
                For x = 0 To width - 1
                    colTmp = GetPixel(hdc, x, y)

                    If colTmp = colScreen Then
                        ' TRANSPARENT
                        SetPixel(hdcMem, x, y, vbWhite)
                        SetPixel(hdcCol, x, y, vbBlack)
                    Else
                        ' OPAQUE
                        If bInvert Then
                            ' Each of the three low bytes is replaced by 255 minus its value and
                            ' the high byte is dropped, e.g. &H204080 becomes &HDFBF7F.
                            Dim B As Integer = colTmp And 255
                            Dim G As Integer = (colTmp And 65280) >> 8
                            Dim R As Integer = (colTmp And 16711680) >> 16
                            colTmp = (255 - B) Or (255 - G) << 8 Or (255 - R) << 16
                        End If
                        SetPixel(hdcMem, x, y, vbBlack)
                        SetPixel(hdcCol, x, y, colTmp)
                    End If
                Next x
            Next y

            ' Both bitmaps are deselected before CreateIconIndirect receives them.
            If hOldBmpMask <> IntPtr.Zero AndAlso hOldBmpMask <> New IntPtr(-1) Then
                SelectObject(hdcMem, hOldBmpMask)
            End If
            If hOldBmpCol <> IntPtr.Zero AndAlso hOldBmpCol <> New IntPtr(-1) Then
                SelectObject(hdcCol, hOldBmpCol)
            End If

            ' With fIcon False the result is a cursor, so the hotspot fields are used.
            iconInfo.fIcon = False
            iconInfo.xHotspot = xHotSpot
            iconInfo.yHotspot = yHotSpot
            iconInfo.hbmMask = hbmMask
            iconInfo.hbmColor = hbmCol

            csrOutput = CreateIconIndirect(iconInfo)

            If csrOutput = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())

            Return csrOutput
        Finally
            ' The DCs are deleted before the bitmaps, and the bitmaps are freed on success too,
            ' after CreateIconIndirect has returned.
            If hdcMem <> IntPtr.Zero Then DeleteDC(hdcMem)
            If hdcCol <> IntPtr.Zero Then DeleteDC(hdcCol)
            If hbmMask <> IntPtr.Zero Then DeleteObject(hbmMask)
            If hbmCol <> IntPtr.Zero Then DeleteObject(hbmCol)
        End Try
    End Function

    ''' <summary>
    ''' Measures a system cursor instead of reading settings: it loads a stock cursor by numeric id,
    ''' gets its bitmaps through GetIconInfo and returns the width of its colour bitmap from
    ''' GetObject.
    ''' </summary>
    Private Function GetUserCursorBaseSizeOrDefault3() As Integer
        Dim stIconInfo As ICONINFO
        GetIconInfo(LoadCursor(IntPtr.Zero, &H7F00I), stIconInfo)
        Dim BM As New tagBITMAP
        GetObject(stIconInfo.hbmColor, Marshal.SizeOf(BM), BM)
        Return BM.bmWidth
    End Function

    ''' <summary>
    ''' Reads CursorBaseSize under HKCU\Control Panel\Cursors. Values from 16 to 256 are used as
    ''' they are. A missing key or value, an out-of-range number such as 300, or any exception while
    ''' reading or converting gives 32.
    ''' </summary>
    Private Function GetUserCursorBaseSizeOrDefault() As Integer
        ' Accessibility -> Mouse & Touchpad -> Pointer Size

        Dim valCursorBaseSize As Integer = 32

        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Control Panel\Cursors", False)
                If key IsNot Nothing Then
                    Dim value As Object = key.GetValue("CursorBaseSize")
                    If value IsNot Nothing Then
                        Dim iv As Integer = Convert.ToInt32(value)
                        ' Use reasonable clamp
                        If iv >= 16 AndAlso iv <= 256 Then
                            valCursorBaseSize = iv
                        End If
                    End If
                End If
            End Using
        Catch
        End Try

        Return valCursorBaseSize
    End Function

    ''' <summary>
    ''' Alternative size source that asks GetSystemMetrics for index 13 and applies the same 16 to
    ''' 256 range with 32 as fallback.
    ''' </summary>
    Private Function GetUserCursorBaseSizeOrDefault2() As Integer
        Dim NonClientMetricIndex As Integer = 13
        Dim cursor_size As Integer = GetSystemMetrics(NonClientMetricIndex)
        If cursor_size >= 16 AndAlso cursor_size <= 256 Then
            Return cursor_size
        End If
        Return 32
    End Function

    ''' <summary>
    ''' Reads a bitmap as 32-bit BI_RGB pixels. A positive biHeight requests bottom-up rows, the
    ''' order .cur image data uses. Rows of width * 4 bytes need no padding, e.g. 32x32 gives 4096
    ''' bytes, each pixel ordered B, G, R, unused.
    ''' </summary>
    Private Function GetBits32bpp(hbmp As IntPtr, width As Integer, height As Integer) As Byte()
        Dim hdcScreen As IntPtr = GetDC(IntPtr.Zero)
        Try
            Dim bmi As New BITMAPINFO
            bmi.bmiColors = New UInteger(255) {}
            bmi.bmiHeader.biSize = CUInt(Marshal.SizeOf(GetType(BITMAPINFOHEADER)))
            bmi.bmiHeader.biWidth = width
            bmi.bmiHeader.biHeight = height
            bmi.bmiHeader.biPlanes = 1
            bmi.bmiHeader.biBitCount = 32
            bmi.bmiHeader.biCompression = 0UI
            ' BI_RGB
            Dim data(width * 4 * height - 1) As Byte
            ' All rows are requested in one call, and the bitmap has to be deselected from every
            ' DC beforehand. A return of 0 means no scan lines were copied and is raised as a
            ' Win32Exception.
            Dim ret As Integer = GetDIBits(hdcScreen, hbmp, 0, CUInt(height), data, bmi, 0)
            If ret = 0 Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            Return data
        Finally
            ReleaseDC(IntPtr.Zero, hdcScreen)
        End Try
    End Function

    ''' <summary>
    ''' Reads pixels directly as 16-bit 5-6-5 using BI_BITFIELDS, with the red, green and blue masks
    ''' in the first three colour slots. Rows are padded to four bytes, e.g. width 33 needs 66 bytes
    ''' and gets (33 * 16 + 31) \ 32 * 4 = 68.
    ''' </summary>
    Private Function GetBits16bpp565(hbmp As IntPtr, width As Integer, height As Integer) As Byte()
        Dim hdcScreen As IntPtr = GetDC(IntPtr.Zero)
        Try
            Dim bmi As New BITMAPINFO
            bmi.bmiColors = New UInteger(255) {}
            bmi.bmiHeader.biSize = CUInt(Marshal.SizeOf(GetType(BITMAPINFOHEADER)))
            bmi.bmiHeader.biWidth = width
            bmi.bmiHeader.biHeight = height
            bmi.bmiHeader.biPlanes = 1
            bmi.bmiHeader.biBitCount = 16
            bmi.bmiHeader.biCompression = 3UI
            ' BI_BITFIELDS
            bmi.bmiColors(0) = &HF800
            bmi.bmiColors(1) = &H7E0
            bmi.bmiColors(2) = &H1F
            Dim rowBytes As Integer = ((width * 16 + 31) \ 32) * 4
            Dim data(rowBytes * height - 1) As Byte
            Dim ret As Integer = GetDIBits(hdcScreen, hbmp, 0, CUInt(height), data, bmi, 0)
            If ret = 0 Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            Return data
        Finally
            ReleaseDC(IntPtr.Zero, hdcScreen)
        End Try
    End Function

    ''' <summary>
    ''' Converts 32-bit rows into padded 16-bit 5-6-5 rows by dropping the low bits of each channel,
    ''' keeping the row order and ignoring the fourth byte. E.g. B = &amp;H40, G = &amp;H80, R =
    ''' &amp;HFF gives rr 31, gg 32, bb 8 and v16 = &amp;HFC08, stored low byte first as &amp;H08,
    ''' &amp;HFC, while padding bytes stay zero.
    ''' </summary>
    Private Function Convert32bppTo16bpp565(xor32 As Byte(), width As Integer, height As Integer) As Byte()
        Dim srcRow As Integer = width * 4
        Dim dstRow As Integer = ((width * 16 + 31) \ 32) * 4
        Dim dst(dstRow * height - 1) As Byte
        Dim y As Integer, x As Integer
        For y = 0 To height - 1
            Dim srcBase As Integer = y * srcRow
            Dim dstBase As Integer = y * dstRow
            For x = 0 To width - 1
                Dim i As Integer = srcBase + x * 4
                Dim b As Integer = xor32(i + 0)
                Dim g As Integer = xor32(i + 1)
                Dim r As Integer = xor32(i + 2)
                Dim rr As Integer = r >> 3
                ' 5 bits
                Dim gg As Integer = g >> 2
                ' 6 bits
                Dim bb As Integer = b >> 3
                ' 5 bits
                Dim v16 As UShort = CUShort((rr << 11) Or (gg << 5) Or bb)
                Dim j As Integer = dstBase + x * 2
                dst(j + 0) = CByte(v16 And &HFF)
                dst(j + 1) = CByte((v16 >> 8) And &HFF)
            Next
        Next
        Return dst
    End Function

    ''' <summary>
    ''' Reads a bitmap as 1 bit per pixel with two palette entries. Rows are padded to 32 bits, e.g.
    ''' width 48 gives (48 + 31) \ 32 * 4 = 8 bytes per row, and CreateVb6StyleCursor uses this
    ''' output as the mask written to the .cur file.
    ''' </summary>
    Private Function GetBits1bpp(hbmp As IntPtr, width As Integer, height As Integer) As Byte()
        Dim hdcScreen As IntPtr = GetDC(IntPtr.Zero)
        Try
            Dim bmi As New BITMAPINFO
            bmi.bmiColors = New UInteger(255) {}
            bmi.bmiHeader.biSize = CUInt(Marshal.SizeOf(GetType(BITMAPINFOHEADER)))
            bmi.bmiHeader.biWidth = width
            bmi.bmiHeader.biHeight = height
            bmi.bmiHeader.biPlanes = 1
            bmi.bmiHeader.biBitCount = 1
            bmi.bmiHeader.biCompression = 0UI
            ' BI_RGB
            bmi.bmiHeader.biClrUsed = 2UI
            ' two palette entries (black / white) to be safe
            Dim rowBytes As Integer = ((width + 31) \ 32) * 4
            Dim data(rowBytes * height - 1) As Byte
            Dim ret As Integer = GetDIBits(hdcScreen, hbmp, 0, CUInt(height), data, bmi, 0)
            If ret = 0 Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            Return data
        Finally
            ReleaseDC(IntPtr.Zero, hdcScreen)
        End Try
    End Function

    ''' <summary>
    ''' Writes a single-image .cur file with 32-bit colour data: a 6-byte header, one 16-byte
    ''' directory entry, then a BITMAPINFOHEADER at offset 22, the colour rows and the 1-bit mask
    ''' rows. For 32x32, xorSize is 4096, andSize 128 and the image block 40 + 4096 + 128 = 4264
    ''' bytes.
    ''' </summary>
    Private Sub WriteCur32bppFromBitmaps(ByVal path As String, ByVal width As Integer, ByVal height As Integer, ByVal xHot As Integer, ByVal yHot As Integer, ByVal xorBits As Byte(), ByVal andBits As Byte())
        Dim xorRowBytes As Integer = width * 4
        Dim andRowBytes As Integer = ((width + 31) \ 32) * 4
        Dim xorSize As Integer = xorRowBytes * height
        Dim andSize As Integer = andRowBytes * height
        Dim biSize As UInteger = 40UI
        ' The header height counts colour and mask rows together, so it is twice the cursor
        ' height.
        Dim bihXORHeight As Integer = height * 2
        Dim bmpDataSize As Integer = CInt(biSize) + xorSize + andSize
        Dim imageOffset As UInteger = 22UI
        ' 6 + 16
        Using fs As New FileStream(path, FileMode.Create, FileAccess.Write, FileShare.Read)
            Using w As New BinaryWriter(fs)
                w.Write(CType(0, UShort))
                ' reserved
                w.Write(CType(2, UShort))
                ' CUR
                w.Write(CType(1, UShort))
                ' count
                w.Write(CByte(If(width >= 256, 0, width)))
                ' A directory size byte of 0 stands for 256, so widths and heights of 256 and
                ' above are written as 0.
                w.Write(CByte(If(height >= 256, 0, height)))
                w.Write(CByte(0))
                ' colorCount
                w.Write(CByte(0))
                ' reserved
                w.Write(CUShort(xHot))
                ' In a .cur directory entry the planes and bit-count slots carry the hotspot x and
                ' y.
                w.Write(CUShort(yHot))
                ' The entry's size and offset tell the loader how long the single image block is
                ' and where it starts.
                w.Write(CUInt(bmpDataSize))
                w.Write(CUInt(imageOffset))
                w.Write(CUInt(biSize))
                w.Write(width)
                w.Write(bihXORHeight)
                w.Write(CType(1, UShort))
                w.Write(CType(32, UShort))
                ' Compression 0 is BI_RGB; the four Integer writes that follow zero the resolution
                ' and colour-count fields.
                w.Write(0UI)
                w.Write(CUInt(xorSize + andSize))
                w.Write(0)
                w.Write(0)
                w.Write(0)
                w.Write(0)
                ' The byte arrays are written whole, so their lengths have to equal the xorSize
                ' and andSize used in the header.
                w.Write(xorBits)
                w.Write(andBits)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same layout as the 32-bit writer, but with 16-bit BI_BITFIELDS colour data: the
    ''' 40-byte header is followed by three 4-byte masks before the pixel rows. For 32x32, rows are
    ''' 64 bytes, xorSize 2048, andSize 128, and the block 52 + 2048 + 128 = 2228 bytes.
    ''' </summary>
    Private Sub WriteCur16bpp565FromBits(ByVal path As String, ByVal width As Integer, ByVal height As Integer, ByVal xHot As Integer, ByVal yHot As Integer, ByVal xor16Bits As Byte(), ByVal and1Bits As Byte())
        Dim xorRowBytes As Integer = ((width * 16 + 31) \ 32) * 4
        Dim andRowBytes As Integer = ((width + 31) \ 32) * 4
        Dim xorSize As Integer = xorRowBytes * height
        Dim andSize As Integer = andRowBytes * height
        Dim headerSize As Integer = 12
        ' three masks
        Dim biSize As UInteger = CUInt(headerSize + 40)
        Dim biHeight As Integer = height * 2
        Dim bmpDataSize As Integer = CInt(biSize) + xorSize + andSize
        Dim imageOffset As UInteger = 22UI
        ' 6 + 16
        Using fs As New FileStream(path, FileMode.Create, FileAccess.Write, FileShare.Read)
            Using w As New BinaryWriter(fs)
                w.Write(CType(0, UShort))
                ' reserved
                w.Write(CType(2, UShort))
                ' CUR
                w.Write(CType(1, UShort))
                ' count
                w.Write(CByte(If(width >= 256, 0, width)))
                w.Write(CByte(If(height >= 256, 0, height)))
                w.Write(CByte(0))
                ' colorCount
                w.Write(CByte(0))
                ' reserved
                w.Write(CUShort(xHot))
                w.Write(CUShort(yHot))
                w.Write(CUInt(bmpDataSize))
                w.Write(CUInt(imageOffset))
                ' Because the header size is written as 40, the three masks after it are read as
                ' part of the BI_BITFIELDS format rather than as header fields.
                w.Write(40UI)
                w.Write(width)
                w.Write(biHeight)
                w.Write(CType(1, UShort))
                w.Write(CType(16, UShort))
                ' 16bpp
                w.Write(3UI)
                ' BI_BITFIELDS
                w.Write(CUInt(xorSize + andSize))
                w.Write(0)
                w.Write(0)
                w.Write(0)
                ' clrUsed = 0
                w.Write(0)
                ' clrImportant = 0
                ' Masks (R,G,B) = 0xF800,0x07E0,0x001F
                w.Write(CUInt(&HF800))
                w.Write(CUInt(&H7E0))
                w.Write(CUInt(&H1F))
                ' xor16Bits must hold padded 16-bit rows and and1Bits padded 1-bit rows, both
                ' bottom-up, as Convert32bppTo16bpp565 and GetBits1bpp produce them.
                w.Write(xor16Bits)
                w.Write(and1Bits)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds an HCURSOR by splitting the pixels of srcHdc into a monochrome bitmap (hbmXor)
    ''' marking transparency and a colour bitmap (hbmAnd) holding the drawn pixels. Both are read
    ''' back as DIB bits, written to a temporary 16-bit .cur file and loaded with LoadImage. Going
    ''' by the code, hbmXor becomes the file's 1-bit mask and hbmAnd its colour data.
    ''' </summary>
    Public Function CreateVb6StyleCursor(ByVal srcHdc As IntPtr, ByVal width As Integer, ByVal height As Integer, ByVal colTransparent As Integer, ByVal xHot As Integer, ByVal yHot As Integer, ByVal bInvert As Boolean) As IntPtr
        Dim hdcAnd As IntPtr = IntPtr.Zero
        Dim hbmAnd As IntPtr = IntPtr.Zero
        Dim hOldAnd As IntPtr = IntPtr.Zero
        Dim hdcXor As IntPtr = IntPtr.Zero
        Dim hbmXor As IntPtr = IntPtr.Zero
        Dim hOldXor As IntPtr = IntPtr.Zero
        Dim tmpCurPath As String = Nothing

        Try
            ' XOR DC/bitmap
            hdcXor = CreateCompatibleDC(srcHdc)
            If hdcXor = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            ' MonochromeBitmap
            hbmXor = CreateBitmap(width, height, 1, 1, IntPtr.Zero)
            If hbmXor = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            hOldXor = SelectObject(hdcXor, hbmXor)
            If hOldXor = IntPtr.Zero OrElse hOldXor = New IntPtr(-1) Then Throw New Win32Exception(Marshal.GetLastWin32Error())

            ' AND DC/bitmap
            hdcAnd = CreateCompatibleDC(srcHdc)
            If hdcAnd = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            ' The colour bitmap follows the format of srcHdc, the DC holding the source image.
            hbmAnd = CreateCompatibleBitmap(srcHdc, width, height)
            ' srcHdc
            If hbmAnd = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            hOldAnd = SelectObject(hdcAnd, hbmAnd)
            If hOldAnd = IntPtr.Zero OrElse hOldAnd = New IntPtr(-1) Then Throw New Win32Exception(Marshal.GetLastWin32Error())

            ' Fill XOR/AND bitmaps (VB6 NewIcon-like approach)
            Dim i As Integer, j As Integer
            ' Starting the mask white and the colour bitmap black means transparent pixels need
            ' only the mask write below, and their colour stays black so the screen shows through
            ' unchanged.
            PatBlt(hdcXor, 0, 0, width, height, &HFF0062UI)
            ' WHITENESS
            PatBlt(hdcAnd, 0, 0, width, height, &H42UI)
            ' BLACKNESS
            For i = 0 To height - 1
                For j = 0 To width - 1
                    ' Transparency is decided by exact COLORREF equality with colTransparent.
                    Dim tmpCol As Integer = GetPixel(srcHdc, j, i)
                    If tmpCol = colTransparent Then
                        SetPixel(hdcXor, j, i, RGB(255, 255, 255))
                        ' transparent area in XOR
                    Else
                        ' drawn area
                        If bInvert Then
                            ' Inversion sets each of the three low bytes to 255 minus its value,
                            ' e.g. &H102030 becomes &HEFDFCF.
                            Dim B As Integer = tmpCol And 255
                            Dim G As Integer = (tmpCol And 65280) >> 8
                            Dim R As Integer = (tmpCol And 16711680) >> 16
                            tmpCol = (255 - B) Or (255 - G) << 8 Or (255 - R) << 16
                        End If
                        ' Opaque pixels get a black mask pixel and their colour, inverted when
                        ' bInvert is set.
                        SetPixel(hdcXor, j, i, RGB(0, 0, 0))
                        ' XOR := BLACKNESS
                        SetPixel(hdcAnd, j, i, tmpCol)
                        ' AND := drawn pixel
                    End If
                Next j
            Next i

            ' Unselect
            SelectObject(hdcXor, hOldXor)
            ' Both bitmaps are deselected here so that GetDIBits can read them afterwards.
            SelectObject(hdcAnd, hOldAnd)

            ' Write 16bpp XOR + mono 1bpp AND to a temp .cur (VB6-like)
            Dim xor16() As Byte = Convert32bppTo16bpp565(GetBits32bpp(hbmAnd, width, height), width, height)
            ' The colour bitmap is read as 32-bit and reduced to 5-6-5, while the monochrome
            ' bitmap is read as padded 1-bit mask rows.
            Dim and1() As Byte = GetBits1bpp(hbmXor, width, height)
            ' A GUID-based file name gives each call its own temp file.
            tmpCurPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".cur")
            WriteCur16bpp565FromBits(tmpCurPath, width, height, xHot, yHot, xor16, and1)

            ' Create HCURSOR (VB6-like)
            Dim hCur As IntPtr = LoadImage(IntPtr.Zero, tmpCurPath, 2UI, 0, 0, &H10UI)
            ' LR_LOADFROMFILE
            If hCur = IntPtr.Zero Then Throw New Win32Exception(Marshal.GetLastWin32Error())
            ' The handle is returned before Finally deletes the temp file, since the cursor has
            ' already been loaded from it.
            Return hCur

        Finally
            ' Deletion failures are swallowed so that cleanup never replaces the result or an
            ' exception already in flight.
            If tmpCurPath IsNot Nothing Then
                Try
                    File.Delete(tmpCurPath)
                Catch
                End Try
            End If
            ' Release handles
            If hdcXor <> IntPtr.Zero Then DeleteDC(hdcXor)
            ' The DCs are deleted before the bitmaps they held, and the temp file is removed
            ' whether or not a cursor was created.
            If hdcAnd <> IntPtr.Zero Then DeleteDC(hdcAnd)
            If hbmXor <> IntPtr.Zero Then DeleteObject(hbmXor)
            If hbmAnd <> IntPtr.Zero Then DeleteObject(hbmAnd)
        End Try
    End Function
End Module
