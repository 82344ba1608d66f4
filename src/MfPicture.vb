Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
''' <summary>
''' Keeps a picture in two forms that must stay in step: b holds the bytes of its file, and p holds
''' the decoded Image. Instances live in MfPicCollection keyed by PictureName. The methods that
''' derive a changed picture build a separate instance and register it under a key that is still
''' free, leaving this one untouched.
''' </summary>
Friend Class MfPicture
    ''' <summary>
    ''' Methods that need the picture's data decode it from these bytes, not from p: SaveFile,
    ''' SaveObject, CutPicture, the colour operations and the slide export. Every loader refills b
    ''' together with p so the two describe the same picture.
    ''' </summary>
    Private b() As Byte 'ピクチャー本体
    ''' <summary>
    ''' Filled only by the LoadObject overloads, and only when PictureName ends in "[OLE]". It is
    ''' written after b by SaveObject and written out alone by OutOLEData. LoadFile clears it
    ''' because a file read from disk carries no such block.
    ''' </summary>
    Private b2() As Byte 'ピクチャー本体（OLE情報）
    ''' <summary>
    ''' Holds the decoded picture. GetWidth, GetHeight and Valid test it for Nothing, while
    ''' PictureRender, Copy and the IsBitmap and IsMetafile properties branch on its runtime type or
    ''' RawFormat.
    ''' </summary>
    Private p As Image 'ピクチャー表示用
    ''' <summary>
    ''' Set to True only after b has been filled from a file or stream. ToPNG checks it before
    ''' handing b to imgctl.
    ''' </summary>
    Private bHasPicture As Boolean 'ピクチャーは読み込み済み
    ''' <summary>
    ''' Follows the form "&lt;name&gt; &lt;byte count&gt;", for example "cat.png 2048". This string
    ''' is the MfPicCollection key, and HasOLEInfo and SaveObject test its last five characters for
    ''' "[OLE]".
    ''' </summary>
    Public PictureName As String
    Public Used As Boolean
    Public NameIndex As Integer
    ''' <summary>
    ''' GDI handles and device contexts are declared as 32-bit Integer throughout the class. Every
    ''' IntPtr obtained from .NET (GetHbitmap, GetHenhmetafile, a form Handle) is therefore narrowed
    ''' with ToInt32 before it is passed here.
    ''' </summary>
    Private Declare Function TransparentBlt Lib "msimg32" (ByVal hDC1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal h1 As Integer, ByVal hDC2 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal w2 As Integer, ByVal h2 As Integer, ByVal crTransparent As Integer) As Integer
    Private Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    Private Declare Function DeleteDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    Private Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObj As Integer) As Integer
    Private Declare Function BitBlt Lib "gdi32" (ByVal hDC1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal h1 As Integer, ByVal hDC2 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal rop As Integer) As Integer
    Private Declare Function GetObjectType Lib "gdi32" (ByVal hObj As Integer) As Integer
    Private Declare Function BitBltEx Lib "imgextn" (ByVal hDC1 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal W1 As Integer, ByVal h1 As Integer, ByVal hDC2 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal c As Integer) As Integer
    Private Declare Function SetViewportExtEx Lib "gdi32" (ByVal hdc As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal lpReturnSize As Integer) As Integer
    Private Declare Function SetViewportOrgEx Lib "gdi32" (ByVal hdc As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal lpReturnPoint As Integer) As Integer
    Private Declare Auto Function GetMetaFile Lib "gdi32" Alias "GetMetaFile" (ByVal lpFileName As String) As Integer
    Private Declare Auto Function CopyMetaFile Lib "gdi32" Alias "CopyMetaFile" (ByVal hmfSrc As Integer, ByVal lpszFileName As String) As Integer
    ''' <summary>
    ''' Passing 0 as the file name makes CopyMetaFile build an in-memory copy and return a new
    ''' handle. The caller owns that handle and must delete it or hand it on to the clipboard.
    ''' </summary>
    Private Declare Auto Function CopyMetaFileMem Lib "gdi32" Alias "CopyMetaFile" (ByVal hmfSrc As Integer, ByVal lpZero As Integer) As Integer
    Private Declare Auto Function CopyEnhMetaFile Lib "gdi32" Alias "CopyEnhMetaFile" (ByVal hmfSrc As Integer, ByVal lpszFileName As String) As Integer
    ''' <summary>
    ''' Used the same way as CopyMetaFileMem but for enhanced metafiles. PasteEMF and Copy rely on
    ''' it to get a handle independent of the source.
    ''' </summary>
    Private Declare Auto Function CopyEnhMetaFileMem Lib "gdi32" Alias "CopyEnhMetaFile" (ByVal hmfSrc As Integer, ByVal lpZero As Integer) As Integer
    Private Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    Private Declare Function SetBrushOrgEx Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal lpRet As Integer) As Integer
    ''' <summary>
    ''' lpRect is ByRef Integer so the caller can pass rect(0). That passes the address of a
    ''' four-element Integer array laid out as left, top, right, bottom.
    ''' </summary>
    Private Declare Function PlayEnhMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hemf As Integer, ByRef lpRect As Integer) As Integer
    Private Declare Function DeleteEnhMetaFile Lib "gdi32" (ByVal hemf As Integer) As Integer
    Private Declare Function DeleteMetaFile Lib "gdi32" (ByVal hmf As Integer) As Integer
    Private Declare Function PlayMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hMF As Integer) As Integer
    Private Declare Function SetMapMode Lib "gdi32" (ByVal hdc As Integer, ByVal nMapMode As Integer) As Integer
    Private Declare Function CopyMetaFileA Lib "gdi32" (ByVal hSrcMF As Integer, ByVal lpName As Integer) As Integer
    Private Declare Function CopyEnhMetaFileA Lib "gdi32" (ByVal hSrcEMF As Integer, ByVal lpName As Integer) As Integer
    ''' <summary>
    ''' The callbacks live in modScaleRec and modEnumMf. GrayMetaFile passes their AddressOf to walk
    ''' every record of a WMF or EMF handle.
    ''' </summary>
    Private Declare Function EnumMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hMF As Integer, ByVal lpCallBack As modScaleRec.EnumMetaFileProcDelegate, ByVal lpData As Integer) As Integer
    Private Declare Function EnumEnhMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hEMF As Integer, ByVal lpCallBack As modEnumMf.EnumEnhMetaFileProcDelegate, ByVal lpData As Integer, ByVal lpRect As Integer) As Integer

    Private Declare Function RestoreDC Lib "gdi32" (ByVal hdc As Integer, ByVal nSavedDC As Integer) As Integer
    Private Declare Function SaveDC Lib "gdi32" (ByVal hdc As Integer) As Integer


    ''' <summary>
    ''' These are the values GetObjectType returns. PictureRender compares the target DC with
    ''' OBJ_MEMDC and OBJ_ENHMETADC to choose between direct GDI drawing and reuse of a cached
    ''' bitmap. The metafile branch compares with OBJ_METAFILE and OBJ_ENHMETAFILE.
    ''' </summary>
    Private Const OBJ_PEN As Integer = 1
    Private Const OBJ_BRUSH As Integer = 2
    Private Const OBJ_DC As Integer = 3
    Private Const OBJ_METADC As Integer = 4
    Private Const OBJ_PAL As Integer = 5
    Private Const OBJ_FONT As Integer = 6
    Private Const OBJ_BITMAP As Integer = 7
    Private Const OBJ_REGION As Integer = 8
    Private Const OBJ_METAFILE As Integer = 9
    Private Const OBJ_MEMDC As Integer = 10
    Private Const OBJ_EXTPEN As Integer = 11
    Private Const OBJ_ENHMETADC As Integer = 12
    Private Const OBJ_ENHMETAFILE As Integer = 13

    ''' <summary>
    ''' The second overload copies raw bytes from a tagBGRA into an Integer. RandomDots uses it to
    ''' read the first three bytes of a pixel as one number it can compare in a Select Case.
    ''' </summary>
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Byte, ByRef lpSrc As Byte, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Integer, ByRef lpSrc As modImgExtn.tagBGRA, ByVal nBytes As Integer)
    Private Declare Function GetWinMetaFileBits Lib "gdi32" (ByVal hemf As Integer, ByVal nSize As Integer, ByVal lpZeroBuff As Integer, ByVal nMapMode As Integer, ByVal hdcRef As Integer) As Integer
    Private Declare Function GetWinMetaFileBits Lib "gdi32" (ByVal hemf As Integer, ByVal nSize As Integer, ByRef Buffer As Byte, ByVal nMapMode As Integer, ByVal hdcRef As Integer) As Integer
    Private Declare Function SetMetaFileBitsEx Lib "gdi32" (ByVal nSize As Integer, ByRef Buffer As Byte) As Integer
    ''' <summary>
    ''' Four 32-bit fields, 16 bytes in all, matching the 16-byte global block Copy allocates for
    ''' the clipboard. mm is the mapping mode, xExt and yExt are the extents, and hMF is the
    ''' metafile handle.
    ''' </summary>
    Private Structure METAFILEPICTTYPE
        Dim mm As Integer
        Dim xExt As Integer
        Dim yExt As Integer
        Dim hMF As Integer
    End Structure
    ''' <summary>
    ''' Copies the structure into the raw address returned by GlobalLock. nBytes must not exceed the
    ''' 16 bytes the block was allocated with.
    ''' </summary>
    Private Declare Sub RMMPtrFromMetafilePictType Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, ByRef mm As METAFILEPICTTYPE, ByVal nBytes As Integer)

    Private Declare Function SetWorldTransform Lib "gdi32" (ByVal hDC As Integer, ByRef xm As tagXForm) As Integer
    Private Declare Function SetGraphicsMode Lib "gdi32" (ByVal hDC As Integer, ByVal nMode As Integer) As Integer
    ''' <summary>
    ''' Has the same layout as the GDI XFORM. A point maps as x' = x*eM11 + y*eM21 + eDx and y' =
    ''' x*eM12 + y*eM22 + eDy.
    ''' </summary>
    Private Structure tagXForm
        Dim eM11 As Single
        Dim eM12 As Single
        Dim eM21 As Single
        Dim eM22 As Single
        Dim eDx As Single
        Dim eDy As Single
    End Structure
    ''' <summary>
    ''' Produces the transform that applies xmIn1 first and xmIn2 second. The quarter-turn cases in
    ''' PictureRender chain several of these in exactly that order.
    ''' </summary>
    Private Declare Function CombineTransform Lib "gdi32" (ByRef xmOut As tagXForm, ByRef xmIn1 As tagXForm, ByRef xmin2 As tagXForm) As Integer
    ''' <summary>
    ''' SetWorldTransform only takes effect once the DC's graphics mode has been switched to
    ''' GM_ADVANCED.
    ''' </summary>
    Private Const GM_ADVANCED As Integer = 2
    Private Const GM_COMPATIBLE As Integer = 1
    Private Const MM_ANISOTROPIC As Integer = 8
    Private Const STRETCH_ANDSCANS As Short = 1
    Private Const STRETCH_ORSCANS As Short = 2
    ''' <summary>
    ''' PictureRender selects halftone stretching on the offscreen DC before scaling an opaque
    ''' bitmap into it.
    ''' </summary>
    Private Const STRETCH_HALFTONE As Short = 4

    Public Declare Function TransparentAlphaEx Lib "imgextn" (ByVal DstDC As Integer, ByVal DstX As Integer, ByVal DstY As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal SrcDC As Integer, ByVal SrcX As Integer, ByVal SrcY As Integer, ByVal TransparentColor As Integer, ByVal Alpha As Integer) As Long

    ''' <summary>
    ''' Returns 0 rather than raising when no picture is decoded, so callers can probe an empty
    ''' instance safely. Otherwise it is p's height in pixels.
    ''' </summary>
    Public Function GetHeight() As Integer
        If p Is Nothing Then
            GetHeight = 0
        Else
            GetHeight = p.Height
        End If
    End Function

    Public Function GetWidth() As Integer
        If p Is Nothing Then
            GetWidth = 0
        Else
            GetWidth = p.Width
        End If
    End Function

    ''' <summary>
    ''' Decodes the file into an Image first, then reads the same file's bytes into b. The new
    ''' PictureName is GivenName, or else the file name without its folder, followed by a space and
    ''' the byte count. For example "C:\img\cat.png" of 2048 bytes becomes "cat.png 2048", and
    ''' GivenName "x.png" becomes "x.png 2048".
    ''' </summary>
    Public Sub LoadFile(ByVal f As String, Optional ByVal GivenName As String = "")
        On Error GoTo ErrorReturn

        Dim hFile As Short
        Dim sz As Integer
        ' Inside this method p refers to this local, not the field. The field is only set through
        ' Me.p, once every step has succeeded.
        Dim p As Image
        Dim i As Integer

        p = StdPictureCreator.LoadPicture(f)
        ' LoadPicture returning Nothing means the file could not be decoded. Control then jumps to
        ' the reset path before the bytes are read.
        If p Is Nothing Then GoTo ErrorReturn

        hFile = FreeFile()
        FileOpen(hFile, f, OpenMode.Binary, OpenAccess.Read)

        sz = LOF(hFile)
        ' ReDim with upper bound sz - 1 gives exactly sz elements, so FileGet fills b with the
        ' whole file. A zero-length file yields an empty array.
        ReDim b(sz - 1)
        FileGet(hFile, b)

        FileClose(hFile)
        bHasPicture = True
        b2 = Nothing

        ' Removes the folder part so the stored name holds only the file name.
        i = InStrRev(f, IO.Path.DirectorySeparatorChar)
        If i > 0 Then
            f = Mid(f, i + 1)
        End If

        ' Len of a non-empty string converts to True, so any GivenName overrides the file name.
        If Len(GivenName) Then
            PictureName = GivenName & " " & sz
        Else
            PictureName = f & " " & sz
        End If
        Me.p = p
        Exit Sub
ErrorReturn:
        p = Nothing
        b = Nothing
        b2 = Nothing
        bHasPicture = False
        PictureName = Nothing
    End Sub

    Public Sub CreateOLE(ByVal f As String, ByVal Mode As Integer)

    End Sub
    ''' <summary>
    ''' Writes b2 alone to MF_TEMPB and returns True, or False on any I/O error. The old file is
    ''' removed first because binary FileOpen does not truncate, so a longer earlier file would
    ''' leave trailing bytes after the new data.
    ''' </summary>
    Public Function OutOLEData() As Boolean
        On Error GoTo ErrorReturn

        Dim hFile As Short

        If Dir(MF_TEMPB) <> vbNullString Then Kill(MF_TEMPB)
        hFile = FreeFile()
        FileOpen(hFile, MF_TEMPB, OpenMode.Binary)

        FilePut(hFile, b2)

        FileClose(hFile)
        Return True
ErrorReturn:
        Return False
    End Function

    ''' <summary>
    ''' f only names the result and selects the clipboard format. When f contains ".EMF" in any
    ''' case, the enhanced metafile is taken from the clipboard. Otherwise SaveClipboardWMF produces
    ''' a file. Returns "" on success and Err.Description after a failure.
    ''' </summary>
    Public Function PasteEMF(ByVal f As String) As String
        On Error GoTo ErrorReturn

        Cursor.Current = Cursors.WaitCursor
        Dim s As String
        Dim hMF As Integer
        Dim hFile As Short
        Dim sz As Integer
        Dim hEMF As Integer
        Dim h As IntPtr

        s = ""
        If InStr(UCase(f), ".EMF") > 0 Then
            p = My.Computer.Clipboard.GetImage
            h = frmMain.Handle
            ' OpenClipboard needs a window handle, so the main form's handle is used. The
            ' clipboard is closed straight after the handle is fetched.
            OpenClipboard(h.ToInt32)
            hEMF = GetClipboardData(CF_ENHMETAFILE)
            CloseClipboard()
            ' A zero handle means the clipboard holds no enhanced metafile, so the picture is
            ' cleared through the error path.
            If hEMF = 0 Then GoTo ErrorReturn

            If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
            ' CopyEnhMetaFile with a file name writes the metafile to MF_TEMPD and returns a
            ' second handle. That handle is deleted at once because only the file's bytes are
            ' needed for b.
            DeleteEnhMetaFile(CopyEnhMetaFile(hEMF, MF_TEMPD))

            hFile = FreeFile()
            FileOpen(hFile, MF_TEMPD, OpenMode.Binary, OpenAccess.Read)

            sz = LOF(hFile)
            ReDim b(sz - 1)
            FileGet(hFile, b)

            FileClose(hFile)

            System.IO.File.Delete(MF_TEMPD)

            ' A private in-memory copy is made for display. Passing True to the Metafile
            ' constructor makes the Metafile delete that handle when it is disposed.
            hMF = CopyEnhMetaFileMem(hEMF, 0&)

            Me.p = New System.Drawing.Imaging.Metafile(CType(hMF, System.IntPtr), True)
            bHasPicture = True
            ' For example, f "clip.emf" with a 5120-byte file gives "clip.emf 5120".
            PictureName = f & " " & sz
            Cursor.Current = Cursors.Default
            Return s
        End If
        'フォーマット不明
        If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
        ' A return of 0 from SaveClipboardWMF is treated as success, after which MF_TEMPD holds
        ' the file to read back.
        If (StdPictureCreator.SaveClipboardWMF(MF_TEMPD) = 0) Then

            hFile = FreeFile()
            FileOpen(hFile, MF_TEMPD, OpenMode.Binary, OpenAccess.Read)
            sz = LOF(hFile)
            ReDim b(sz - 1)
            FileGet(hFile, b)
            FileClose(hFile)

            ' The MemoryStream is left open because a GDI+ image created from a stream needs that
            ' stream for the image's lifetime.
            Dim fst As New MemoryStream(b)
            p = System.Drawing.Image.FromStream(fst)
            System.IO.File.Delete(MF_TEMPD)
            bHasPicture = True
            PictureName = f & " " & sz
            Cursor.Current = Cursors.Default
            Return s
        End If

ErrorReturn:
        p = Nothing
        b = Nothing
        bHasPicture = False
        PictureName = ""
        ' Setting the function name assigns the return value, here the message of the error that
        ' caused the jump.
        PasteEMF = Err.Description
        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' Replaces the picture with the clipboard image, encoded by StdPictureCreator.SavePicture into
    ''' MF_TEMPD and read back into b. Returns "" on success. On failure it returns the error text,
    ''' or Nothing when failure was detected without a runtime error.
    ''' </summary>
    Public Function PasteBMP(ByVal f As String) As String
        On Error GoTo ErrorReturn

        Cursor.Current = Cursors.WaitCursor
        Dim s As String
        Dim hFile As Short
        Dim sz As Integer
        Dim i As Integer

        s = ""

        ' The previous image is disposed before the clipboard image replaces it, so its GDI+
        ' resources are freed.
        If Not p Is Nothing Then p.Dispose()
        p = My.Computer.Clipboard.GetImage

        i = StdPictureCreator.SavePicture(p, f, MF_TEMPD)
        ' A zero result from SavePicture counts as failure. Because no runtime error was raised,
        ' Err.Number stays 0 and the check at the end leaves the return value unset.
        If i = 0 Then GoTo ErrorReturn

        hFile = FreeFile()
        FileOpen(hFile, MF_TEMPD, OpenMode.Binary, OpenAccess.Read)

        sz = LOF(hFile)
        ReDim b(sz - 1)
        FileGet(hFile, b)

        FileClose(hFile)
        bHasPicture = True

        Kill(MF_TEMPD)
        PictureName = f & " " & sz
        Cursor.Current = Cursors.Default
        Return s

ErrorReturn:
        If Not p Is Nothing Then p.Dispose()
        p = Nothing
        b = Nothing
        bHasPicture = False
        PictureName = Nothing
        If Err.Number <> 0 Then
            PasteBMP = Err.Description
        End If
        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' Image.FromHbitmap builds a GDI+ copy, so hBitmap stays owned by the caller. SavePicture then
    ''' writes that copy to MF_TEMPD, and the file is read back into b and deleted.
    ''' </summary>
    Public Sub CreateFromBitmap(ByVal hBitmap As Integer, ByVal f As String)
        On Error GoTo ErrorReturn
        Dim hFile As Short
        Dim sz As Integer
        Dim i As Integer

        p = Image.FromHbitmap(CType(hBitmap, IntPtr))
        i = StdPictureCreator.SavePicture(p, f, MF_TEMPD)

        hFile = FreeFile()
        FileOpen(hFile, MF_TEMPD, OpenMode.Binary, OpenAccess.Read)

        sz = LOF(hFile)
        ReDim b(sz - 1)
        FileGet(hFile, b)

        FileClose(hFile)
        bHasPicture = True

        Kill(MF_TEMPD)
        PictureName = f & " " & sz
        Exit Sub
ErrorReturn:
        p = Nothing
        b = Nothing
        bHasPicture = False
        PictureName = Nothing
    End Sub
    ''' <summary>
    ''' Does the same as CreateFromBitmap, except p becomes the caller's Image object itself. Later
    ''' changes to that object are therefore seen here too.
    ''' </summary>
    Public Sub CreateUsingBitmap(ByVal SourcePic As Image, ByVal f As String)

        On Error GoTo ErrorReturn
        Dim hFile As Short
        Dim sz As Integer
        Dim i As Integer

        p = SourcePic
        i = StdPictureCreator.SavePicture(p, f, MF_TEMPD)

        hFile = FreeFile()
        FileOpen(hFile, MF_TEMPD, OpenMode.Binary, OpenAccess.Read)

        sz = LOF(hFile)
        ReDim b(sz - 1)
        FileGet(hFile, b)

        FileClose(hFile)
        bHasPicture = True

        Kill(MF_TEMPD)
        PictureName = f & " " & sz
        Exit Sub
ErrorReturn:
        p = Nothing
        b = Nothing
        bHasPicture = False
        PictureName = Nothing
    End Sub

    ''' <summary>
    ''' Saves the given bitmap as a temporary file and registers it as a new instance, returning the
    ''' new name or "" when no free name is found. For SourceName "cat.jpg 1000" the stem is "cat".
    ''' If "cat.png 800" is taken, the stems "cat001", "cat002" and so on are tried, up to "cat999".
    ''' </summary>
    Public Function ReplaceWith(ByVal p As System.Drawing.Bitmap, ByVal SourceName As String) As String

        'Picture定型型をpngに変換し新しいオブジェクトを作る

        Dim i As Integer
        Dim nf As MfPicture
        Dim h As String
        Dim szn As String

        ' Cuts at the last dot, so any extension and the trailing size count are dropped together.
        ' With no dot the whole SourceName becomes the stem.
        i = InStrRev(SourceName, ".")
        If i = 0 Then
            h = SourceName
        Else
            h = Left(SourceName, i - 1)
        End If

        If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)

        i = StdPictureCreator.SavePicture(p, MF_TEMPD, "")
        ' The new file's size is part of the key, so it is measured before the free-name search.
        Dim sz As Integer = FileLen(MF_TEMPD)

        i = 1
        szn = h
        Do
            If MfPicCollection.Contains(szn & ".png " & sz) Then
                szn = h & Right("000" & i, 3)
                i = i + 1
                ' After "cat999" has also been found taken, i passes 999 and the search gives up
                ' with "". MF_TEMPD is then left in place.
                If i > 999 Then Return ("")

            Else
                Exit Do
            End If
        Loop

        nf = New MfPicture
        ' LoadFile appends the byte count, so the final name is, for example, "cat001.png 800".
        ' This matches the key checked in the loop.
        nf.LoadFile(MF_TEMPD, szn & ".png")

        System.IO.File.Delete(MF_TEMPD)
        MfPicCollection.Add(nf, nf.PictureName)

        Return nf.PictureName

    End Function


    ''' <summary>
    ''' Works like the Bitmap overload, but the PNG is written by imgctl.DIBtoPNG and hDib is freed
    ''' here. Callers hand over ownership and must not use or delete the handle afterwards.
    ''' </summary>
    Public Function ReplaceWith(ByVal hDib As Integer, ByVal SourceName As String) As String

        'hDib形式画像をpngに変換し新しいオブジェクトを作る

        Dim i As Integer
        Dim nf As MfPicture
        Dim h As String
        Dim szn As String

        i = InStrRev(SourceName, ".")
        If i = 0 Then
            h = SourceName
        Else
            h = Left(SourceName, i - 1)
        End If

        If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)

        imgctl.DIBtoPNG(MF_TEMPD, hDib, 0)
        imgctl.DeleteDIB(hDib)
        Dim sz As Integer = FileLen(MF_TEMPD)

        i = 1
        szn = h
        Do
            If MfPicCollection.Contains(szn & ".png " & sz) Then
                szn = h & Right("000" & i, 3)
                i = i + 1
                If i > 999 Then Return ("")

            Else
                Exit Do
            End If
        Loop

        nf = New MfPicture
        nf.LoadFile(MF_TEMPD, szn & ".png")

        System.IO.File.Delete(MF_TEMPD)
        MfPicCollection.Add(nf, nf.PictureName)

        Return nf.PictureName

    End Function

    ''' <summary>
    ''' Builds a copy of the whole DIB with CutDIB given a negated height, which the callers use for
    ''' an up-down flip. The original is freed and the ByRef handle is replaced by the copy.
    ''' </summary>
    Private Sub UpDownDib(ByRef hDib As Integer)
        Dim h As Integer
        Dim bi As imgctl.BITMAPINFOHEADER

        imgctl.HeadDIB(hDib, bi)
        h = imgctl.CutDIB(hDib, 0, 0, bi.biWidth, -bi.biHeight)
        imgctl.DeleteDIB(hDib)
        hDib = h
    End Sub
    ''' <summary>
    ''' Same as UpDownDib, but the width is negated; the caller uses this for pDir bit 1.
    ''' </summary>
    Private Sub LeftRightDib(ByRef hDib As Integer)
        Dim h As Integer
        Dim bi As imgctl.BITMAPINFOHEADER

        imgctl.HeadDIB(hDib, bi)
        h = imgctl.CutDIB(hDib, 0, 0, -bi.biWidth, bi.biHeight)
        imgctl.DeleteDIB(hDib)
        hDib = h
    End Sub

    ''' <summary>
    ''' Writes the picture to f. When imgctl can decode b, the file is re-encoded according to f's
    ''' extension, optionally with the rotation and flips in pDir applied. In every other case, or
    ''' when the encoder returns False, b is written unchanged. Errors under Resume Next end in a
    ''' False result.
    ''' </summary>
    Public Function SaveFile(ByVal f As String, Optional ByVal pDir As Integer = 0) As Boolean
        On Error Resume Next
        Dim hFile As Short

        'ピクチャファイルを上書きする

        If System.IO.File.Exists(f) Then System.IO.File.Delete(f)
        Dim hDib As Integer
        If pubUseImgCtl Then
            hDib = imgctl.MtoDIB(b(0), UBound(b) + 1)
            If hDib Then

                Dim r As Single

                ' pDir packs the display transform: bits 4 to 7 hold the number of quarter turns,
                ' bit 0 the up-down flip and bit 1 the left-right flip. For example, pDir 17 gives
                ' (17 And 240) \ 16 = 1, a 90 degree turn, plus an up-down flip.
                If pDir <> 0 Then
                    ' The result is the index of the chosen button. 0 saves the transformed
                    ' picture, 1 saves the original, and anything else cancels.
                    Select Case ChooseBoxEx("ピクチャーの保存", _
                                            "ピクチャーは反転／回転されています。", _
                                            "反転／回転したピクチャーを保存する(&S)*", _
                                            "反転／回転する前のピクチャーを保存する(&O)", _
                                            "キャンセル#")
                        Case 0
                            Select Case (pDir And 240) \ 16
                                Case 1
                                    imgctl.TurnDIB(hDib, 90)
                                Case 2
                                    imgctl.TurnDIB(hDib, 180)
                                Case 3
                                    imgctl.TurnDIB(hDib, 270)
                            End Select
                            If (pDir And 1) Then UpDownDib(hDib)
                            If (pDir And 2) Then LeftRightDib(hDib)
                        Case 1
                        Case Else
                            imgctl.DeleteDIB(hDib)
                            ' After a cancel the DIB is freed and the function leaves with
                            ' SaveFile still False.
                            Exit Function
                    End Select
                End If
                ' Upper-casing first makes the Like patterns match extensions in any case.
                Dim uf As String = UCase(f)
                If uf Like "*.BMP" Then
                    SaveFile = imgctl.DIBtoBMP(f, hDib)

                ElseIf uf Like "*.PNG" Then
                    SaveFile = imgctl.DIBtoPNG(f, hDib, 0)

                ElseIf uf Like "*.GIF" Then
                    SaveFile = imgctl.DIBtoGIF(f, hDib, 0)

                ElseIf uf Like "*.JPG" Or uf Like "*.JPEG" Then
                    Dim iMsg As String = "出力するJPGファイルの精度を<BR>1（低品位・ファイルサイズ小）～100（高品位・ファイルサイズ大）で入力してください。"
                    Dim iTitle As String = ""
                    Dim iDefaultResponse As String = "100"
                    Dim iXPos As String = ""
                    Dim iYPos As String = ""
                    Dim s As String = GInputBox(Nothing, iMsg, iTitle, iDefaultResponse, iXPos, iYPos, False)
                    ' The typed value goes through Narrow and Eval, then is clamped to 1 to 100.
                    ' For example "0" becomes 1, "150" becomes 100 and "80" stays 80.
                    r = Eval(Narrow(s)).Real
                    If r <= 0 Then r = 1
                    If r > 100 Then r = 100
                    SaveFile = imgctl.DIBtoJPG(f, hDib, r, 0)
                End If
                imgctl.DeleteDIB(hDib)
            End If
        End If

        ' No encoder ran, or the one that ran reported failure. The raw bytes are then written, so
        ' an extension such as ".tif" receives the original file data as it is.
        If SaveFile = False Then
            hFile = FreeFile()
            FileOpen(hFile, f, OpenMode.Binary)
            FilePut(hFile, b)
            FileClose(hFile)
        End If
        ' With Resume Next active, any error raised above only shows up here. It turns the result
        ' into False.
        If Err.Number Then GoTo ErrorReturn
        SaveFile = True
        Exit Function
ErrorReturn:
        SaveFile = False
    End Function

    ''' <summary>
    ''' Appends one record to an open binary file. The record holds the Int32 upper bound of the
    ''' name's UTF-16 bytes and those bytes, the Int32 upper bound of b and the bytes of b, and for
    ''' "[OLE]" names the upper bound and bytes of b2. Storing upper bounds rather than counts lets
    ''' LoadObject restore each length with ReDim x(n).
    ''' </summary>
    Public Sub SaveObject(ByVal nf As Integer)

        Dim Idx As Integer
        Dim cb() As Byte
        ' When there is no body, only a message is shown and nothing is written, so the record is
        ' left out of the file entirely.
        If b Is Nothing Then
            GMsgBox(PictureName & "<BR>このオブジェクトには実体がありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        If Right(PictureName, 5) = "[OLE]" AndAlso b2 Is Nothing Then
            GMsgBox(PictureName & "<BR>このオブジェクトには実体がありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)

            Exit Sub
        End If
        ' For example, "a.png 10" is 8 characters, which gives 16 bytes, so 15 is stored.
        cb = System.Text.Encoding.Unicode.GetBytes(PictureName)
        Idx = UBound(cb)
        FilePut(nf, Idx)
        FilePut(nf, cb)

        'ファイルサイズ
        Idx = UBound(b)
        FilePut(nf, Idx)
        'ファイル本体
        FilePut(nf, b)
        If Right(PictureName, 5) = "[OLE]" Then
            Idx = UBound(b2)
            FilePut(nf, Idx)
            FilePut(nf, b2)
        End If
    End Sub
    ''' <summary>
    ''' Writes the same record as the file-number overload. BinaryWriter.Write(Integer) emits 4
    ''' little-endian bytes, as FilePut does for an Integer in binary mode, so both produce the same
    ''' layout.
    ''' </summary>
    Public Sub SaveObject(ByVal nf As System.IO.BinaryWriter)

        Dim Idx As Integer
        Dim cb() As Byte
        If b Is Nothing Then
            GMsgBox(PictureName & "<BR>このオブジェクトには実体がありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        If Right(PictureName, 5) = "[OLE]" AndAlso b2 Is Nothing Then
            GMsgBox(PictureName & "<BR>このオブジェクトには実体がありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)

            Exit Sub
        End If
        cb = System.Text.Encoding.Unicode.GetBytes(PictureName)
        Idx = UBound(cb)
        nf.Write(Idx)
        nf.Write(cb)

        'ファイルサイズ
        Idx = UBound(b)
        nf.Write(Idx)
        'ファイル本体
        nf.Write(b)
        If Right(PictureName, 5) = "[OLE]" Then
            Idx = UBound(b2)
            nf.Write(Idx)
            nf.Write(b2)
        End If
    End Sub
    ''' <summary>
    ''' Looks only at the name's suffix. It reports True even when b2 has not been loaded.
    ''' </summary>
    Public Function HasOLEInfo() As Boolean
        Return (Right(PictureName, 5) = "[OLE]")
    End Function
    ''' <summary>
    ''' Reads one record written by SaveObject from the current position of an already open file. It
    ''' returns True only when the name and body have been read and the body decoded; corruption or
    ''' an early end of file leaves the result False. The body is decoded by writing it to MF_TEMPB,
    ''' because LoadPicture takes a path.
    ''' </summary>
    Public Function LoadObject(ByVal nf As Integer) As Boolean
        Dim la As Integer
        Dim hFile As Short
        Dim cb() As Byte
        Dim NameLen As Integer
        If Not EOF(nf) Then
            FileGet(nf, NameLen)
            If Not EOF(nf) Then
                ' The stored value is an upper bound, so 1 to 32000 allows names of 2 to 32001
                ' bytes. Anything else is reported as a damaged file.
                If NameLen <= 0 Or NameLen > 32000 Then
                    GMsgBox(pubPreviewMfd & "mfdファイルが壊れています。", vbExclamation, "", Nothing, 0)
                    LoadObject = False
                    Exit Function
                End If
                ' ReDim with the stored upper bound yields NameLen + 1 bytes, exactly what
                ' SaveObject wrote.
                ReDim cb(NameLen)
                FileGet(nf, cb)
                PictureName = System.Text.Encoding.Unicode.GetString(cb)
                If Not EOF(nf) Then
                    FileGet(nf, la)
                    If Not EOF(nf) Then
                        ' Seek returns the 1-based position of the next byte, so LOF - Seek is the
                        ' number of bytes left minus one. For example, with LOF 100 and Seek 91,
                        ' 10 bytes remain, la may be at most 9, and ReDim b(9) reads all 10.
                        If la <= 0 Or la > LOF(nf) - Seek(nf) Then
                            GMsgBox(pubPreviewMfd & "mfdファイルが壊れています。", vbExclamation, "", Nothing, 0)
                            LoadObject = False
                            Exit Function
                        End If

                        ReDim b(la)
                        FileGet(nf, b)

                        ' The delete is repeated, with exceptions swallowed, until File.Exists
                        ' reports the file gone. The loop does not end while the delete keeps
                        ' failing.
                        Do Until Not System.IO.File.Exists(MF_TEMPB)
                            Try
                                System.IO.File.Delete(MF_TEMPB)
                            Catch ex As Exception

                            End Try

                        Loop

                        hFile = FreeFile()
                        FileOpen(hFile, MF_TEMPB, OpenMode.Binary)
                        FilePut(hFile, b)
                        FileClose(hFile)

                        ' The second delete loop relies on LoadPicture having released MF_TEMPB
                        ' once it returns.
                        p = StdPictureCreator.LoadPicture(MF_TEMPB)
                        Do Until Not System.IO.File.Exists(MF_TEMPB)
                            Try
                                System.IO.File.Delete(MF_TEMPB)
                            Catch ex As Exception

                            End Try

                        Loop

                        ' Here the OLE length may be 0, which gives a one-byte b2. The return
                        ' value stays False when this block is cut short, even though b and the
                        ' name are already set.
                        If Right(PictureName, 5) = "[OLE]" Then
                            FileGet(nf, la)
                            If EOF(nf) Then Exit Function
                            If la < 0 Or la > LOF(nf) - Seek(nf) Then Exit Function
                            ReDim b2(la)
                            FileGet(nf, b2)
                        End If
                        bHasPicture = True
                        LoadObject = True

                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads a body from fmfd starting at nSeek, which must point at the body's length field, since
    ''' the name is supplied as sGivenName. The file is opened and closed here, on both the success
    ''' and error paths. The length checks match the other overload.
    ''' </summary>
    Public Function LoadObject(ByVal fmfd As String, ByVal nSeek As Integer, ByVal sGivenName As String) As Boolean
        Dim hFile As Short
        Dim i As Integer

        hFile = FreeFile()
        FileOpen(hFile, fmfd, OpenMode.Binary, OpenAccess.Read)
        Seek(hFile, nSeek)

        If EOF(hFile) Then GoTo ErrorReturn
        FileGet(hFile, i)
        If EOF(hFile) Then GoTo ErrorReturn
        ' The same remaining-bytes rule applies as in the first overload: the stored upper bound
        ' must not exceed LOF - Seek.
        If i <= 0 Or i > LOF(hFile) - Seek(hFile) Then GoTo ErrorReturn

        ReDim b(i)
        FileGet(hFile, b)

        If System.IO.File.Exists(MF_TEMPB) Then System.IO.File.Delete(MF_TEMPB)
        Dim oFile As Short
        oFile = FreeFile()
        FileOpen(oFile, MF_TEMPB, OpenMode.Binary)
        FilePut(oFile, b)
        FileClose(oFile)

        p = StdPictureCreator.LoadPicture(MF_TEMPB)
        System.IO.File.Delete(MF_TEMPB)
        PictureName = sGivenName

        If Right(PictureName, 5) = "[OLE]" Then
            FileGet(hFile, i)
            If EOF(hFile) Then GoTo ErrorReturn
            If i < 0 Or i > LOF(hFile) - Seek(hFile) Then GoTo ErrorReturn
            ReDim b2(i)
            FileGet(hFile, b2)
        End If

        FileClose(hFile)
        bHasPicture = True
        LoadObject = True
        Exit Function
ErrorReturn:
        FileClose(hFile)
        LoadObject = False
    End Function

    Private Function CreateXForm(ByVal eM11 As Single, ByVal eM12 As Single, ByVal eM21 As Single, ByVal eM22 As Single, ByVal eDx As Single, ByVal eDy As Single) As tagXForm
        CreateXForm.eM11 = eM11
        CreateXForm.eM12 = eM12
        CreateXForm.eM21 = eM21
        CreateXForm.eM22 = eM22
        CreateXForm.eDx = eDx
        CreateXForm.eDy = eDy
    End Function

    ''' <summary>
    ''' Draws p into the device context phdc inside (X1,Y1)-(X2,Y2), scaled by sc. The frame is
    ''' first adjusted for a fixed percentage size or a kept aspect ratio. Bitmaps are then rotated
    ''' or flipped and blitted, and metafiles are played under a world transform. hBitmap works as
    ''' an in-out cache: drawing to a memory DC with bUseBitmap returns the painted area in it, and
    ''' any other target reuses it.
    ''' </summary>
    Public Sub PictureRender(ByVal phdc As Integer, ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal sc As Single, ByVal bKeepRatio As Boolean, ByVal nAlign As Integer, ByVal pDir As Integer, ByVal nSizeMode As Integer, ByVal kSizePercent As Single, ByVal bUseTransparent As Boolean, ByVal TransparentColor As Integer, ByVal AlphaInverse As Integer, ByRef hBitmap As Integer, ByVal bUseBitmap As Boolean)
        On Error Resume Next
        Dim nXCenter As Integer
        Dim nYCenter As Integer
        Dim x1new As Integer
        Dim y1new As Integer
        Dim x2new As Integer
        Dim y2new As Integer
        Dim nWidth As Integer
        Dim nHeight As Integer
        Dim rect(3) As Integer
        Dim bm As tagBITMAP
        Dim hdcimg As Integer
        Dim n As Integer
        Dim m As Integer
        Dim i As Integer
        Dim f As Boolean
        Dim kx As Integer
        Dim ky As Integer

        ' The ones digit of nSizeMode anchors horizontally (0 centre, 1 keep X1, 2 keep X2), and
        ' the tens digit anchors vertically in the same way. A zero percentage is treated as 100
        ' with mode 111. For example, p 200x100 at 50% gives kx 100 and ky 50, and ones digit 0
        ' with X1 0, X2 300 gives X1 100, X2 200.
        If nSizeMode Then
            If kSizePercent = 0 Then
                kSizePercent = 100
                nSizeMode = 111
            End If
            kx = p.Width * kSizePercent * 0.01
            ky = p.Height * kSizePercent * 0.01
            If pubUseImgCtl Then
                ' f is True when the number of quarter turns is odd (90 or 270 degrees). The
                ' picture then lies on its side, so width and height swap roles. For example, pDir
                ' 48 gives 3, which is odd.
                f = ((pDir And 240) \ 16) And 1
            End If
            If f Then
                Select Case nSizeMode Mod 10
                    Case 0
                        nXCenter = (X1 + X2) * 0.5
                        X1 = nXCenter - ky * 0.5
                        X2 = X1 + ky
                    Case 1
                        X2 = X1 + ky
                    Case 2
                        X1 = X2 - ky
                End Select

                Select Case (nSizeMode Mod 100) \ 10
                    Case 0
                        nYCenter = (Y1 + Y2) * 0.5
                        Y1 = nYCenter - kx * 0.5
                        Y2 = Y1 + kx
                    Case 1
                        Y2 = Y1 + kx
                    Case 2
                        Y1 = Y2 - kx

                End Select
            Else
                Select Case nSizeMode Mod 10
                    Case 0
                        nXCenter = (X1 + X2) * 0.5
                        X1 = nXCenter - kx * 0.5
                        X2 = X1 + kx
                    Case 1
                        X2 = X1 + kx
                    Case 2
                        X1 = X2 - kx
                End Select

                Select Case (nSizeMode Mod 100) \ 10
                    Case 0
                        nYCenter = (Y1 + Y2) * 0.5
                        Y1 = nYCenter - ky * 0.5
                        Y2 = Y1 + ky
                    Case 1
                        Y2 = Y1 + ky
                    Case 2
                        Y1 = Y2 - ky

                End Select
            End If
        ElseIf bKeepRatio Then
            If pubUseImgCtl Then
                f = ((pDir And 240) \ 16) And 1
            End If
            If f Then
                Select Case nAlign
                    Case 0
                        nYCenter = (Y1 + Y2) / 2
                        Y1 = nYCenter - Math.Abs(X2 - X1) * p.Width / p.Height / 2
                        Y2 = nYCenter + Math.Abs(X2 - X1) * p.Width / p.Height / 2
                    Case 1
                        Y2 = Y1 + Math.Abs(X2 - X1) * p.Width / p.Height
                    Case 2
                        Y1 = Y2 - Math.Abs(X2 - X1) * p.Width / p.Height
                End Select
            Else
                Select Case nAlign
                    Case 0
                        nYCenter = (Y1 + Y2) / 2
                        Y1 = nYCenter - Math.Abs(X2 - X1) * p.Height / p.Width / 2
                        Y2 = nYCenter + Math.Abs(X2 - X1) * p.Height / p.Width / 2
                    Case 1
                        Y2 = Y1 + Math.Abs(X2 - X1) * p.Height / p.Width
                    Case 2
                        Y1 = Y2 - Math.Abs(X2 - X1) * p.Height / p.Width
                End Select

            End If
        End If


        ' Multiplying by sc and assigning to Integer rounds half to even. For example, sc 2 and X1
        ' 10.25 give 20.5, which rounds to 20.
        x1new = sc * X1
        y1new = sc * Y1
        x2new = sc * X2
        y2new = sc * Y2
        nWidth = x2new - x1new
        nHeight = y2new - y1new

        ' The object type of the target DC decides between direct GDI compositing, playing the
        ' metafile, and reusing the cached hBitmap.
        Dim t As Integer = GetObjectType(phdc)
        If TypeOf p Is System.Drawing.Bitmap Then
            ' A copy is rotated so that RotateFlip never changes the stored picture p.
            Dim pOrg As Image = New Bitmap(p)
            If pOrg Is Nothing Then Exit Sub

            ' Covers the combinations of 0 to 3 quarter turns (16, 32, 48) with flip bits 1 and 2.
            ' Equivalent combinations share one RotateFlipType. For example, 35 is a 180 degree
            ' turn plus both flips, which is no change at all. A pDir of 0 or a value missing from
            ' this list leaves the copy as it is.
            Select Case pDir
                Case 1
                    pOrg.RotateFlip(RotateFlipType.RotateNoneFlipY)
                Case 2
                    pOrg.RotateFlip(RotateFlipType.RotateNoneFlipX)
                Case 3
                    pOrg.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 16
                    pOrg.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 17
                    pOrg.RotateFlip(RotateFlipType.Rotate90FlipY)
                Case 18
                    pOrg.RotateFlip(RotateFlipType.Rotate90FlipX)
                Case 19
                    pOrg.RotateFlip(RotateFlipType.Rotate270FlipNone)
                Case 32
                    pOrg.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 33
                    pOrg.RotateFlip(RotateFlipType.RotateNoneFlipX)
                Case 34
                    pOrg.RotateFlip(RotateFlipType.RotateNoneFlipY)
                Case 35
                    pOrg.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                Case 48
                    pOrg.RotateFlip(RotateFlipType.Rotate270FlipNone)
                Case 49
                    pOrg.RotateFlip(RotateFlipType.Rotate90FlipX)
                Case 50
                    pOrg.RotateFlip(RotateFlipType.Rotate90FlipY)
                Case 51
                    pOrg.RotateFlip(RotateFlipType.Rotate90FlipNone)
            End Select

            Dim pw As Integer = pOrg.Width
            Dim ph As Integer = pOrg.Height



            ' The colour-keyed path composites directly only on a memory or enhanced-metafile DC,
            ' and only when neither outPPT nor pubPrintAdobe is set. Otherwise it falls back to
            ' the cached hBitmap.
            If bUseTransparent Then
                If ((t = OBJ_MEMDC) Or t = OBJ_ENHMETADC) And (outPPT = 0) And pubPrintAdobe = 0 Then
                    ' Any earlier cached bitmap is freed before a new one may be produced below.
                    If hBitmap <> 0 Then
                        DeleteObject(hBitmap)
                        hBitmap = 0
                    End If
                    hdcimg = CreateCompatibleDC(phdc)
                    ' m is a 24-bit offscreen bitmap of the target size. The picture is stretched
                    ' into it through StretchBltEx with the transparent colour, and m is then
                    ' composited onto phdc.
                    m = StdPictureCreator.CreateBitmap24(nWidth, nHeight)

                    i = SelectObject(hdcimg, m)

                    Dim hdctmp As Integer = CreateCompatibleDC(phdc)
                    ' GetHbitmap creates a GDI bitmap owned by this code. It is deselected and
                    ' deleted right after the stretch.
                    Dim hOrgBit As Integer = CType(pOrg, System.Drawing.Bitmap).GetHbitmap.ToInt32
                    Dim hprv As Integer = SelectObject(hdctmp, hOrgBit)

                    StretchBltEx(hdcimg, 0, 0, nWidth, nHeight, hdctmp, 0, 0, pw, ph, TransparentColor)
                    SelectObject(hdctmp, hprv)
                    DeleteObject(hOrgBit)
                    DeleteDC(hdctmp)

                    ' AlphaInverse 0 gives a plain colour-keyed blit. Values 1 to 255 give a
                    ' constant alpha of 255 - AlphaInverse, placed in the third byte by
                    ' multiplying by 65536. For example, 64 gives 191 * 65536. Larger values are
                    ' passed unchanged to TransparentAlphaEx.
                    If AlphaInverse = 0 Then
                        n = TransparentBlt(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, nWidth, nHeight, TransparentColor)
                    ElseIf AlphaInverse <= 255 Then
                        TransparentAlpha(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, TransparentColor, 65536 * (255 - AlphaInverse))
                    Else
                        n = TransparentAlphaEx(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, TransparentColor, AlphaInverse)
                    End If

                    ' For a memory DC with bUseBitmap, the composited area is copied back from
                    ' phdc into m. m is returned through hBitmap, and the caller then owns it.
                    If bUseBitmap And t = OBJ_MEMDC Then
                        n = BitBlt(hdcimg, 0, 0, nWidth, nHeight, phdc, x1new, y1new, vbSrcCopy)
                        SelectObject(hdcimg, i)
                        DeleteDC(hdcimg)
                        hBitmap = m
                    Else
                        SelectObject(hdcimg, i)
                        DeleteDC(hdcimg)

                        DeleteObject(m)
                    End If

                ElseIf hBitmap <> 0 Then

                    ' With outPPT set, the picture goes to the slide instead. With AlphaInverse 0
                    ' it is the rotated original with its transparency colour; otherwise it is the
                    ' cached composite. In both cases hBitmap is reset to 0.
                    If outPPT Then
                        If AlphaInverse = 0 Then
                            DeleteObject(hBitmap)
                            SavePPTPicture(CType(pOrg.Clone, System.Drawing.Image), x1new, y1new, nWidth, nHeight, bUseTransparent, TransparentColor)
                        Else
                            SavePPTPicture(StdPictureCreator.CreateBitmapPicture(hBitmap), x1new, y1new, nWidth, nHeight, False, 0)
                        End If
                        hBitmap = 0
                    Else

                        ' Passing bm.bmType ByRef hands GetObjectA the address of the first field,
                        ' so the whole 24-byte structure is filled and the cached bitmap's size is
                        ' known.
                        GetObjectA(hBitmap, Len(bm), bm.bmType)
                        Using g As Graphics = frmMain.CreateGraphics
                            hdcimg = CreateCompatibleDC(g.GetHdc.ToInt32)
                            g.ReleaseHdc()
                        End Using
                        i = SelectObject(hdcimg, hBitmap)
                        StretchBlt(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, bm.bmWidth, bm.bmHeight, vbSrcCopy)
                        SelectObject(hdcimg, i)
                        DeleteDC(hdcimg)
                    End If
                End If
            Else
                ' The opaque path has the same conditions as the transparent one, plus fidEPS = 0,
                ' so EPS output always goes through the cached bitmap below.
                If ((t = OBJ_MEMDC) Or t = OBJ_ENHMETADC) And (outPPT = 0) And pubPrintAdobe = 0 And fidEPS = 0 Then
                    If hBitmap <> 0 Then
                        DeleteObject(hBitmap)
                        hBitmap = 0
                    End If
                    hdcimg = CreateCompatibleDC(phdc)
                    m = StdPictureCreator.CreateBitmap24(nWidth, nHeight)
                    i = SelectObject(hdcimg, m)
                    SetStretchBltMode(hdcimg, STRETCH_HALFTONE)


                    Dim hdctmp As Integer = CreateCompatibleDC(phdc)
                    Dim hOrgBit As Integer = CType(pOrg, System.Drawing.Bitmap).GetHbitmap.ToInt32
                    Dim hprv As Integer = SelectObject(hdctmp, hOrgBit)

                    StretchBlt(hdcimg, 0, 0, nWidth, nHeight, hdctmp, 0, 0, pw, ph, vbSrcCopy)
                    SelectObject(hdctmp, hprv)
                    DeleteObject(hOrgBit)
                    DeleteDC(hdctmp)
                    If AlphaInverse = 0 Then
                        n = BitBlt(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, vbSrcCopy)
                    ElseIf AlphaInverse <= 255 Then
                        ' Uses the same constant-alpha encoding as the transparent path: 65536 *
                        ' (255 - AlphaInverse).
                        n = AlphaBlend(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, nWidth, nHeight, 65536 * (255 - AlphaInverse))
                    Else
                        n = TransparentAlphaEx(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, -1, AlphaInverse)

                    End If
                    If bUseBitmap And t = OBJ_MEMDC Then
                        n = BitBlt(hdcimg, 0, 0, nWidth, nHeight, phdc, x1new, y1new, vbSrcCopy)
                        SelectObject(hdcimg, i)
                        DeleteDC(hdcimg)
                        hBitmap = m
                    Else
                        SelectObject(hdcimg, i)
                        DeleteDC(hdcimg)

                        DeleteObject(m)
                    End If

                ElseIf hBitmap <> 0 Then
                    ' pubEPSPicture acts as a two-pass switch. At 0 this call only sets it to 1,
                    ' at 2 it writes the pixels as PostScript, and any other value writes nothing.
                    If fidEPS Then
                        If pubEPSPicture = 0 Then
                            pubEPSPicture = 1
                        ElseIf pubEPSPicture = 2 Then
                            Dim nx As Integer
                            Dim ny As Integer
                            Dim nc As Integer
                            Dim s As String
                            Dim fColor As Boolean
                            Dim sb As New System.Text.StringBuilder
                            GetObjectA(hBitmap, Len(bm), bm.bmType)
                            hdcimg = CreateCompatibleDC(0)
                            i = SelectObject(hdcimg, hBitmap)
                            ' GetPixel returns 0x00BBGGRR. The scan stops at the first pixel whose
                            ' red byte differs from its green or blue byte, which selects the
                            ' colour image operator. If no such pixel exists, the single-channel
                            ' image operator is used.
                            For ny = 0 To bm.bmHeight - 1
                                For nx = 0 To bm.bmWidth - 1
                                    nc = GetPixel(hdcimg, nx, ny)

                                    If (nc And 255) <> ((nc And 65280) \ 256) Then fColor = True : Exit For
                                    If (nc And 255) <> ((nc And 16711680) \ 65536) Then fColor = True : Exit For
                                Next
                                If fColor Then Exit For
                            Next


                            If fColor Then
                                'カラーコードを出力する
                                nc = 6 * bm.bmWidth
                                PrintLine(fidEPS, "/picStr " & nc & " string def")
                                PrintLine(fidEPS, "/picColor {")
                                Print(fidEPS, bm.bmWidth & " " & bm.bmHeight & " 8 ")
                                ' The image matrix [bmWidth/nWidth 0 0 bmHeight/nHeight 0 0] maps
                                ' the bitmap onto an nWidth by nHeight area. For example, a
                                ' 100-pixel-wide bitmap drawn 200 wide gives 0.5.
                                PrintLine(fidEPS, "[" & bm.bmWidth / nWidth & " 0 0 " & bm.bmHeight / nHeight & " 0 0]")
                                PrintLine(fidEPS, "{currentfile picStr readhexstring pop} false 3 colorimage")
                                PrintLine(fidEPS, "} def")
                                PrintLine(fidEPS, "gsave")
                                ' EPS y grows upward, so the bottom edge is measured from ymaxEPS.
                                ' For example, ymaxEPS 800, y1new 100 and nHeight 50 give 650.
                                PrintLine(fidEPS, x1new - xminEPS & " " & ymaxEPS - (y1new + nHeight) & " translate")
                                PrintLine(fidEPS, "picColor")
                                ' Rows are emitted bottom-up to match PostScript's upward y axis.
                                For ny = bm.bmHeight - 1 To 0 Step -1
                                    sb.Clear()
                                    For nx = 0 To bm.bmWidth - 1
                                        ' The pixel is padded to six hex digits "bbggrr" and
                                        ' reordered to "rrggbb". For example, pure red 255 gives
                                        ' "0000ff", which becomes "ff0000".
                                        s = Right("000000" & LCase(Hex(GetPixel(hdcimg, nx, ny))), 6)
                                        sb.Append(Right(s, 2) & Mid(s, 3, 2) & Left(s, 2))
                                    Next
                                    PrintLine(fidEPS, sb.ToString)
                                Next
                                PrintLine(fidEPS, "grestore")
                            Else
                                nc = 2 * bm.bmWidth
                                PrintLine(fidEPS, "/picStr " & nc & " string def")
                                PrintLine(fidEPS, "/picMono {")
                                Print(fidEPS, bm.bmWidth & " " & bm.bmHeight & " 8 ")
                                PrintLine(fidEPS, "[" & bm.bmWidth / nWidth & " 0 0 " & bm.bmHeight / nHeight & " 0 0]")
                                PrintLine(fidEPS, "{currentfile picStr readhexstring pop} image")
                                PrintLine(fidEPS, "} def")
                                PrintLine(fidEPS, "gsave")
                                PrintLine(fidEPS, x1new - xminEPS & " " & ymaxEPS - (y1new + nHeight) & " translate")
                                PrintLine(fidEPS, "picMono")
                                For ny = bm.bmHeight - 1 To 0 Step -1
                                    sb.Clear()
                                    For nx = 0 To bm.bmWidth - 1
                                        ' All channels are equal in this branch, so the last two
                                        ' hex digits (the red byte) stand for the grey level. For
                                        ' example, 0x808080 gives "80".
                                        sb.Append(Right("00" & LCase(Hex(GetPixel(hdcimg, nx, ny))), 2))
                                    Next
                                    PrintLine(fidEPS, sb.ToString)
                                Next
                                PrintLine(fidEPS, "grestore")
                            End If
                            SelectObject(hdcimg, i)
                            DeleteDC(hdcimg)
                        End If
                    End If
                    If outPPT Then
                        If AlphaInverse = 0 Then
                            DeleteObject(hBitmap)
                            SavePPTPicture(CType(pOrg.Clone, System.Drawing.Image), x1new, y1new, nWidth, nHeight, False, 0)
                        Else
                            SavePPTPicture(StdPictureCreator.CreateBitmapPicture(hBitmap), x1new, y1new, nWidth, nHeight, False, 0)
                        End If
                        hBitmap = 0
                    Else
                        GetObjectA(hBitmap, Len(bm), bm.bmType)
                        Using g As Graphics = frmMain.CreateGraphics
                            hdcimg = CreateCompatibleDC(g.GetHdc.ToInt32)
                            g.ReleaseHdc()
                        End Using
                        i = SelectObject(hdcimg, hBitmap)
                        StretchBlt(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, bm.bmWidth, bm.bmHeight, vbSrcCopy)
                        SelectObject(hdcimg, i)
                        DeleteDC(hdcimg)
                    End If
                End If
            End If
            ' The rotated copy is released on every bitmap path once drawing is done.
            pOrg.Dispose()
        ElseIf TypeOf p Is System.Drawing.Imaging.Metafile Then
            ' Metafiles are played natively on a memory or enhanced-metafile DC, or when exporting
            ' to slides. Otherwise only a cached bitmap can be shown.
            If ((t = OBJ_MEMDC) Or t = OBJ_ENHMETADC) Or (outPPT <> 0) Then
                ' rect holds left, top, right, bottom. The flip cases swap opposite edges, so
                ' PlayEnhMetaFile maps the picture into a reversed rectangle and draws it
                ' mirrored.
                rect(0) = x1new
                rect(1) = y1new
                rect(2) = x2new
                rect(3) = y2new
                Dim r As Integer
                Dim r2 As Integer
                Dim lm As tagXForm = CreateXForm(1, 0, 0, 1, 0, 0)
                Dim lm2 As tagXForm
                ' Flip-only values are reduced to 0 to 3. This keeps the "pDir And 240" test below
                ' False, so no world transform is set for them.
                Select Case pDir
                    Case 0, 35
                        pDir = 0
                    Case 1, 34
                        pDir = 1
                        rect(1) = y2new
                        rect(3) = y1new
                    Case 2, 33
                        pDir = 2
                        rect(0) = x2new
                        rect(2) = x1new
                    Case 3, 32
                        pDir = 3
                        rect(0) = x2new
                        rect(1) = y2new
                        rect(2) = x1new
                        rect(3) = y1new
                    ' The quarter turn is built as: translate the centre to the origin, scale by
                    ' (h/w, w/h), rotate by (0,1,-1,0), and translate back. For a 200x100 box, x
                    ' in [-100,100] scales to [-50,50] and y in [-50,50] to [-100,100]. The
                    ' rotation gives x' = -y and y' = x, which fills 200x100 again.
                    Case 16, 51
                        Dim w As tagXForm = CreateXForm(1, 0, 0, 1, -0.5 * (x1new + x2new), -0.5 * (y1new + y2new))
                        Dim lm3 As tagXForm = CreateXForm(nHeight / nWidth, 0, 0, nWidth / nHeight, 0, 0)
                        CombineTransform(lm2, w, lm3)
                        w = CreateXForm(0, 1, -1, 0, 0, 0)
                        CombineTransform(lm3, lm2, w)
                        w = CreateXForm(1, 0, 0, 1, 0.5 * (x1new + x2new), 0.5 * (y1new + y2new))
                        CombineTransform(lm, lm3, w)
                    ' Same chain as the plain quarter turn, with a y mirror (1,0,0,-1) added after
                    ' the rotation.
                    Case 17, 50
                        Dim w As tagXForm = CreateXForm(1, 0, 0, 1, -0.5 * (x1new + x2new), -0.5 * (y1new + y2new))
                        Dim lm3 As tagXForm = CreateXForm(nHeight / nWidth, 0, 0, nWidth / nHeight, 0, 0)
                        CombineTransform(lm2, w, lm3)
                        w = CreateXForm(0, 1, -1, 0, 0, 0)
                        CombineTransform(lm, lm2, w)
                        w = CreateXForm(1, 0, 0, -1, 0, 0)
                        CombineTransform(lm2, lm, w)
                        w = CreateXForm(1, 0, 0, 1, 0.5 * (x1new + x2new), 0.5 * (y1new + y2new))
                        CombineTransform(lm, lm2, w)
                    ' Here an x mirror (-1,0,0,1) is added after the rotation instead.
                    Case 18, 49
                        Dim w As tagXForm = CreateXForm(1, 0, 0, 1, -0.5 * (x1new + x2new), -0.5 * (y1new + y2new))
                        Dim lm3 As tagXForm = CreateXForm(nHeight / nWidth, 0, 0, nWidth / nHeight, 0, 0)
                        CombineTransform(lm2, w, lm3)
                        w = CreateXForm(0, 1, -1, 0, 0, 0)
                        CombineTransform(lm, lm2, w)
                        w = CreateXForm(-1, 0, 0, 1, 0, 0)
                        CombineTransform(lm2, lm, w)
                        w = CreateXForm(1, 0, 0, 1, 0.5 * (x1new + x2new), 0.5 * (y1new + y2new))
                        CombineTransform(lm, lm2, w)
                    ' Mirroring both axes after the 90 degree rotation adds 180 degrees, giving
                    ' the 270 degree turn.
                    Case 19, 48
                        Dim w As tagXForm = CreateXForm(1, 0, 0, 1, -0.5 * (x1new + x2new), -0.5 * (y1new + y2new))
                        Dim lm3 As tagXForm = CreateXForm(nHeight / nWidth, 0, 0, nWidth / nHeight, 0, 0)
                        CombineTransform(lm2, w, lm3)
                        w = CreateXForm(0, 1, -1, 0, 0, 0)
                        CombineTransform(lm, lm2, w)
                        w = CreateXForm(-1, 0, 0, -1, 0, 0)
                        CombineTransform(lm2, lm, w)
                        w = CreateXForm(1, 0, 0, 1, 0.5 * (x1new + x2new), 0.5 * (y1new + y2new))
                        CombineTransform(lm, lm2, w)
                End Select
                ' SaveDC and RestoreDC bracket the drawing, so the advanced graphics mode and
                ' world transform do not carry over to later drawing on phdc.
                r2 = SaveDC(phdc)
                If pDir And 240 Then
                    r = SetGraphicsMode(phdc, GM_ADVANCED)

                    r = SetWorldTransform(phdc, lm)


                End If

                ' GetHenhmetafile leaves the Metafile it is called on unusable, so it is called on
                ' a clone and p remains drawable.
                Dim hemf As Integer = CType(p.Clone, Metafile).GetHenhmetafile.ToInt32


                Dim hemf2 As Integer

                If hemf Then
                    ' If the handle turns out to be a WMF, it is converted to an enhanced metafile
                    ' and the original handle is freed. Any other object type leaves hemf2 at 0.
                    Select Case GetObjectType(hemf)
                        Case OBJ_METAFILE
                            hemf2 = StdPictureCreator.ConvertWmfToEnhMetafileHandle(hemf)
                            DeleteObject(hemf)
                        Case OBJ_ENHMETAFILE
                            hemf2 = hemf
                    End Select
                End If

                ' Without a usable enhanced handle, GDI+ draws p into the same rectangle instead.
                ' The swapped edges and world transform still apply through the DC.
                If hemf2 Then
                    r = PlayEnhMetaFile(phdc, hemf2, rect(0))
                    DeleteEnhMetaFile(hemf2)
                Else
                    Using g As Graphics = Graphics.FromHdc(CType(phdc, Global.System.IntPtr))
                        g.DrawImage(p, x1new, y1new, x2new - x1new, y2new - y1new)
                    End Using
                End If

                r = RestoreDC(phdc, r2)
                ' For slide export, the raw bytes in b are inserted as a separate picture with its
                ' own rotation and flips.
                If outPPT Then
                    SavePPTPictureOrg(x1new, y1new, x2new - x1new, y2new - y1new, pDir)
                End If
                If hBitmap <> 0 Then
                    DeleteObject(hBitmap)
                    hBitmap = 0
                End If
                ' As in the bitmap paths, the painted area is captured into a new 24-bit bitmap
                ' and returned in hBitmap.
                If bUseBitmap And t = OBJ_MEMDC Then
                    hdcimg = CreateCompatibleDC(phdc)
                    hBitmap = StdPictureCreator.CreateBitmap24(x2new - x1new, y2new - y1new)
                    i = SelectObject(hdcimg, hBitmap)
                    n = BitBlt(hdcimg, 0, 0, x2new - x1new, y2new - y1new, phdc, x1new, y1new, vbSrcCopy)
                    SelectObject(hdcimg, i)
                    DeleteDC(hdcimg)
                End If
            ElseIf hBitmap <> 0 Then
                GetObjectA(hBitmap, Len(bm), bm.bmType)
                Using g As Graphics = frmMain.CreateGraphics
                    hdcimg = CreateCompatibleDC(g.GetHdc.ToInt32)
                    g.ReleaseHdc()
                End Using
                i = SelectObject(hdcimg, hBitmap)
                StretchBlt(phdc, x1new, y1new, nWidth, nHeight, hdcimg, 0, 0, bm.bmWidth, bm.bmHeight, vbSrcCopy)
                SelectObject(hdcimg, i)
                DeleteDC(hdcimg)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Crops (rx1,ry1)-(rx2,ry2), given in the same units as the display frame (X1,Y1)-(X2,Y2), out
    ''' of the source pixels and registers the result as a PNG through NewName. Returns the new
    ''' name, "" when decoding fails, or "ERROR_OUTSIDE" when the crop does not fit the frame.
    ''' </summary>
    Public Function CutPicture(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal bKeepRatio As Boolean, ByVal nAlign As Integer, ByVal pDir As Integer, ByVal bOrgSize As Boolean, ByVal rx1 As Single, ByVal ry1 As Single, ByVal rx2 As Single, ByVal ry2 As Single) As String
        On Error Resume Next
        Dim hCut As Integer, hOrg As Integer, h As Integer
        Dim kx As Single, ky As Single
        Dim bi As imgctl.BITMAPINFOHEADER
        Dim f As Boolean
        Dim fOutside As Boolean

        Dim y0 As Single
        Dim ws As Integer, hs As Integer

        ' f is True when the number of quarter turns is odd, as in PictureRender.
        f = ((pDir And 240) \ 16) And 1

        h = imgctl.MtoDIB(b(0), UBound(b) + 1)
        If h = 0 Then Return ""
        If imgctl.HeadDIB(h, bi) = 0 Then
            imgctl.DeleteDIB(h)
            Return ""
        End If
        ' With bOrgSize the frame uses one unit per pixel, with width and height swapped when f is
        ' True. For example, a 640x480 picture at X1 10 gives X2 649.
        If bOrgSize Then
            If f Then
                X2 = X1 + bi.biHeight - 1
                Y2 = Y1 + bi.biWidth - 1
            Else
                X2 = X1 + bi.biWidth - 1
                Y2 = Y1 + bi.biHeight - 1
            End If
        ElseIf bKeepRatio Then

            If f Then
                Select Case nAlign
                    Case 0
                        y0 = (Y1 + Y2) / 2
                        Y1 = y0 - Math.Abs(X2 - X1) * bi.biWidth / bi.biHeight / 2
                        Y2 = Y1 + Math.Abs(X2 - X1) * bi.biWidth / bi.biHeight
                    Case 1
                        Y2 = Y1 + Math.Abs(X2 - X1) * bi.biWidth / bi.biHeight
                    Case 2
                        Y1 = Y2 - Math.Abs(X2 - X1) * bi.biWidth / bi.biHeight
                End Select
            Else

                Select Case nAlign
                    Case 0
                        y0 = (Y1 + Y2) / 2
                        Y1 = y0 - Math.Abs(X2 - X1) * bi.biHeight / bi.biWidth / 2
                        Y2 = Y1 + Math.Abs(X2 - X1) * bi.biHeight / bi.biWidth
                    Case 1
                        Y2 = Y1 + Math.Abs(X2 - X1) * bi.biHeight / bi.biWidth
                    Case 2
                        Y1 = Y2 - Math.Abs(X2 - X1) * bi.biHeight / bi.biWidth
                End Select
            End If
        End If

        ' The DIB is turned to match the display. ws and hs hold the pixel size after turning, so
        ' odd turns swap the header's width and height.
        Select Case (pDir And 240) \ 16
            Case 0
                ws = bi.biWidth
                hs = bi.biHeight
            Case 1
                imgctl.TurnDIB(h, 90)
                ws = bi.biHeight
                hs = bi.biWidth
            Case 2
                imgctl.TurnDIB(h, 180)
                ws = bi.biWidth
                hs = bi.biHeight
            Case 3
                imgctl.TurnDIB(h, 270)
                ws = bi.biHeight
                hs = bi.biWidth
        End Select

        ' The crop's left and top are checked against the frame origin, and its width and height
        ' against the frame's.
        If rx1 - X1 < 0 Then fOutside = True
        If ry1 - Y1 < 0 Then fOutside = True
        If rx2 - rx1 > X2 - X1 Then fOutside = True
        If ry2 - ry1 > Y2 - Y1 Then fOutside = True

        If fOutside Then
            imgctl.DeleteDIB(h)
            Return "ERROR_OUTSIDE"
        End If

        ' kx and ky are pixels per display unit. For example, ws 640 over a frame 320 wide gives
        ' kx 2, so rx1 - X1 = 10 becomes pixel 20.
        kx = ws / (X2 - X1)
        ky = hs / (Y2 - Y1)
        ' The flip bits are applied with the same negative-size CutDIB copy that UpDownDib and
        ' LeftRightDib use. With no flip the turned DIB is used as it is.
        Select Case pDir And 15
            Case 0
                hCut = h
            Case 1
                hCut = imgctl.CutDIB(h, 0, 0, ws, -hs)
                imgctl.DeleteDIB(h)
            Case 2
                hCut = imgctl.CutDIB(h, 0, 0, -ws, hs)
                imgctl.DeleteDIB(h)
            Case 3
                hCut = imgctl.CutDIB(h, 0, 0, -ws, -hs)
                imgctl.DeleteDIB(h)
        End Select
        hOrg = imgctl.CutDIB(hCut, (rx1 - X1) * kx, (ry1 - Y1) * ky, (rx2 - rx1) * kx, (ry2 - ry1) * ky)

        imgctl.DeleteDIB(hCut)

        If hOrg Then
            ' NewName takes ownership of hOrg; it writes the PNG and frees the handle.
            Return NewName(hOrg, False)

        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Puts the picture on the clipboard. WMF data goes as CF_METAFILEPICT built from b, EMF as a
    ''' fresh CF_ENHMETAFILE copy, and anything else through Clipboard.SetImage.
    ''' </summary>
    Public Sub Copy()
        If p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf) Then
            Dim mpt As METAFILEPICTTYPE
            Dim h As Integer, hp As Integer
            Dim i As Integer
            Dim hMF As Integer
            ' Extents of 1000 by 1000 in MM_ANISOTROPIC are the defaults. They are replaced only
            ' when a placeable header supplies sizes.
            mpt.xExt = 1000
            mpt.yExt = 1000
            mpt.mm = MM_ANISOTROPIC

            ' wmfファイルとして保存
            If Not b Is Nothing Then
                If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
                System.IO.File.WriteAllBytes(MF_TEMPD, b)
                ' GetMetaFile needs a path, so b goes through MF_TEMPD. The in-memory copy made
                ' afterwards does not depend on the file, which is then deleted.
                hMF = GetMetaFile(MF_TEMPD)
                hp = 0
                If hMF Then
                    hp = CopyMetaFileMem(hMF, 0)
                    DeleteMetaFile(hMF)
                End If
                If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)

                If hp = 0 Then
                    ' If b does not load as a plain metafile and starts with this four-byte
                    ' signature, the first 22 bytes are skipped and the load is retried.
                    If (b(0) = &HD7) And (b(1) = &HCD) And (b(2) = &HC6) And (b(3) = &H9A) Then
                        'Aldus Placeable Format のデータ
                        i = UBound(b)
                        ' ReDim wmf(i - 22) with i = UBound(b) gives a length of 22 bytes less
                        ' than b. For example, a 1022-byte b gives 1000 bytes copied from b(22).
                        Dim wmf() As Byte
                        ReDim wmf(i - 22)
                        RMMByteFromByte(wmf(0), b(22), i + 1 - 22)
                        If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
                        System.IO.File.WriteAllBytes(MF_TEMPD, wmf)

                        hMF = GetMetaFile(MF_TEMPD)
                        If hMF Then
                            hp = CopyMetaFileMem(hMF, 0)
                            DeleteMetaFile(hMF)
                        End If
                        If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
                        If hp Then
                            mpt.mm = 8
                            Dim apr(10) As Short
                            ' The 22 header bytes are read as eleven 16-bit words, and words 5 and
                            ' 6, multiplied by 2.54, become the extents.
                            RMMShortFromByte(apr(0), b(0), 22)
                            mpt.xExt = apr(5) * 2.54
                            mpt.yExt = apr(6) * 2.54
                        End If
                    End If
                End If
                If hp Then
                    mpt.hMF = hp
                    ' A 16-byte global block is filled with the structure and passed to
                    ' SetClipboardData. The clipboard then owns the block and the metafile handle
                    ' inside it.
                    h = StdPictureCreator.GlobalAlloc(66, 16)
                    RMMPtrFromMetafilePictType(StdPictureCreator.GlobalLock(h), mpt, 16)
                    StdPictureCreator.GlobalUnlock(h)
                    OpenClipboard(frmMain.Handle.ToInt32())
                    EmptyClipboard()
                    SetClipboardData(CF_METAFILEPICT, h)
                    CloseClipboard()
                    Exit Sub
                End If
            End If
        ElseIf p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf) Then
            Dim m As Metafile
            Dim hm As Integer
            ' The clone supplies a handle without making p unusable. The clipboard gets its own
            ' copy, so hm and the clone can be freed right after.
            m = CType(p.Clone, Metafile)
            hm = m.GetHenhmetafile.ToInt32
            OpenClipboard(frmMain.Handle.ToInt32)
            EmptyClipboard()

            SetClipboardData(CF_ENHMETAFILE, CopyEnhMetaFileMem(hm, 0&))
            CloseClipboard()

            DeleteEnhMetaFile(hm)
            m.Dispose()
            Exit Sub
        Else
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetImage(p)
        End If

    End Sub

    ''' <summary>
    ''' Copies the bytes and the name but not p. The copy reports Valid False and a size of 0 until
    ''' it receives a picture.
    ''' </summary>
    Public Function CopyObject2() As MfPicture
        CopyObject2 = New MfPicture
        CopyObject2.CopyData(b)
        CopyObject2.PictureName = PictureName
    End Function

    ''' <summary>
    ''' Drops the last five characters of the name and does not copy b2. For example, "x.png
    ''' 10[OLE]" becomes "x.png 10". It is meant for names where HasOLEInfo is True.
    ''' </summary>
    Public Function CopyObjectOLERemoved() As MfPicture
        CopyObjectOLERemoved = New MfPicture
        CopyObjectOLERemoved.CopyData(b)
        CopyObjectOLERemoved.CopyPicture(p)
        CopyObjectOLERemoved.PictureName = Left(PictureName, Len(PictureName) - 5)
    End Function

    ''' <summary>
    ''' Clone gives the copy an Image of its own, so disposing either one leaves the other intact.
    ''' </summary>
    Public Sub CopyPicture(ByVal pSrc As Image)
        p = pSrc.Clone
    End Sub
    Public Sub CopyData(ByRef bSrc() As Byte)

        b = bSrc.Clone
    End Sub
    ''' <summary>
    ''' Obtains a DIB by decoding b in memory, or failing that by saving p as PNG and reloading it.
    ''' The DIB is converted to grey, and ReplaceWith registers the result. Returns the new
    ''' picture's name, or "" on failure. Contrast, Rotate and ReplaceColor follow the same pattern.
    ''' </summary>
    Public Function GrayPicture() As String
        Dim hDib As Integer

        If p Is Nothing Then Return ""
        hDib = imgctl.MtoDIB(b(0), UBound(b) + 1)
        If hDib = 0 Then
            If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
            p.Save(MF_TEMPD, System.Drawing.Imaging.ImageFormat.Png)
            hDib = imgctl.ToDIB(MF_TEMPD)
            System.IO.File.Delete(MF_TEMPD)
            If hDib = 0 Then
                Return ""
            End If
        End If

        ' When the conversion succeeds, ReplaceWith takes and frees the DIB. Otherwise it is freed
        ' here.
        If imgctl.GrayDIB(hDib, 255) Then
            Return (ReplaceWith(hDib, PictureName))
        Else
            imgctl.DeleteDIB(hDib)
            Return ""
        End If

    End Function
    ''' <summary>
    ''' The same value c is passed for all three channels.
    ''' </summary>
    Public Function Contrast(ByVal c As Integer) As String

        Dim hDib As Integer
        If p Is Nothing Then Return ""


        hDib = imgctl.MtoDIB(b(0), UBound(b) + 1)
        If hDib = 0 Then
            If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
            p.Save(MF_TEMPD, System.Drawing.Imaging.ImageFormat.Png)
            hDib = imgctl.ToDIB(MF_TEMPD)
            System.IO.File.Delete(MF_TEMPD)
            If hDib = 0 Then
                Return ""
            End If
        End If

        If imgctl.ContrastDIB(hDib, c, c, c) Then
            Return (ReplaceWith(hDib, PictureName))
        Else
            imgctl.DeleteDIB(hDib)
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Rotates by c, which is added to an angle from Math.Atan and so is in radians here; TurnDIBex
    ''' receives 1000 * c. The DIB is first resized from the rotated diagonal's extents. With fTrim,
    ''' the centre is cut back to the original size.
    ''' </summary>
    Public Function Rotate(ByVal c As Single, ByVal bkgColor As Integer, ByVal fTrim As Boolean) As String

        Dim hDib As Integer
        Dim hCut As Integer
        If p Is Nothing Then Return ""

        hDib = imgctl.MtoDIB(b(0), UBound(b) + 1)
        If hDib = 0 Then
            If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
            p.Save(MF_TEMPD, System.Drawing.Imaging.ImageFormat.Png)
            hDib = imgctl.ToDIB(MF_TEMPD)
            System.IO.File.Delete(MF_TEMPD)
            If hDib = 0 Then
                Return ""
            End If
        End If

        Dim bin As imgctl.BITMAPINFOHEADER
        Dim bih As imgctl.BITMAPINFOHEADER
        Dim rd As Double
        Dim diag As Double
        Dim ang0 As Double
        Dim w As Double
        Dim s As Double

        Dim hh As Integer
        Dim ww As Integer
        If imgctl.HeadDIB(hDib, bin) = 0 Then
            imgctl.DeleteDIB(hDib)
            Return ""
        End If

        If bin.biWidth <= 0 Or bin.biHeight <= 0 Then
            Return ""
        End If

        ' diag is the length of the diagonal. Its horizontal and vertical spans after turning by c
        ' decide the resize. For example, 400x300 gives diag 500 and ang0 0.6435. With c 0.5236, w
        ' is 196.4 and s is 459.9.
        rd = bin.biWidth * bin.biWidth + bin.biHeight * bin.biHeight

        diag = Math.Sqrt(rd)

        ang0 = Math.Atan(bin.biHeight / bin.biWidth)

        w = Math.Abs(diag * Math.Cos(ang0 + c))
        s = Math.Abs(diag * Math.Sin(ang0 + c))

        ' Only one side is given. In the example w is less than 400, so the height is set to 460
        ' and the width is passed as -1.
        If w > bin.biWidth Then
            If imgctl.ResizeDIB(hDib, w, -1) = 0 Then
                imgctl.DeleteDIB(hDib)
                Return ""
            End If
        Else
            If imgctl.ResizeDIB(hDib, -1, s) = 0 Then
                imgctl.DeleteDIB(hDib)
                Return ""
            End If
        End If

        If imgctl.TurnDIBex(hDib, 1000 * c, bkgColor) Then
            If fTrim Then
                imgctl.HeadDIB(hDib, bih)
                ww = bih.biWidth
                hh = bih.biHeight
                ' Trimming runs only when the turned DIB grew in both directions. The cut is
                ' centred: for example, 600x500 cut back to 400x300 starts at (100,100).
                If ww > bin.biWidth And hh > bin.biHeight Then
                    hCut = imgctl.CutDIB(hDib, (ww - bin.biWidth) / 2, (hh - bin.biHeight) / 2, bin.biWidth, bin.biHeight)
                    If hCut Then
                        imgctl.DeleteDIB(hDib)
                        hDib = hCut
                    End If
                End If
            End If
            Return (ReplaceWith(hDib, PictureName))
        Else
            imgctl.DeleteDIB(hDib)
            Return ""
        End If

    End Function
    ''' <summary>
    ''' bk is either "r,g,b" or a number selecting a corner pixel: 1 reads (0,0), 2 reads (0,-1), 3
    ''' reads (-1,0) and 4 reads (-1,-1). Other numbers leave colBefore at 0. ak is "r,g,b", or a
    ''' single number taken as red. Missing trailing parts become 0; for example, "255,255" gives
    ''' RGB(255,255,0).
    ''' </summary>
    Public Function ReplaceColor(ByVal bk As String, ByVal ak As String) As String
        Dim hDib As Integer
        Dim rI As imgctl.REPAINTINFO
        Dim r As Integer, g As Integer, bl As Integer
        Dim i As Integer
        Dim x As Double

        If p Is Nothing Then Return ""
        hDib = imgctl.MtoDIB(b(0), UBound(b) + 1)
        If hDib = 0 Then
            If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
            p.Save(MF_TEMPD, System.Drawing.Imaging.ImageFormat.Png)
            hDib = imgctl.ToDIB(MF_TEMPD)
            System.IO.File.Delete(MF_TEMPD)
            If hDib = 0 Then
                Return ""
            End If
        End If

        i = InStr(bk, ",")
        If i > 0 Then
            r = Val(Left(bk, i - 1))
            bk = Mid(bk, i + 1)
            i = InStr(bk, ",")
            If i > 0 Then
                g = Val(Left(bk, i - 1))
                bl = Val(Mid(bk, i + 1))
            Else
                g = Val(bk)
                bl = 0
            End If
            rI.colBefore = RGB(r, g, bl)
        Else
            x = Val(bk)
            If x = 1 Then
                rI.colBefore = imgctl.PixelDIB(hDib, 0, 0)
            ElseIf x = 2 Then
                rI.colBefore = imgctl.PixelDIB(hDib, 0, -1)
            ElseIf x = 3 Then
                rI.colBefore = imgctl.PixelDIB(hDib, -1, 0)
            ElseIf x = 4 Then
                rI.colBefore = imgctl.PixelDIB(hDib, -1, -1)
            End If
        End If

        i = InStr(ak, ",")
        If i > 0 Then
            r = Val(Left(ak, i - 1))
            ak = Mid(ak, i + 1)
            i = InStr(ak, ",")
            If i > 0 Then
                g = Val(Left(ak, i - 1))
                bl = Val(Mid(ak, i + 1))
            Else
                g = Val(ak)
                bl = 0
            End If
        Else
            r = Val(ak)
            g = 0
            bl = 0
        End If

        ' RGB packs the colour as r + g*256 + b*65536. For example, ak "128" gives 128.
        rI.colAfter = RGB(r, g, bl)

        If imgctl.RepaintDIB(hDib, rI, 1) Then
            Return (ReplaceWith(hDib, PictureName))
        Else
            imgctl.DeleteDIB(hDib)
            Return ""
        End If

    End Function

    ''' <summary>
    ''' The colour is returned in OLE form (0x00BBGGRR). p must be a Bitmap, or the cast fails.
    ''' </summary>
    Public Function GetColor(ByVal nX As Integer, ByVal nY As Integer) As Integer

        Return System.Drawing.ColorTranslator.ToOle(CType(p, System.Drawing.Bitmap).GetPixel(nX, nY))

    End Function

    ''' <summary>
    ''' Writes hDib as PNG under pubWorkDir and frees it. With bCheckSize, the user is asked whether
    ''' to continue when the PNG is not smaller than b. The PNG is loaded into a new instance and
    ''' registered under a free name, which is returned.
    ''' </summary>
    Private Function NewName(ByVal hDib As Integer, Optional ByVal bCheckSize As Boolean = False) As String
        On Error Resume Next
        Dim h As String
        Dim ext As String
        Dim i As Integer
        Dim nf As MfPicture
        Dim j As String
        Dim szn As String
        Dim sze As String
        Dim n As Integer

        ' The name is cut at its last space and a known image extension is dropped. For example,
        ' "photo.jpg 5000" gives "photo" and the file pubWorkDir & "photo.png".
        i = InStrRev(PictureName, " ")
        If i > 0 Then
            h = Left(PictureName, i - 1)
        Else
            h = PictureName
        End If

        i = InStrRev(h, ".")
        ext = UCase(Mid(h, i + 1))
        Select Case ext
            Case "PNG", "JPG", "BMP", "DIB", "GIF", "JPEG", "WMF", "EMF", "TIF", "TIFF"
                h = Left(h, i - 1)
        End Select

        h = pubWorkDir & h & ".png"
        If System.IO.File.Exists(h) Then System.IO.File.Delete(h)
        imgctl.DIBtoPNG(h, hDib, 0)
        imgctl.DeleteDIB(hDib)

        If bCheckSize Then
            If FileLen(h) > UBound(b) + 1 Then
                n = GMsgBox("PNG形式に変換してもファイルサイズは小さくなりません。<BR>続行しますか。", vbYesNo Or vbDefaultButton2 Or vbQuestion, "", Nothing, 0)
                If n = vbNo Then
                    System.IO.File.Delete(h)
                    Return ""
                End If
            End If
        End If

        nf = New MfPicture
        nf.LoadFile(h, "")
        System.IO.File.Delete(h)

        ' LoadFile named the instance, for example "photo.png 3200". Here sze becomes " 3200" and
        ' Left(ext, i - 5) drops ".png", leaving "photo".
        ext = nf.PictureName
        i = InStrRev(ext, " ")
        If i > 0 Then
            sze = Mid(ext, i)
            ext = Left(ext, i - 5)
        End If
        i = 0
        ' Tries "photo.png 3200", then "photo1.png 3200", "photo2.png 3200" and so on. It gives up
        ' with "" at 1000.
        Do
            szn = ext & j & ".png" & sze
            If Not MfPicCollection.Contains(szn) Then
                nf.PictureName = szn
                MfPicCollection.Add(nf, szn)
                Return szn
            End If
            i = i + 1
            j = i
            If i >= 1000 Then Return ""
        Loop
    End Function
    ''' <summary>
    ''' Does the same as NewName, but the PNG is written from p by SavePicture instead of from a
    ''' DIB. A missing output file is reported and ends the method with "".
    ''' </summary>
    Private Function NewName2(Optional ByVal bCheckSize As Boolean = False) As String
        On Error Resume Next
        Dim h As String
        Dim ext As String
        Dim i As Integer
        Dim nf As MfPicture
        Dim j As String
        Dim szn As String
        Dim sze As String
        Dim n As Integer

        i = InStrRev(PictureName, " ")
        If i Then
            h = Left(PictureName, i - 1)
        Else
            h = PictureName
        End If

        i = InStrRev(h, ".")
        ext = UCase(Mid(h, i + 1))
        Select Case ext
            Case "PNG", "JPG", "BMP", "DIB", "GIF", "JPEG", "WMF", "EMF", "TIF", "TIFF"
                h = Left(h, i - 1)
        End Select

        h = pubWorkDir & h & ".png"

        If System.IO.File.Exists(h) Then System.IO.File.Delete(h)
        StdPictureCreator.SavePicture(p, h, "")

        If System.IO.File.Exists(h) = 0 Then
            GMsgBox("ファイルをPNG形式に変換できません。", vbExclamation, "", Nothing, 0)
            Return ""
        End If

        If bCheckSize Then
            If FileLen(h) > UBound(b) + 1 Then
                n = GMsgBox("PNG形式に変換してもファイルサイズは小さくなりません。<BR>続行しますか。", vbYesNo Or vbDefaultButton2 Or vbQuestion, "", Nothing, 0)
                If n = vbNo Then
                    System.IO.File.Delete(h)
                    Return ""
                End If
            End If
        End If

        nf = New MfPicture
        nf.LoadFile(h, "")
        System.IO.File.Delete(h)

        ext = nf.PictureName
        i = InStrRev(ext, " ")
        If i Then
            sze = Mid(ext, i)
            ext = Left(ext, i - 5)
        End If
        i = 0
        Do
            szn = ext & j & ".png" & sze
            If Not MfPicCollection.Contains(szn) Then
                nf.PictureName = szn
                MfPicCollection.Add(nf, szn)
                Return szn
            End If
            i = i + 1
            j = i
            If i >= 1000 Then Return ""
        Loop
    End Function
    Public Function Valid() As Boolean
        Return Not (p Is Nothing)
    End Function
    Public ReadOnly Property Picture() As System.Drawing.Image
        Get
            Picture = p
        End Get
    End Property

    ''' <summary>
    ''' MemoryBmp counts as a bitmap. Images created in memory, such as those from Image.FromHbitmap
    ''' or the clipboard, report that format. p must not be Nothing.
    ''' </summary>
    Public ReadOnly Property IsBitmap() As Boolean
        Get
            If p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Bmp) Then
                Return True
            ElseIf p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Gif) Then
                Return True
            ElseIf p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Jpeg) Then
                Return True
            ElseIf p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Png) Then
                Return True
            ElseIf p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Tiff) Then
                Return True
            ElseIf p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.MemoryBmp) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsMetafile() As Boolean
        Get
            Return (p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf) Or p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf))
        End Get
    End Property
    ''' <summary>
    ''' If imgctl is available and b is loaded, a type of 3 from GetImageMType is reported as
    ''' already PNG, per the message below. Otherwise b is decoded into a DIB and renamed through
    ''' NewName. Every other case goes through NewName2. The cursor is restored on each exit path.
    ''' </summary>
    Public Function ToPNG() As String
        On Error Resume Next
        Dim hDib As Long
        Dim cs As Cursor
        cs = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        If pubUseImgCtl Then

            If bHasPicture Then
                Select Case imgctl.GetImageMType(b(0), -1, 0)
                    Case 3
                        'すでにpng形式なのにPNGへの変換を指定された場合
                        GMsgBox("ピクチャーはすでにPNG形式です。", MsgBoxStyle.Information, "", Nothing, 0)
                        Return ("")

                    Case Else

                        hDib = imgctl.MtoDIB(b(0), UBound(b) + 1)
                        If hDib Then
                            ToPNG = NewName(hDib, True)
                            Cursor.Current = cs
                            Exit Function
                        End If
                End Select

            End If
        End If
        ToPNG = NewName2(True)
        Cursor.Current = cs


    End Function

    ''' <summary>
    ''' Prompts until the user enters a name not already in MfPicCollection. The text after the
    ''' first space is kept, and the old extension is appended when the input has none. For example,
    ''' "cat.png 1200" with input "dog" becomes "dog.png 1200". Empty input returns False.
    ''' </summary>
    Public Function SetNewName() As Boolean
        Dim f As Boolean
        Dim p As Long
        Dim ext As String
        Dim szN As String
        Dim sze As String
        Dim sNew As String

        p = InStr(PictureName, " ")
        If p > 0 Then
            ext = Left(PictureName, p - 1)
            sze = Mid(PictureName, p + 1)
        Else
            ext = PictureName
            sze = ""
        End If
GetNewName:
        sNew = Trim(GInputBox(Nothing, "ピクチャー名:<BR 2>" & ext & "<BR 2>この名前は使われています。<BR>新しい名前を入力してください。", "ピクチャー名の変更", "", "", "", False))
        If Len(sNew) = 0 Then Exit Function
        ' An extension is recognised when a dot is fourth or fifth from the end, so both ".png"
        ' and ".jpeg" count.
        If Left(Right(sNew, 4), 1) <> "." Then
            If Left(Right(sNew, 5), 1) <> "." Then
                If Left(Right(ext, 4), 1) = "." Then
                    sNew = sNew & Right(ext, 4)
                ElseIf Left(Right(ext, 5), 1) = "." Then
                    sNew = sNew & Right(ext, 5)
                End If
            End If
        End If

        If Len(sze) Then
            szN = sNew & " " & sze
        Else
            szN = sNew
        End If
        f = False


        For Each a As MfPicture In MfPicCollection
            If a.PictureName = szN Then f = True : Exit For
        Next

        ' A taken name sends control back to the prompt.
        If f Then GoTo GetNewName
        Me.PictureName = szN
        SetNewName = True

    End Function


    ''' <summary>
    ''' For WMF, b is loaded into a memory handle as Copy does, and every record is passed through
    ''' modScaleRec.ColorMetaFileProc. The handle is then saved to MF_TEMPD, loaded into a new
    ''' instance and registered by CreateUsingMetaFile2. For EMF, the records go through
    ''' modEnumMf.ColorEnhMetaFileProc over (0,0,Width,Height), and the handle is wrapped in a new
    ''' Metafile for CreateUsingMetaFile. Returns "" in every other case.
    ''' </summary>
    Public Function GrayMetaFile() As String
        Dim mpt As METAFILEPICTTYPE
        Dim hMF As Integer
        Dim h As Integer
        Dim i As Integer
        Dim n As MfPicture
        If p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf) Then
            mpt.xExt = 1000
            mpt.yExt = 1000
            If b Is Nothing Then Return ""
            If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
            System.IO.File.WriteAllBytes(MF_TEMPD, b)
            hMF = GetMetaFile(MF_TEMPD)
            h = 0
            If hMF Then
                h = CopyMetaFileMem(hMF, 0)
                DeleteMetaFile(hMF)
            End If
            If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)

            If h = 0 Then
                If (b(0) = &HD7) And (b(1) = &HCD) And (b(2) = &HC6) And (b(3) = &H9A) Then
                    'Aldus Placeable Format のデータ
                    i = UBound(b)
                    Dim wmf() As Byte
                    ReDim wmf(i - 22)
                    RMMByteFromByte(wmf(0), b(22), i + 1 - 22)
                    If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
                    System.IO.File.WriteAllBytes(MF_TEMPD, wmf)
                    hMF = GetMetaFile(MF_TEMPD)
                    If hMF Then
                        h = CopyMetaFileMem(hMF, 0)
                        DeleteMetaFile(hMF)
                    End If
                    If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
                    If h Then
                        mpt.mm = 8
                        Dim apr(10) As Short
                        RMMShortFromByte(apr(0), b(0), 22)
                        mpt.xExt = apr(5) * 2.54
                        mpt.yExt = apr(6) * 2.54
                    End If
                End If
            End If
            If h Then
                If EnumMetaFile(0, h, AddressOf modScaleRec.ColorMetaFileProc, 0) Then
                    If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
                    StdPictureCreator.SaveWMF(h, mpt.xExt, mpt.yExt, MF_TEMPD)
                    Dim nf As New MfPicture
                    nf.LoadFile(MF_TEMPD, "")
                    If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
                    Return (nf.CreateUsingMetaFile2(PictureName, ".wmf"))
                Else
                    DeleteMetaFile(h)
                End If
            End If
        ElseIf p.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf) Then
            Dim m As Image

            h = CType(p.Clone, Metafile).GetHenhmetafile.ToInt32
            Dim r(3) As Integer

            r(2) = p.Width
            r(3) = p.Height
            If EnumEnhMetaFile(0, h, AddressOf modEnumMf.ColorEnhMetaFileProc, 0, r(0)) Then
                ' True passes ownership of the enumerated handle to the new Metafile.
                m = New Metafile(CType(h, System.IntPtr), True)
                n = New MfPicture
                Return (n.CreateUsingMetaFile(m, PictureName, ".emf"))
            Else
                DeleteObject(h)
            End If
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Adopts SourcePic, saves it through MF_TEMPD into b and registers this instance. BaseName
    ''' "chart.emf 4000" is cut at its first space and split at its first dot into "chart" and
    ''' ".emf". The names "chart.emf 5200", "chart1.emf 5200" and so on are tried. A BaseName
    ''' without a space makes Left raise an error, which leads to ErrorReturn.
    ''' </summary>
    Public Function CreateUsingMetaFile(ByVal SourcePic As Image, ByVal BaseName As String, ByVal DefaultExt As String) As String
        On Error GoTo ErrorReturn
        Dim hFile As Integer
        Dim sz As Integer
        Dim i As Integer, j As String
        Dim sNo As String
        Dim ext As String, sze As String

        p = SourcePic

        i = StdPictureCreator.SavePicture(p, BaseName, MF_TEMPD)

        hFile = FreeFile()
        FileOpen(hFile, MF_TEMPD, OpenMode.Binary, OpenAccess.Read)

        sz = LOF(hFile)
        ReDim b(sz - 1)
        FileGet(hFile, b)

        FileClose(hFile)
        bHasPicture = True

        Kill(MF_TEMPD)

        i = InStr(BaseName, " ")
        BaseName = Left(BaseName, i - 1)
        i = InStr(BaseName, ".")
        If i > 0 Then
            ext = Left(BaseName, i - 1)
            sze = Mid(BaseName, i)
        Else
            ext = BaseName
            sze = DefaultExt
        End If
        j = " " & sz
        ' From here errors no longer jump to ErrorReturn. After 1000 attempts, Exit Do falls
        ' through into the reset code, which clears the instance.
        On Error Resume Next
        i = 0
        PictureName = ""
        Do
            Err.Clear()
            If Not MfPicCollection.Contains(ext & sNo & sze & j) Then
                PictureName = ext & sNo & sze & j
                MfPicCollection.Add(Me, PictureName)
                Return PictureName
            End If
            i = i + 1
            sNo = i
            If i >= 1000 Then Exit Do
        Loop

ErrorReturn:
        p = Nothing
        b = Nothing
        bHasPicture = False
        PictureName = ""
        Exit Function

    End Function
    ''' <summary>
    ''' Uses the same naming as CreateUsingMetaFile, but takes the size from the b already loaded,
    ''' instead of saving a picture first.
    ''' </summary>
    Public Function CreateUsingMetaFile2(ByVal BaseName As String, ByVal DefaultExt As String) As String
        On Error GoTo ErrorReturn
        Dim sz As Integer
        Dim i As Integer, j As String
        Dim sNo As String
        Dim ext As String, sze As String
        sz = UBound(b) + 1
        i = InStr(BaseName, " ")
        BaseName = Left(BaseName, i - 1)
        i = InStr(BaseName, ".")
        If i > 0 Then
            ext = Left(BaseName, i - 1)
            sze = Mid(BaseName, i)
        Else
            ext = BaseName
            sze = DefaultExt
        End If
        j = " " & sz
        On Error Resume Next
        i = 0
        PictureName = ""
        Do
            If Not MfPicCollection.Contains(ext & sNo & sze & j) Then
                PictureName = ext & sNo & sze & j
                MfPicCollection.Add(Me, PictureName)
                Return PictureName
            End If
            i = i + 1
            sNo = i
            If i >= 1000 Then Exit Do
        Loop
ErrorReturn:
        p = Nothing
        b = Nothing
        bHasPicture = False
        PictureName = ""
        Exit Function
    End Function
    ''' <summary>
    ''' Evaluates the expression eq once per pixel. Before each call R, G and B are set to the
    ''' channel values scaled to 0 to 1, and afterwards R1, G1 and B1 are read back, clamped, and
    ''' written to the pixel. The result is registered as a new instance through CreateUsingBitmap2.
    ''' </summary>
    Public Function GrayBitmap(ByVal hdcRef As Integer, ByVal eq As String) As String
        GrayBitmap = ""

        Dim hBit As Integer
        hBit = CType(p, System.Drawing.Bitmap).GetHbitmap.ToInt32

        If hBit = 0 Then
            Exit Function
        End If
        Dim hDib As Integer
        ' LR_CREATEDIBSECTION returns a DIB section whose rows GetDIBits and SetDIBits can read
        ' and write. The HBITMAP from GetHbitmap is freed at once.
        hDib = CopyImage(hBit, IMAGE_BITMAP, 0&, 0&, LR_COPYRETURNORG Or LR_CREATEDIBSECTION)
        DeleteObject(hBit)
        If hDib = 0 Then
            Exit Function
        End If

        Dim bi As modMain.tagBITMAPINFOHEADER
        bi.biSize = Len(bi)
        ' With a zero line count and no buffer, GetDIBits only fills bi with the width and height.
        GetDIBits(hdcRef, hDib, 0&, 0&, 0, bi, DIB_RGB_COLORS)

        Dim cx As Integer
        Dim cy As Integer
        cx = bi.biWidth
        cy = bi.biHeight

        If cx <= 0 Or cy <= 0 Then
            Exit Function
        End If

        Dim vR As Double, vG As Double, vB As Double
        Dim vR1 As Double, vG1 As Double, vB1 As Double

        ' The code relies on NumShared binding these names to the locals. The locals are assigned
        ' before Eval runs and read after it.
        VarClear()
        NumShared("R", vR)
        NumShared("G", vG)
        NumShared("B", vB)

        NumShared("R1", vR1)
        NumShared("G1", vG1)
        NumShared("B1", vB1)

        ' Requesting 32-bit BI_RGB rows makes each scan line exactly cx tagBGRA entries.
        bi.biBitCount = 32
        bi.biCompression = BI_RGB
        Dim Dots(cx - 1) As modImgExtn.tagBGRA
        Dim x As Integer, y As Integer

        For y = 0 To cy - 1
            If GetDIBits(hdcRef, hDib, y, 1&, Dots(0), bi, DIB_RGB_COLORS) Then
                For x = 0 To cx - 1
                    vB = Dots(x).Blue * (1 / 255)
                    vG = Dots(x).Green * (1 / 255)
                    vR = Dots(x).Red * (1 / 255)
                    Eval(eq)
                    If vB1 < 0 Then
                        Dots(x).Blue = 0
                    ElseIf vB1 > 1 Then
                        Dots(x).Blue = 255
                    Else
                        ' CByte rounds half to even. For example, vB1 0.5 gives 127.5, which
                        ' becomes 128.
                        Dots(x).Blue = CByte(255 * vB1)
                    End If

                    If vG1 < 0 Then
                        Dots(x).Green = 0
                    ElseIf vG1 > 1 Then
                        Dots(x).Green = 255
                    Else
                        Dots(x).Green = CByte(255 * vG1)
                    End If

                    If vR1 < 0 Then
                        Dots(x).Red = 0
                    ElseIf vR1 > 1 Then
                        Dots(x).Red = 255
                    Else
                        Dots(x).Red = CByte(255 * vR1)
                    End If

                Next

                SetDIBits(hdcRef, hDib, y, 1&, Dots(0), bi, DIB_RGB_COLORS)
            End If
        Next

        Erase Dots
        VarClear()

        Dim pNew As Image
        ' When no Image can be made, the DIB section is freed and "" is returned.
        pNew = StdPictureCreator.CreateBitmapPicture(hDib)
        If pNew Is Nothing Then
            DeleteObject(hDib)
            Exit Function
        End If
        Dim nf As New MfPicture
        GrayBitmap = nf.CreateUsingBitmap2(pNew, PictureName, ".png")

    End Function
    ''' <summary>
    ''' Saves SourcePic through MF_TEMPD into b, then registers this instance. A numeric size after
    ''' the last space is dropped first, so "cat.jpg 4000" becomes "cat.jpg", which is split into
    ''' "cat" and ".jpg"; DefaultExt is used only when there is no dot. The names "cat.jpg 3900",
    ''' "cat1.jpg 3900" and so on are tried. p is set only once a name is taken.
    ''' </summary>
    Public Function CreateUsingBitmap2(ByVal SourcePic As Image, ByVal BaseName As String, ByVal DefaultExt As String) As String
        On Error GoTo ErrorReturn

        Dim hFile As Integer
        Dim sz As Integer
        Dim i As Integer, j As String
        Dim sNo As String
        Dim ext As String, sze As String

        If SourcePic Is Nothing Then Return ""

        i = InStrRev(BaseName, " ")
        ' Val skips the leading space, so Mid(BaseName, i) yields the size count.
        If i > 0 AndAlso Val(Mid(BaseName, i)) > 0 Then
            BaseName = Left(BaseName, i - 1)
        End If
        If StdPictureCreator.SavePicture(SourcePic, BaseName, MF_TEMPD) = 0 Then
            If System.IO.File.Exists(MF_TEMPD) Then System.IO.File.Delete(MF_TEMPD)
            Return ""
        End If

        hFile = FreeFile()
        FileOpen(hFile, MF_TEMPD, OpenMode.Binary)

        sz = LOF(hFile)
        ReDim b(sz - 1)
        FileGet(hFile, b)

        FileClose(hFile)

        System.IO.File.Delete(MF_TEMPD)
        i = InStrRev(BaseName, ".")
        If i > 0 Then
            ext = Left(BaseName, i - 1)
            sze = Mid(BaseName, i)
        Else
            ext = BaseName
            sze = DefaultExt
        End If
        j = " " & sz
        i = 0
        Do
            PictureName = ext & sNo & sze & j
            If Not MfPicCollection.Contains(PictureName) Then
                MfPicCollection.Add(Me, PictureName)
                CreateUsingBitmap2 = PictureName
                p = SourcePic
                Exit Function
            End If
            i = i + 1
            sNo = i
            If i >= 1000 Then Exit Do
        Loop

ErrorReturn:
        p = Nothing
        b = Nothing
        PictureName = vbNullString
        Exit Function
    End Function

    ''' <summary>
    ''' Scales the channels selected by cmask by a random factor of (100 + factor*(Rnd - 0.5))/100.
    ''' For example, factor 20 gives 0.9 to 1.1. Black and white pixels are left unchanged, and so
    ''' is the transparent colour when bUseTransparent is set. The result is registered through
    ''' CreateUsingBitmap2.
    ''' </summary>
    Public Function RandomDots(ByVal hdcRef As Integer, ByVal factor As Single, ByVal cmask As Integer, ByVal bUseTransparent As Boolean, ByVal cTransparentColor As Integer) As String
        RandomDots = ""

        Dim hBit As Integer
        hBit = CType(p, System.Drawing.Bitmap).GetHbitmap.ToInt32

        If hBit = 0 Then
            Exit Function
        End If

        Dim hDib As Integer
        hDib = CopyImage(hBit, IMAGE_BITMAP, 0&, 0&, LR_COPYRETURNORG Or LR_CREATEDIBSECTION)
        DeleteObject(hBit)
        If hDib = 0 Then
            Exit Function
        End If

        Dim bi As modMain.tagBITMAPINFOHEADER
        bi.biSize = Len(bi)
        GetDIBits(hdcRef, hDib, 0&, 0&, 0, bi, DIB_RGB_COLORS)

        Dim cx As Integer
        Dim cy As Integer
        cx = bi.biWidth
        cy = bi.biHeight

        If cx <= 0 Or cy <= 0 Then
            Exit Function
        End If


        bi.biBitCount = 32
        bi.biCompression = BI_RGB
        Dim Dots(cx - 1) As modImgExtn.tagBGRA

        Dim f1 As Boolean
        Dim f2 As Boolean
        Dim f3 As Boolean
        ' This local b shadows the field, so the pixel arithmetic never touches the picture bytes.
        Dim r As Integer, g As Integer, b As Integer
        Dim t As Integer

        Dim kRandom As Single

        ' Each full byte of cmask enables one channel: the low byte red, the middle byte green and
        ' the high byte blue.
        f1 = (cmask And 255) = 255
        f2 = (cmask And 65280) = 65280
        f3 = (cmask And 16711680) = 16711680

        Dim x As Integer, y As Integer

        For y = 0 To cy - 1
            If GetDIBits(hdcRef, hDib, y, 1&, Dots(0), bi, DIB_RGB_COLORS) Then
                If bUseTransparent Then
                    For x = 0 To cx - 1

                        t = 0
                        ' The first three bytes of the pixel become t. t is cleared first so the
                        ' fourth byte stays 0.
                        RtlMoveMemory(t, Dots(x), 3&)
                        Select Case t
                            Case 0, 16777215
                            ' The transparent colour is given as 0x00BBGGRR, so its red and blue
                            ' bytes are swapped to match t's layout. For example, RGB(255,0,0) =
                            ' 255 becomes 0xFF0000, which equals t for a pure red pixel.
                            Case (cTransparentColor And 65280) Or ((cTransparentColor And 255) << 16) Or ((cTransparentColor >> 16) And 255)
                            Case Else

                                ' Each pixel draws its own factor, and the enabled channels share
                                ' it. Results are rounded to Integer and clamped to 0 to 255.
                                kRandom = (100 + factor * (Rnd() - 0.5)) / 100
                                If f3 Then
                                    'B is On
                                    b = Dots(x).Blue * kRandom
                                    If b < 0 Then b = 0
                                    If b > 255 Then b = 255
                                    Dots(x).Blue = CByte(b)
                                End If
                                If f2 Then
                                    'G is On
                                    g = Dots(x).Green * kRandom
                                    If g < 0 Then g = 0
                                    If g > 255 Then g = 255
                                    Dots(x).Green = CByte(g)
                                End If

                                If f1 Then
                                    'R is On
                                    r = Dots(x).Red * kRandom
                                    If r < 0 Then r = 0
                                    If r > 255 Then r = 255
                                    Dots(x).Red = CByte(r)
                                End If

                        End Select
                    Next
                Else
                    For x = 0 To cx - 1
                        t = 0
                        RtlMoveMemory(t, Dots(x), 3&)
                        Select Case t
                            Case 0, 16777215
                            Case Else
                                kRandom = (100 + factor * (Rnd() - 0.5)) / 100
                                If f3 Then
                                    'B is On
                                    b = Dots(x).Blue * kRandom
                                    If b < 0 Then b = 0
                                    If b > 255 Then b = 255
                                    Dots(x).Blue = CByte(b)
                                End If
                                If f2 Then
                                    'G is On
                                    g = Dots(x).Green * kRandom
                                    If g < 0 Then g = 0
                                    If g > 255 Then g = 255
                                    Dots(x).Green = CByte(g)
                                End If

                                If f1 Then
                                    'R is On
                                    r = Dots(x).Red * kRandom
                                    If r < 0 Then r = 0
                                    If r > 255 Then r = 255
                                    Dots(x).Red = CByte(r)
                                End If

                        End Select


                    Next
                End If
                SetDIBits(hdcRef, hDib, y, 1&, Dots(0), bi, DIB_RGB_COLORS)
            End If
        Next

        Erase Dots

        Dim pNew As Image
        pNew = StdPictureCreator.CreateBitmapPicture(hDib)
        If pNew Is Nothing Then
            DeleteObject(hDib)
            Exit Function
        End If
        Dim nf As New MfPicture
        RandomDots = nf.CreateUsingBitmap2(pNew, PictureName, ".png")

    End Function


    ''' <summary>
    ''' Saves the image to a temporary BMP, converts it to PNG through imgctl when possible, and
    ''' adds it to outPPTSlide at (x,y). Width and height are set independently, with the
    ''' transparency colour applied if requested. The temporary file is deleted afterwards. Errors
    ''' are ignored.
    ''' </summary>
    Private Sub SavePPTPicture(ByVal myPic As Image, ByVal x As Single, ByVal y As Single, ByVal nWidth As Single, ByVal nHeight As Single, ByVal bUseTrpColor As Boolean, ByVal cTrpColor As Integer)
        Dim hDib As Long
        On Error Resume Next
        Dim fnm As String = pubWorkDir & "mf_temp_ppt.bmp"
        StdPictureCreator.SavePicture(myPic, fnm, "")
        Dim png As String

        hDib = imgctl.ToDIB(fnm)
        If hDib Then
            png = pubWorkDir & "mf_temp_ppt.png"
            If imgctl.DIBtoPNG(png, CInt(hDib), 0) Then
                Kill(fnm)
                fnm = png
            End If
        End If

        With outPPTSlide.Shapes.AddPicture(FileName:=fnm, LinkToFile:=0, SaveWithDocument:=-1, Left:=x, Top:=y)
            ' Aspect locking is turned off first so Width and Height can be set independently.
            .LockAspectRatio = 0
            .Width = nWidth
            .Height = nHeight
            If bUseTrpColor Then
                .PictureFormat.TransparentBackground = -1
                .PictureFormat.TransparencyColor = cTrpColor
            End If
        End With

        Kill(fnm)

    End Sub

    ''' <summary>
    ''' Writes b unchanged to a temporary .emf or .wmf file, chosen by the metafile header, and
    ''' inserts it on the slide. For a quarter turn the shape gets swapped width and height and is
    ''' shifted by half the difference. For example, a 200x100 box becomes a 100x200 shape at Left +
    ''' 50 and Top - 50. Rotated about its centre, it covers the original box.
    ''' </summary>
    Private Sub SavePPTPictureOrg(ByVal x As Single, ByVal y As Single, ByVal nWidth As Single, ByVal nHeight As Single, ByVal pDir As Integer)
        On Error Resume Next
        Dim fnm As String
        If CType(p, System.Drawing.Imaging.Metafile).GetMetafileHeader().IsEmf Then
            fnm = pubWorkDir & "mf_temp_ppt.emf"
        Else
            fnm = pubWorkDir & "mf_temp_ppt.wmf"
        End If
        If Len(Dir(fnm)) Then Kill(fnm)
        Dim hFile As Integer = FreeFile()
        FileOpen(hFile, fnm, OpenMode.Binary)

        FilePut(hFile, b)

        FileClose(hFile)

        With outPPTSlide.Shapes.AddPicture(FileName:=fnm, LinkToFile:=0, SaveWithDocument:=-1, Left:=x, Top:=y)
            .LockAspectRatio = 0
            Select Case pDir
                Case 0
                    .Width = nWidth
                    .Height = nHeight
                Case 1
                    .Width = nWidth
                    .Height = nHeight
                    .Flip(1)
                Case 2
                    .Width = nWidth
                    .Height = nHeight
                    .Flip(0)
                Case 3
                    .Width = nWidth
                    .Height = nHeight
                    .Rotation = 180
                Case 16, 51
                    .Left = .Left + (nWidth - nHeight) / 2
                    .Top = .Top + (nHeight - nWidth) / 2
                    .Width = nHeight
                    .Height = nWidth
                    .Rotation = 90
                Case 17, 50
                    .Left = .Left + (nWidth - nHeight) / 2
                    .Top = .Top + (nHeight - nWidth) / 2
                    .Width = nHeight
                    .Height = nWidth
                    .Rotation = 90
                    .Flip(1)
                Case 18, 49
                    .Left = .Left + (nWidth - nHeight) / 2
                    .Top = .Top + (nHeight - nWidth) / 2
                    .Width = nHeight
                    .Height = nWidth
                    .Rotation = 90
                    .Flip(0)
                Case 19, 48
                    .Left = .Left + (nWidth - nHeight) / 2
                    .Top = .Top + (nHeight - nWidth) / 2
                    .Width = nHeight
                    .Height = nWidth
                    .Rotation = 270
            End Select
        End With

        Kill(fnm)

    End Sub

    ''' <summary>
    ''' VBFixedArray(2) declares three elements, but the array stays Nothing until Initialize runs
    ''' ReDim. Initialize must run before the structure is marshalled.
    ''' </summary>
    Private Structure DIBSECTION
        Dim dsBm As tagBITMAP
        Dim dsBmih As BITMAPINFOHEADER
        <VBFixedArray(2)> Dim dsBitfields() As Integer
        Dim dshSection As Integer
        Dim dsOffset As Integer

        Public Sub Initialize()
            ReDim dsBitfields(2)

        End Sub

    End Structure

    Private Structure BITMAPINFO
        Dim bmiHeader As BITMAPINFOHEADER
        <VBFixedArray(255)> Dim bmiColors() As Integer
        Public Sub Initialize()
            ReDim bmiColors(255)
        End Sub
    End Structure

    ''' <summary>
    ''' Inside this class, an unqualified BITMAPINFOHEADER means this private 40-byte layout. The
    ''' code elsewhere names imgctl.BITMAPINFOHEADER or modMain.tagBITMAPINFOHEADER explicitly.
    ''' </summary>
    Private Structure BITMAPINFOHEADER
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
    ''' Has 24 bytes with bmType first, which is why callers pass bm.bmType ByRef together with
    ''' Len(bm) to fill it in one call.
    ''' </summary>
    Private Structure tagBITMAP
        Dim bmType As Integer
        Dim bmWidth As Integer
        Dim bmHeight As Integer
        Dim bmWidthBytes As Integer
        Dim bmPlanes As Short
        Dim bmBitsPixel As Short
        Dim bmBits As Integer
    End Structure
    ''' <summary>
    ''' Reads both bitmaps row by row as 32-bit pixels. Each source pixel equal to TransparentColor
    ''' is copied into the destination row, which is then written back. Both bitmaps are read with
    ''' the source's header, so they need matching dimensions.
    ''' </summary>
    Private Sub CopyBits(ByVal hdcRef As Integer, ByVal hbmDest As Integer, ByVal hbmSrc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal TransparentColor As Integer)

        ' Retrieve source bitmap definition and bits.
        Dim bmi As modMain.tagBITMAPINFOHEADER
        bmi.biSize = Len(bmi)
        GetDIBits(hdcRef, hbmSrc, 0&, 0&, 0, bmi, DIB_RGB_COLORS)

        Dim cx As Integer
        Dim cy As Integer
        cx = bmi.biWidth
        cy = bmi.biHeight

        If cx <= 0 Or cy <= 0 Then
            Exit Sub
        End If

        bmi.biBitCount = 32
        bmi.biCompression = BI_RGB
        Dim Dots(cx - 1) As modImgExtn.tagBGRA
        Dim Sours(cx - 1) As modImgExtn.tagBGRA
        Dim x As Integer, y As Integer
        Dim rt As Integer, gt As Integer, bt As Integer
        ' TransparentColor is 0x00BBGGRR, so red is the low byte and blue the high byte. For
        ' example, 255 gives rt 255, gt 0 and bt 0.
        rt = TransparentColor And 255
        gt = (TransparentColor And 65280) >> 8
        bt = (TransparentColor And 16711680) >> 16

        For y = 0 To cy - 1
            If GetDIBits(hdcRef, hbmDest, y, 1&, Dots(0), bmi, DIB_RGB_COLORS) Then
                If GetDIBits(hdcRef, hbmSrc, y, 1&, Sours(0), bmi, DIB_RGB_COLORS) Then
                    For x = 0 To cx - 1
                        If Sours(x).Red = rt AndAlso Sours(x).Green = gt AndAlso Sours(x).Blue = bt Then
                            Dots(x) = Sours(x)
                        End If

                    Next
                    SetDIBits(hdcRef, hbmDest, y, 1&, Dots(0), bmi, DIB_RGB_COLORS)
                End If
            End If
        Next

        Erase Dots
        Erase Sours


    End Sub
End Class
