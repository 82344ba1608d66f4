Option Strict Off
Option Explicit On

Module modEnumMf

    ''' <summary>
    ''' Snapshot of one mapping state: the window and viewport origin and extent plus the world
    ''' transform. Slot 0 holds the mapping set by the header record, and slots above it hold states
    ''' pushed by save records.
    ''' </summary>
    Private Structure DCBUFFER
        Dim WindowOrgX As Single
        Dim WindowOrgY As Single
        Dim WindowExtX As Single
        Dim WindowExtY As Single
        Dim ViewportOrgX As Single
        Dim ViewportOrgY As Single
        Dim ViewportExtX As Single
        Dim ViewportExtY As Single
        Dim Trans As XFORM
    End Structure

    ''' <summary>
    ''' Per-object drawing attributes built from pen, brush and font creation records. Pens fill the
    ''' Line fields, brushes the Fill fields and fonts the Char and Font fields; the other fields
    ''' keep whatever an earlier object in the same slot left there.
    ''' </summary>
    Private Structure DRAWPROP
        Dim ObjType As Integer
        Dim LineStyle As Integer
        Dim LineColor As Integer
        Dim LineWidth As Integer
        Dim FillStyle As Integer
        Dim FillColor As Integer
        Dim CharSet As Integer
        ''' <summary>
        ''' Raw font face bytes: 32 bytes, read later as UTF-16, so at most 16 characters of the
        ''' face name.
        ''' </summary>
        <VBFixedArray(32 - 1)> Dim FontName() As Byte
        Dim FontSize As Single
        Dim Bold As Boolean
        Dim Italic As Boolean
        Dim Underline As Boolean
        Dim FontEscapement As Single

        ''' <summary>
        ''' Allocates the fixed face-name buffer. A DRAWPROP whose FontName was never allocated
        ''' cannot take the byte copy done for font records, so every slot added to dp runs this
        ''' first.
        ''' </summary>
        Sub Initialize()
            ReDim FontName(31)
        End Sub

    End Structure

    ''' <summary>
    ''' Affine 2x3 matrix with the same field order as the GDI XFORM: six Singles, 24 bytes. That
    ''' byte count is why Len(xf) can be used to copy a transform straight out of a record and to
    ''' find the mode field that follows it.
    ''' </summary>
    Private Structure XFORM
        Dim eM11 As Single
        Dim eM12 As Single
        Dim eM21 As Single
        Dim eM22 As Single
        Dim eDx As Single
        Dim eDy As Single
    End Structure

    ''' <summary>
    ''' The first eight bytes of every metafile record: its type and its total size in bytes, header
    ''' included.
    ''' </summary>
    Private Structure EMRHEADER
        Dim iType As Integer
        Dim nSize As Integer
    End Structure

    Private Declare Function DPtoLP Lib "gdi32" (ByVal hdc As Integer, ByRef lpPoints As Integer, ByVal nPoints As Integer) As Integer
    Private Declare Sub lstrcpyA Lib "kernel32" (ByVal s As String, ByVal lp As Integer)
    Private Declare Sub lstrcpyW Lib "kernel32" (ByVal s As String, ByVal lp As Integer)
    Private Declare Function CreateDIBitmap Lib "gdi32" (ByVal hdc As Integer, ByVal lpBmih As Integer, ByVal dwInit As Integer, ByVal lpInit As Integer, ByVal lpBmi As Integer, ByVal dwUsage As Integer) As Integer
    Private Declare Function MultiByteToWideChar Lib "kernel32" (ByVal CodePage As Integer, ByVal dwFlags As Integer, ByVal lpMultiByteStr As Integer, ByVal cchMultiByte As Integer, ByVal lpWideCharStr As String, ByVal cchWideChar As Integer) As Integer
    ''' <summary>
    ''' Typed aliases of RtlMoveMemory and CombineTransform that let raw record bytes land directly
    ''' in the local structures.
    ''' </summary>
    Private Declare Function CombineTransform Lib "gdi32" (ByRef xfOut As XFORM, ByRef xfIn1 As XFORM, ByRef xfIn2 As XFORM) As Integer
    Private Declare Sub RtlMoveMemoryEmrFromPtr Lib "kernel32" Alias "RtlMoveMemory" (ByRef e As EMRHEADER, ByVal lpSrc As Integer, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemoryXFormFromPtr Lib "kernel32" Alias "RtlMoveMemory" (ByRef xf As XFORM, ByVal lpSrc As Integer, ByVal nBytes As Integer)

    ''' <summary>
    ''' Shape of the callback that enumeration calls once per record: record pointer, handle table
    ''' and table size, with pointers carried as 32-bit Integers.
    ''' </summary>
    Public Delegate Function EnumEnhMetaFileProcDelegate(ByVal hDC As Integer, ByVal lpHTable As Integer, ByVal lpEMFR As Integer, ByVal nObj As Integer, ByVal lpData As Integer) As Integer

    ''' <summary>
    ''' Modes read from a modify-world-transform record; they choose how the record's matrix
    ''' combines with the current one.
    ''' </summary>
    Const MWT_IDENTITY As Short = 1
    Const MWT_LEFTMULTIPLY As Short = 2
    Const MWT_RIGHTMULTIPLY As Short = 3
    ''' <summary>
    ''' Record type codes compared against the type field of each record header in the Select Case
    ''' below.
    ''' </summary>
    Const EMR_HEADER As Short = 1
    Const EMR_POLYBEZIER As Short = 2
    Const EMR_POLYGON As Short = 3
    Const EMR_POLYLINE As Short = 4
    Const EMR_POLYBEZIERTO As Short = 5
    Const EMR_POLYLINETO As Short = 6
    Const EMR_POLYPOLYLINE As Short = 7
    Const EMR_POLYPOLYGON As Short = 8
    Const EMR_SETWINDOWEXTEX As Short = 9
    Const EMR_SETWINDOWORGEX As Short = 10
    Const EMR_SETVIEWPORTEXTEX As Short = 11
    Const EMR_SETVIEWPORTORGEX As Short = 12
    Const EMR_SETBRUSHORGEX As Short = 13
    Const EMR_EOF As Short = 14
    Const EMR_SETPIXELV As Short = 15
    Const EMR_SETMAPPERFLAGS As Short = 16
    Const EMR_SETMAPMODE As Short = 17
    Const EMR_SETBKMODE As Short = 18
    Const EMR_SETPOLYFILLMODE As Short = 19
    Const EMR_SETROP2 As Short = 20
    Const EMR_SETSTRETCHBLTMODE As Short = 21
    Const EMR_SETTEXTALIGN As Short = 22
    Const EMR_SETCOLORADJUSTMENT As Short = 23
    Const EMR_SETTEXTCOLOR As Short = 24
    Const EMR_SETBKCOLOR As Short = 25
    Const EMR_OFFSETCLIPRGN As Short = 26
    Const EMR_MOVETOEX As Short = 27
    Const EMR_SETMETARGN As Short = 28
    Const EMR_EXCLUDECLIPRECT As Short = 29
    Const EMR_INTERSECTCLIPRECT As Short = 30
    Const EMR_SCALEVIEWPORTEXTEX As Short = 31
    Const EMR_SCALEWINDOWEXTEX As Short = 32
    Const EMR_SAVEDC As Short = 33
    Const EMR_RESTOREDC As Short = 34
    Const EMR_SETWORLDTRANSFORM As Short = 35
    Const EMR_MODIFYWORLDTRANSFORM As Short = 36
    Const EMR_SELECTOBJECT As Short = 37
    Const EMR_CREATEPEN As Short = 38
    Const EMR_CREATEBRUSHINDIRECT As Short = 39
    Const EMR_DELETEOBJECT As Short = 40
    Const EMR_ANGLEARC As Short = 41
    Const EMR_ELLIPSE As Short = 42
    Const EMR_RECTANGLE As Short = 43
    Const EMR_ROUNDRECT As Short = 44
    Const EMR_ARC As Short = 45
    Const EMR_CHORD As Short = 46
    Const EMR_PIE As Short = 47
    Const EMR_SELECTPALETTE As Short = 48
    Const EMR_CREATEPALETTE As Short = 49
    Const EMR_SETPALETTEENTRIES As Short = 50
    Const EMR_RESIZEPALETTE As Short = 51
    Const EMR_REALIZEPALETTE As Short = 52
    Const EMR_EXTFLOODFILL As Short = 53
    Const EMR_LINETO As Short = 54
    Const EMR_ARCTO As Short = 55
    Const EMR_POLYDRAW As Short = 56
    Const EMR_SETARCDIRECTION As Short = 57
    Const EMR_SETMITERLIMIT As Short = 58
    Const EMR_BEGINPATH As Short = 59
    Const EMR_ENDPATH As Short = 60
    Const EMR_CLOSEFIGURE As Short = 61
    Const EMR_FILLPATH As Short = 62
    Const EMR_STROKEANDFILLPATH As Short = 63
    Const EMR_STROKEPATH As Short = 64
    Const EMR_FLATTENPATH As Short = 65
    Const EMR_WIDENPATH As Short = 66
    Const EMR_SELECTCLIPPATH As Short = 67
    Const EMR_ABORTPATH As Short = 68
    Const EMR_GDICOMMENT As Short = 70
    Const EMR_FILLRGN As Short = 71
    Const EMR_FRAMERGN As Short = 72
    Const EMR_INVERTRGN As Short = 73
    Const EMR_PAINTRGN As Short = 74
    Const EMR_EXTSELECTCLIPRGN As Short = 75
    Const EMR_BITBLT As Short = 76
    Const EMR_STRETCHBLT As Short = 77
    Const EMR_MASKBLT As Short = 78
    Const EMR_PLGBLT As Short = 79
    Const EMR_SETDIBITSTODEVICE As Short = 80
    Const EMR_STRETCHDIBITS As Short = 81
    Const EMR_EXTCREATEFONTINDIRECTW As Short = 82
    Const EMR_EXTTEXTOUTA As Short = 83
    Const EMR_EXTTEXTOUTW As Short = 84
    Const EMR_POLYBEZIER16 As Short = 85
    Const EMR_POLYGON16 As Short = 86
    Const EMR_POLYLINE16 As Short = 87
    Const EMR_POLYBEZIERTO16 As Short = 88
    Const EMR_POLYLINETO16 As Short = 89
    Const EMR_POLYPOLYLINE16 As Short = 90
    Const EMR_POLYPOLYGON16 As Short = 91
    Const EMR_POLYDRAW16 As Short = 92
    Const EMR_CREATEMONOBRUSH As Short = 93
    Const EMR_CREATEDIBPATTERNBRUSHPT As Short = 94
    Const EMR_EXTCREATEPEN As Short = 95
    Const EMR_POLYTEXTOUTA As Short = 96
    Const EMR_POLYTEXTOUTW As Short = 97
    Const EMR_ALPHABLEND As Short = 114
    Const EMR_TRANSPARENTBLT As Short = 116

    ''' <summary>
    ''' Object type tags stored in DRAWPROP.ObjType; pen-or-brush selection depends on these values.
    ''' </summary>
    Const OBJ_PEN As Short = 1
    Const OBJ_BRUSH As Short = 2
    Const OBJ_DC As Short = 3
    Const OBJ_METADC As Short = 4
    Const OBJ_PAL As Short = 5
    Const OBJ_FONT As Short = 6
    Const OBJ_BITMAP As Short = 7
    Const OBJ_REGION As Short = 8
    Const OBJ_METAFILE As Short = 9
    Const OBJ_MEMDC As Short = 10
    Const OBJ_EXTPEN As Short = 11
    Const OBJ_ENHMETADC As Short = 12
    Const OBJ_ENHMETAFILE As Short = 13
    Const USER_OBJ As Short = 17

    ''' <summary>
    ''' Point type bytes in a poly-draw record. A closing point carries the close flag added to its
    ''' line or Bezier flag, which gives 3 and 5 in the Select Case.
    ''' </summary>
    Const PT_CLOSEFIGURE As Integer = &H1
    Const PT_LINETO As Integer = &H2
    Const PT_BEZIERTO As Integer = &H4
    Const PT_MOVETO As Integer = &H6

    Const EMRTA_NOUPDATECP As Short = 0
    Const EMRTA_UPDATECP As Short = 1

    Const EMRTA_LEFT As Short = 0
    Const EMRTA_RIGHT As Short = 2
    Const EMRTA_CENTER As Short = 6

    Const EMRTA_TOP As Short = 0
    Const EMRTA_BOTTOM As Short = 8
    Const EMRTA_BASELINE As Short = 24

    ''' <summary>
    ''' Object table indexed by metafile handle plus 17. Stock objects are written at their own
    ''' small index (0 to 8), so they never collide with metafile handles.
    ''' </summary>
    Private dp() As DRAWPROP
    ''' <summary>
    ''' Stack of saved mapping states; db(0) is the base mapping from the header record and ndb is
    ''' the top index.
    ''' </summary>
    Private db() As DCBUFFER
    ''' <summary>
    ''' ndb is the current save depth into db. ndp is the number of dp slots allocated so far.
    ''' </summary>
    Private ndb, ndp As Integer

    ''' <summary>
    ''' Indexes into dp of the pen, brush and font in effect; each new shape copies its style from
    ''' these slots.
    ''' </summary>
    Private jPen As Integer
    Private jBrush As Integer
    Private jFont As Integer

    ''' <summary>
    ''' Text and fill settings from the set-text-color, text-align, background and poly-fill-mode
    ''' records, copied into shapes as they are built.
    ''' </summary>
    Private TextCol As Integer
    Private UpdateCP As Boolean
    Private BkMode As MfMake.BkModeConstants
    Private BkCol As Integer
    Private PfMode As MfMake.PolyFillConstants

    Private TextAln As TextAlignConstants

    ''' <summary>
    ''' Current drawing position, already converted to page coordinates, used as the start point of
    ''' line-to and poly-to records.
    ''' </summary>
    Private MoveToX, MoveToY As Single

    ''' <summary>
    ''' Last item of the open chain of connected segments. Setting it to Nothing ends the chain, so
    ''' the next segment starts a new figure.
    ''' </summary>
    Private PrevItem As MfMake


    ''' <summary>
    ''' Window origin and extent in effect right now, changed by the window records and restored
    ''' from db.
    ''' </summary>
    Private wExtX As Single
    Private wOrgX As Single
    Private wOrgY As Single
    Private wExtY As Single

    ''' <summary>
    ''' Viewport origin and extent in effect right now; together with the window values they make
    ''' the scale used by LogicalX and LogicalY.
    ''' </summary>
    Private vExtX As Single
    Private vOrgX As Single
    Private vOrgY As Single
    Private vExtY As Single

    ''' <summary>
    ''' Address of the first byte after the 8-byte record header, and the record's total size;
    ''' pLong, pInteger and pByte read through these and InRecord checks against them.
    ''' </summary>
    Private lpParam As Integer
    Private nRecSize As Integer

    ''' <summary>
    ''' GDI bitmap handle and wrapper for the most recent image record.
    ''' </summary>
    Private hBitmap As Integer
    Private mPic As MfPicture

    ''' <summary>
    ''' xf is the current world transform and xf2 the matrix from a modify record. jx and jy receive
    ''' each WorldTransform result before it goes to LogicalX and LogicalY.
    ''' </summary>
    Private xf, xf2 As XFORM
    Private jx, jy As Single

    ''' <summary>
    ''' Items produced between begin-path and end-path are also collected in cPath, so that
    ''' fill-path records can change them later.
    ''' </summary>
    Private cPath As MfPageObj
    Private bInPath As Boolean

    Private Const CBM_CREATEDIB As Integer = 2
    Private Const CBM_INIT As Integer = 4

    ''' <summary>
    ''' Set when Esc is seen during enumeration. The callback then returns 0, which makes
    ''' EnumEnhMetaFile stop.
    ''' </summary>
    Public EmfPasteCanceled As Boolean

    ''' <summary>
    ''' Resets the per-run state and allocates the first ten db slots. It must run before each
    ''' enumeration, because the EOF record releases db and only this method recreates it. Window,
    ''' viewport and transform values are set by the header record, not here.
    ''' </summary>
    Public Sub InitMetaFileProc()
        EmfPasteCanceled = False
        TextAln = TextAlignConstants.TA_HCENTER
        TextCol = 0
        UpdateCP = False
        BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
        BkCol = 0
        PfMode = MfMake.PolyFillConstants.PFM_ALTERNATE
        ndb = 0
        ndp = 0
        jPen = 0
        jBrush = 0
        jFont = 0
        ReDim db(9)
    End Sub

    'Offset and length are counted from the start of the current record
    Private Function InRecord(ByVal nOffset As Long, ByVal nBytes As Long) As Boolean
        ' Uses Long arithmetic so that a large offset plus length cannot overflow before the
        ' comparison. Example: the field at index 3 sits at record offset 20 and is 4 bytes long,
        ' so it passes only when the record is at least 24 bytes.
        InRecord = nOffset >= 0 AndAlso nBytes >= 0 AndAlso nOffset + nBytes <= nRecSize
    End Function

    ''' <summary>
    ''' Reads or writes 32-bit field nIndex after the header; the record offset is 8 + 4 * nIndex
    ''' because lpParam already skips the header. A field outside the record reads as 0, and writes
    ''' to it are ignored, so short records yield zeros rather than reading past their end.
    ''' </summary>
    Private Property pLong(ByVal nIndex As Integer) As Integer
        Get
            If InRecord(8 + 4L * nIndex, 4) Then
                RMMIntFromPtr(pLong, lpParam + 4 * nIndex, 4)
            Else
                pLong = 0
            End If
        End Get
        Set(ByVal Value As Integer)
            If InRecord(8 + 4L * nIndex, 4) Then
                RMMPtrFromInt(lpParam + 4 * nIndex, Value, 4)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 16-bit counterpart of pLong, indexed in 2-byte steps. Index 10 is byte 20 after the header
    ''' (record offset 28), which is where the points of the 16-bit poly records start.
    ''' </summary>
    Private Function pInteger(ByVal nIndex As Integer) As Short
        If InRecord(8 + 2L * nIndex, 2) Then
            Call RMMShortFromPtr(pInteger, lpParam + 2 * nIndex, 2)
        Else
            pInteger = 0
        End If
    End Function


    ''' <summary>
    ''' Reads the single byte at byte offset nIndex after the header, or 0 when it lies outside the
    ''' record.
    ''' </summary>
    Private Function pByte(ByVal nIndex As Integer) As Byte
        If InRecord(8 + CLng(nIndex), 1) Then
            Call RMMByteFromPtr(pByte, lpParam + nIndex, 1)
        Else
            pByte = 0
        End If
    End Function

    ''' <summary>
    ''' Maps an X value through the saved state at the top of the db stack into device space, then
    ''' back through the base mapping in db(0). At depth 0 the value passes through unchanged.
    ''' </summary>
    Private Function LogicalX2(ByVal lgx As Integer) As Single
        Static vPtX As Double
        If ndb = 0 Then
            LogicalX2 = lgx
        Else
            With db(ndb)
                vPtX = .ViewportOrgX + (lgx - .WindowOrgX) * .ViewportExtX / .WindowExtX
            End With
            With db(0)
                LogicalX2 = .WindowOrgX + (vPtX - .ViewportOrgX) * .WindowExtX / .ViewportExtX
            End With
        End If
    End Function

    Private Function LogicalY2(ByVal lgy As Integer) As Single
        Static vPtY As Double
        If ndb = 0 Then
            LogicalY2 = lgy
        Else
            With db(ndb)
                vPtY = .ViewportOrgY + (lgy - .WindowOrgY) * .ViewportExtY / .WindowExtY
            End With
            With db(0)
                LogicalY2 = .WindowOrgY + (vPtY - .ViewportOrgY) * .WindowExtY / .ViewportExtY
            End With
        End If
    End Function

    ''' <summary>
    ''' Converts a world-transformed X into page coordinates. It first applies the current
    ''' window-to-viewport scale, then inverts the base header mapping. Example: base mapping 100 to
    ''' 100 with origins 0, current window extent 1000 and viewport extent 100, x = 500 gives vPtX =
    ''' 50 and then 50.
    ''' </summary>
    Private Function LogicalX(ByVal lgx As Single) As Single
        Dim vPtX As Double
        vPtX = vOrgX + (lgx - wOrgX) * vExtX / wExtX
        With db(0)
            LogicalX = .WindowOrgX + (vPtX - .ViewportOrgX) * .WindowExtX / .ViewportExtX
        End With
    End Function

    Private Function LogicalY(ByVal lgy As Single) As Single
        Dim vPtY As Double
        vPtY = vOrgY + (lgy - wOrgY) * vExtY / wExtY
        With db(0)
            LogicalY = .WindowOrgY + (vPtY - .ViewportOrgY) * .WindowExtY / .ViewportExtY
        End With
    End Function

    ''' <summary>
    ''' The counter is Static, so it keeps rising across calls and across runs, and it skips names
    ''' already in mfPicCollection. Example: with the counter at 0 and p1.png taken, it tries p1,
    ''' then returns "p2.png".
    ''' </summary>
    Private Function FreePicName() As String
        Static nPicNameCount As Integer
        Do
            nPicNameCount += 1
        Loop While mfPicCollection.Contains("p" & nPicNameCount & ".png")
        FreePicName = "p" & nPicNameCount & ".png"
    End Function

    ''' <summary>
    ''' Per-record callback that turns each record into MfMake items, or into state changes for
    ''' later records. Shapes are built in world space, passed through WorldTransform and then
    ''' LogicalX and LogicalY, and styled from the current dp pen and brush slots. Records not
    ''' handled fall through unchanged.
    ''' </summary>
    Public Function EnhMetaFileProc(ByVal hDC As Integer, ByVal lpHTable As Integer, ByVal lpEMFR As Integer, ByVal nObj As Integer, ByVal lpData As Integer) As Integer

        Dim i, j, k, n, nPoints, nTypePos As Integer
        Dim sa() As Byte
        Dim sx() As Short
        Dim lRec() As Integer
        Dim psh As EMRHEADER
        Dim itype As Integer
        Dim EMRTA As Integer
        Dim item12 As MfMake
        Dim x0, y0, x1, y1 As Single
        Dim Pt0X, Pt1X As Single
        Dim MinStr As String
        Dim bUpdateWO As Boolean


        ' Grows dp so that handle index nObj - 1 plus the offset of 17 fits. Only the new slots
        ' are initialized, starting at the old upper bound + 1, or at 0 when dp was released by
        ' EOF.
        If nObj + 17 > ndp Then
            ndp = nObj + 17
            If dp IsNot Nothing Then i = UBound(dp) + 1 Else i = 0
            ReDim Preserve dp(ndp - 1)
            For j = i To ndp - 1
                dp(j).Initialize()
            Next j
        End If

        ' Copies the 8-byte header, then points lpParam at the record body and records its size
        ' for the bounds checks.
        Call RtlMoveMemoryEmrFromPtr(psh, lpEMFR, 8)
        lpParam = lpEMFR + 8
        nRecSize = psh.nSize

        itype = psh.iType
        Select Case itype

            ' The window and viewport records only store values. They affect coordinates through
            ' LogicalX and LogicalY for records that come after them.
            Case EMR_SETWINDOWORGEX
                wOrgX = pLong(0)
                wOrgY = pLong(1)

            Case EMR_SETWINDOWEXTEX
                wExtX = pLong(0)
                wExtY = pLong(1)

            Case EMR_SETVIEWPORTORGEX
                vOrgX = pLong(0)
                vOrgY = pLong(1)

            Case EMR_SETVIEWPORTEXTEX
                vExtX = pLong(0)
                vExtY = pLong(1)

            ' Scales the extents by the numerator/denominator pairs at fields 0/1 and 2/3.
            ' Example: an X extent of 200 with 3/2 becomes 300.
            Case EMR_SCALEWINDOWEXTEX
                wExtX = wExtX * pLong(0) / pLong(1)
                wExtY = wExtY * pLong(2) / pLong(3)

            Case EMR_SCALEVIEWPORTEXTEX
                vExtX = vExtX * pLong(0) / pLong(1)
                vExtY = vExtY * pLong(2) / pLong(3)

            ' Pushes the current mapping and transform. db grows by ten whenever the depth reaches
            ' a multiple of ten: at depth 10 the upper bound becomes 19, and slots 10 to 19 are
            ' cleared before use.
            Case EMR_SAVEDC
                ndb += 1
                If ndb Mod 10 = 0 Then
                    ReDim Preserve db(ndb + 9)
                    For j = ndb To ndb + 9
                        db(j) = New DCBUFFER
                    Next j
                End If
                With db(ndb)
                    .WindowOrgX = wOrgX
                    .WindowOrgY = wOrgY
                    .WindowExtX = wExtX
                    .WindowExtY = wExtY
                    .ViewportOrgX = vOrgX
                    .ViewportOrgY = vOrgY
                    .ViewportExtX = vExtX
                    .ViewportExtY = vExtY
                    .Trans = xf
                End With

            ' Pops one level per record and reloads that mapping and transform; at depth 0 it
            ' reloads the base header state instead of going below zero.
            Case EMR_RESTOREDC
                If ndb > 0 Then
                    ndb -= 1
                End If
                With db(ndb)
                    wOrgX = .WindowOrgX
                    wOrgY = .WindowOrgY
                    wExtX = .WindowExtX
                    wExtY = .WindowExtY
                    vOrgX = .ViewportOrgX
                    vOrgY = .ViewportOrgY
                    vExtX = .ViewportExtX
                    vExtY = .ViewportExtY
                    xf = .Trans
                End With

            ' The header's first four fields are the bounds rectangle. Both window and viewport
            ' become its size at origin 0 with an identity transform, so db(0) starts as a
            ' one-to-one mapping. Example: bounds 10,20,110,220 give extents 100 and 200.
            Case EMR_HEADER
                wOrgX = 0
                wOrgY = 0
                wExtX = pLong(2) - pLong(0)
                wExtY = pLong(3) - pLong(1)
                vOrgX = wOrgX
                vOrgY = wOrgY
                vExtX = wExtX
                vExtY = wExtY
                With xf
                    .eDx = 0
                    .eDy = 0
                    .eM11 = 1
                    .eM12 = 0
                    .eM21 = 0
                    .eM22 = 1
                End With
                ' db(0) is the base mapping that LogicalX and LogicalY invert; later mapping
                ' records change only the w and v fields, never this slot.
                With db(0)
                    .WindowOrgX = wOrgX
                    .WindowOrgY = wOrgY
                    .WindowExtX = wExtX
                    .WindowExtY = wExtY
                    .ViewportOrgX = vOrgX
                    .ViewportOrgY = vOrgY
                    .ViewportExtX = vExtX
                    .ViewportExtY = vExtY
                    .Trans = xf
                End With

            ' Field 0 is the pen's handle index, field 1 its style and field 2 its width, scaled
            ' by the transform's X factor; field 4 is the color.
            Case EMR_CREATEPEN
                With dp(17 + pLong(0))
                    .ObjType = OBJ_PEN
                    .LineStyle = pLong(1)
                    .LineWidth = CInt2(pLong(2) * xf.eM11)
                    .LineColor = pLong(4)
                End With


            ' The extended pen has a bitmap offset and size block before its style, so style,
            ' width and color are read from fields 5, 6 and 8. Only the low four bits of the style
            ' are kept.
            Case EMR_EXTCREATEPEN
                With dp(17 + pLong(0))
                    .ObjType = OBJ_PEN
                    .LineStyle = pLong(5) And &HF
                    .LineWidth = CInt2(pLong(6) * xf.eM11)
                    .LineColor = pLong(8)
                End With


            ' A style of 0 maps to FillStyle 0 and a style of 1 to FillStyle 1. Any other style
            ' adds the hatch index to 2: hatch 3 gives FillStyle 5.
            Case EMR_CREATEBRUSHINDIRECT
                With dp(17 + pLong(0))
                    .ObjType = OBJ_BRUSH
                    If pLong(1) = 0 Then
                        .FillStyle = 0
                    ElseIf pLong(1) = 1 Then
                        .FillStyle = 1
                    Else
                        .FillStyle = 2 + pLong(3)
                    End If
                    .FillColor = pLong(2)
                End With


            ' A set high bit marks a stock object: the low 31 bits are its stock index, and its
            ' slot is written on the spot. Otherwise the index is a metafile handle, and the
            ' slot's ObjType decides whether it becomes the current pen or brush.
            Case EMR_SELECTOBJECT
                j = pLong(0)
                If j And &H80000000 Then
                    j = j And &H7FFFFFFF
                    Select Case j

                        Case 0 'White Brush
                            With dp(j)
                                .FillColor = RGB(255, 255, 255)
                                .FillStyle = 0
                                .ObjType = 2
                            End With
                            jBrush = j

                        Case 1 'Ltgray Brush
                            With dp(j)
                                .FillColor = RGB(192, 192, 192)
                                .FillStyle = 0
                                .ObjType = 2
                            End With
                            jBrush = j

                        Case 2 'Gray Brush
                            With dp(j)
                                .FillColor = RGB(128, 128, 128)
                                .FillStyle = 0
                                .ObjType = 2
                            End With
                            jBrush = j

                        Case 3 'Dkgray Brush
                            With dp(j)
                                .FillColor = RGB(64, 64, 64)
                                .FillStyle = 0
                                .ObjType = 2
                            End With
                            jBrush = j

                        Case 4 'Black Brush
                            With dp(j)
                                .FillColor = RGB(0, 0, 0)
                                .FillStyle = 0
                                .ObjType = 2
                            End With
                            jBrush = j

                        Case 5 'Null Brush
                            With dp(j)
                                .FillColor = RGB(0, 0, 0)
                                .FillStyle = 1
                                .ObjType = 2
                            End With
                            jBrush = j

                        Case 6 'White Pen
                            With dp(j)
                                .LineColor = RGB(255, 255, 255)
                                .LineStyle = 0
                                .LineWidth = 1
                                .ObjType = 1
                            End With
                            jPen = j

                        Case 7 'Black Pen
                            With dp(j)
                                .LineColor = RGB(0, 0, 0)
                                .LineStyle = 0
                                .LineWidth = 1
                                .ObjType = 1
                            End With
                            jPen = j

                        Case 8 'Null Pen
                            With dp(j)
                                .LineColor = RGB(0, 0, 0)
                                .LineStyle = 5
                                .LineWidth = 1
                                .ObjType = 1
                            End With
                            jPen = j

                        Case Else
                            'Other Stock Object

                    End Select
                Else
                    ' Metafile handles live 17 slots up. Fonts, regions and bitmaps are not picked
                    ' up here; the font record itself sets jFont.
                    j += 17
                    Select Case dp(j).ObjType

                        Case OBJ_PEN
                            jPen = j
                            Exit Select

                        Case OBJ_BRUSH
                            jBrush = j
                            Exit Select

                        Case Else
                            'Region or Bitmap

                    End Select
                End If

            Case EMR_SELECTPALETTE
                'stock palette?

            Case EMR_DELETEOBJECT

            ' Field 4 is the point count, and the 16-bit X/Y pairs start at pInteger index 10. The
            ' To variants first add the current position, so their figure is joined to the
            ' previous one.
            Case EMR_POLYBEZIER16, EMR_POLYGON16, EMR_POLYLINE16, EMR_POLYBEZIERTO16, EMR_POLYLINETO16
                item12 = New MfMake
                With item12
                    If psh.iType = EMR_POLYBEZIERTO16 Or psh.iType = EMR_POLYLINETO16 Then
                        .AddData(MoveToX, MoveToY)
                    End If
                    nPoints = pLong(4)
                    j = 10
                    If psh.iType = EMR_POLYBEZIER16 Or psh.iType = EMR_POLYBEZIERTO16 Then
                        For i = 0 To nPoints - 1
                            Call WorldTransform(pInteger(j), pInteger(j + 1), jx, jy)
                            .ForceAddData(LogicalX(jx), LogicalY(jy))
                            j += 2
                        Next i
                    Else
                        For i = 0 To nPoints - 1
                            Call WorldTransform(pInteger(j), pInteger(j + 1), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            j += 2
                        Next i
                    End If
                    Select Case psh.iType
                        Case EMR_POLYLINE16, EMR_POLYLINETO16
                            .FigType = FigTypeConstants.FIG_LINE
                        ' Adds the first point again to close the polygon explicitly.
                        Case EMR_POLYGON16
                            .FigType = FigTypeConstants.FIG_LINE
                            Call WorldTransform(pInteger(10), pInteger(11), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            .Closed = True
                        Case EMR_POLYBEZIER16, EMR_POLYBEZIERTO16
                            .FigType = FigTypeConstants.FIG_CURVE
                            .SetFundTypeBezier()
                    End Select
                    .CalcPoints(False)
                    .LineColor = dp(jPen).LineColor
                    .LineWidth = dp(jPen).LineWidth
                    .LineStyle = dp(jPen).LineStyle
                    .FillColor = dp(jBrush).FillColor
                    .FillStyle = dp(jBrush).FillStyle
                    .PolyFillMode = PfMode
                    .Selected = True
                End With
                Call AddMfItem(item12)

                ' While a path is open the item also goes into cPath, so fill records can restyle
                ' it.
                If bInPath Then
                    cPath.Add(item12, Nothing, Nothing, Nothing)
                End If

                ' Stand-alone shapes end the chain. The To variants link to the previous item and
                ' move the current position to their last point, so the next line-to continues
                ' from there.
                Select Case psh.iType
                    Case EMR_POLYLINE16, EMR_POLYGON16, EMR_POLYBEZIER16
                        PrevItem = Nothing
                    Case EMR_POLYLINETO16, EMR_POLYBEZIERTO16
                        If Not PrevItem Is Nothing Then
                            PrevItem.MfNext = item12
                            item12.MfPrev = PrevItem
                        End If
                        j = item12.DataCount - 1
                        MoveToX = item12.DataX(j)
                        MoveToY = item12.DataY(j)
                        PrevItem = item12
                End Select


            ' Same as the 16-bit case, but with 32-bit points starting at pLong index 5.
            Case EMR_POLYBEZIER, EMR_POLYGON, EMR_POLYLINE, EMR_POLYBEZIERTO, EMR_POLYLINETO
                item12 = New MfMake
                With item12
                    If psh.iType = EMR_POLYBEZIERTO Or psh.iType = EMR_POLYLINETO Then
                        .AddData(MoveToX, MoveToY)
                    End If
                    nPoints = pLong(4)
                    j = 5
                    If psh.iType = EMR_POLYBEZIER Or psh.iType = EMR_POLYBEZIERTO Then
                        For i = 0 To nPoints - 1
                            Call WorldTransform(pLong(j), pLong(j + 1), jx, jy)
                            .ForceAddData(LogicalX(jx), LogicalY(jy))
                            j += 2
                        Next i
                    Else
                        For i = 0 To nPoints - 1
                            Call WorldTransform(pLong(j), pLong(j + 1), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            j += 2
                        Next i
                    End If
                    Select Case psh.iType
                        Case EMR_POLYLINE, EMR_POLYLINETO
                            .FigType = FigTypeConstants.FIG_LINE
                        Case EMR_POLYGON
                            .FigType = FigTypeConstants.FIG_LINE
                            Call WorldTransform(pLong(5), pLong(6), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            .Closed = True
                        Case EMR_POLYBEZIER, EMR_POLYBEZIERTO
                            .FigType = FigTypeConstants.FIG_CURVE
                            .SetFundTypeBezier()
                    End Select
                    .CalcPoints(False)
                    .LineColor = dp(jPen).LineColor
                    .LineWidth = dp(jPen).LineWidth
                    .LineStyle = dp(jPen).LineStyle
                    .FillColor = dp(jBrush).FillColor
                    .FillStyle = dp(jBrush).FillStyle
                    .PolyFillMode = PfMode
                    .Selected = True
                End With
                Call AddMfItem(item12)

                If bInPath Then
                    cPath.Add(item12, Nothing, Nothing, Nothing)
                End If

                Select Case psh.iType
                    Case EMR_POLYLINE, EMR_POLYGON, EMR_POLYBEZIER
                        PrevItem = Nothing
                    Case EMR_POLYLINETO, EMR_POLYBEZIERTO
                        If Not PrevItem Is Nothing Then
                            PrevItem.MfNext = item12
                            item12.MfPrev = PrevItem
                        End If
                        j = item12.DataCount - 1
                        MoveToX = item12.DataX(j)
                        MoveToY = item12.DataY(j)
                        PrevItem = item12
                End Select

            ' Field 4 here is the number of polygons, not points. Field 5 is the total point
            ' count, fields 6 onward give each polygon's point count, and the points follow those
            ' counts.
            Case EMR_POLYPOLYGON16
                nPoints = pLong(4)
                ' With more than one polygon the children are grouped under a parent that shares
                ' their style. A single polygon stays selected by itself, as the Selected
                ' assignment below shows.
                If nPoints > 1 Then
                    PrevItem = New MfMake
                    With PrevItem
                        .FigType = FigTypeConstants.FIG_GROUP
                        .FundType = "polypolygon"
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .FillColor = dp(jBrush).FillColor
                        .FillStyle = dp(jBrush).FillStyle
                        .PolyFillMode = PfMode
                        .Selected = True
                    End With
                End If
                ' Points begin just after the count list, at 32-bit index 6 + polygon count, which
                ' is 16-bit index (6 + count) * 2. Example: with 3 polygons the points start at
                ' pInteger index 18.
                j = (6 + nPoints) * 2
                For n = 1 To nPoints
                    item12 = New MfMake
                    With item12
                        .FigType = FigTypeConstants.FIG_LINE
                        k = pLong(5 + n)
                        For i = 1 To k
                            Call WorldTransform(pInteger(j), pInteger(j + 1), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            j += 2
                        Next i
                        .AddData(.DataX(0), .DataY(0))
                        .Closed = True
                        .CalcPoints(False)
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .FillColor = dp(jBrush).FillColor
                        .FillStyle = dp(jBrush).FillStyle
                        .PolyFillMode = PfMode
                        .Selected = nPoints = 1
                    End With
                    Call AddMfItem(item12)

                    If bInPath Then
                        cPath.Add(item12, Nothing, Nothing, Nothing)
                    End If

                    If nPoints > 1 Then
                        PrevItem.Children.Add(item12, Nothing, Nothing, Nothing)
                        item12.MfParent = PrevItem
                    End If
                Next n
                ' The group is added only after all its children, once its range has been computed
                ' from them. PrevItem is cleared afterwards so no chain crosses into the group.
                If nPoints > 1 Then
                    PrevItem.GetChildrenRange()
                    PrevItem.CalcPoints(False)
                    Call AddMfItem(PrevItem)
                End If
                PrevItem = Nothing

            Case EMR_POLYPOLYGON
                nPoints = pLong(4)
                If nPoints > 1 Then
                    PrevItem = New MfMake
                    With PrevItem
                        .FigType = FigTypeConstants.FIG_GROUP
                        .FundType = "polypolygon"
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .FillColor = dp(jBrush).FillColor
                        .FillStyle = dp(jBrush).FillStyle
                        .PolyFillMode = PfMode
                        .Selected = True
                    End With
                End If
                j = (6 + nPoints)
                For n = 1 To nPoints
                    item12 = New MfMake
                    With item12
                        .FigType = FigTypeConstants.FIG_LINE
                        k = pLong(5 + n)
                        For i = 1 To k
                            Call WorldTransform(pLong(j), pLong(j + 1), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            j += 2
                        Next i
                        .AddData(.DataX(0), .DataY(0))
                        .Closed = True
                        .CalcPoints(False)
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .FillColor = dp(jBrush).FillColor
                        .FillStyle = dp(jBrush).FillStyle
                        .PolyFillMode = PfMode
                        .Selected = nPoints = 1
                    End With
                    Call AddMfItem(item12)

                    If bInPath Then
                        cPath.Add(item12, Nothing, Nothing, Nothing)
                    End If

                    If nPoints > 1 Then
                        PrevItem.Children.Add(item12, Nothing, Nothing, Nothing)
                        item12.MfParent = PrevItem
                    End If
                Next n
                If nPoints > 1 Then
                    PrevItem.GetChildrenRange()
                    PrevItem.CalcPoints(False)
                    Call AddMfItem(PrevItem)
                End If
                PrevItem = Nothing

            ' Same layout as the poly-polygon records, but the children stay open and take only
            ' pen style; the brush is applied to the group only.
            Case EMR_POLYPOLYLINE
                nPoints = pLong(4)
                If nPoints > 1 Then
                    PrevItem = New MfMake
                    With PrevItem
                        .FigType = FigTypeConstants.FIG_GROUP
                        .FundType = ""
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .FillColor = dp(jBrush).FillColor
                        .FillStyle = dp(jBrush).FillStyle
                        .PolyFillMode = PfMode
                        .Selected = True
                    End With
                End If
                j = (6 + nPoints)
                For n = 1 To nPoints
                    item12 = New MfMake
                    With item12
                        .FigType = FigTypeConstants.FIG_LINE
                        k = pLong(5 + n)
                        For i = 1 To k
                            Call WorldTransform(pLong(j), pLong(j + 1), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            j += 2
                        Next i
                        .CalcPoints(False)
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .Selected = nPoints = 1
                    End With
                    Call AddMfItem(item12)

                    If bInPath Then
                        cPath.Add(item12, Nothing, Nothing, Nothing)
                    End If

                    If nPoints > 1 Then
                        PrevItem.Children.Add(item12, Nothing, Nothing, Nothing)
                        item12.MfParent = PrevItem
                    End If
                Next n
                If nPoints > 1 Then
                    PrevItem.GetChildrenRange()
                    PrevItem.CalcPoints(False)
                    Call AddMfItem(PrevItem)
                End If
                PrevItem = Nothing

            Case EMR_POLYPOLYLINE16
                nPoints = pLong(4)
                If nPoints > 1 Then
                    PrevItem = New MfMake
                    With PrevItem
                        .FigType = FigTypeConstants.FIG_GROUP
                        .FundType = ""
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .FillColor = dp(jBrush).FillColor
                        .FillStyle = dp(jBrush).FillStyle
                        .PolyFillMode = PfMode
                        .Selected = True
                    End With
                End If
                j = (6 + nPoints) * 2
                For n = 1 To nPoints
                    item12 = New MfMake
                    With item12
                        .FigType = FigTypeConstants.FIG_LINE
                        k = pLong(5 + n)
                        For i = 1 To k
                            Call WorldTransform(pInteger(j), pInteger(j + 1), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            j += 2
                        Next i
                        .CalcPoints(False)
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .Selected = nPoints = 1
                    End With
                    Call AddMfItem(item12)

                    If bInPath Then
                        cPath.Add(item12, Nothing, Nothing, Nothing)
                    End If

                    If nPoints > 1 Then
                        PrevItem.Children.Add(item12, Nothing, Nothing, Nothing)
                        item12.MfParent = PrevItem
                    End If
                Next n
                If nPoints > 1 Then
                    PrevItem.GetChildrenRange()
                    PrevItem.CalcPoints(False)
                    Call AddMfItem(PrevItem)
                End If
                PrevItem = Nothing

            ' Points start at field 5, and the type bytes follow all points at byte (5 + 2 *
            ' count) * 4. Example: 4 points put the types at byte 52 after the header.
            Case EMR_POLYDRAW
                j = 5
                nTypePos = (5 + 2 * pLong(4)) * 4
                For n = 1 To pLong(4)
                    EMRTA = pByte(nTypePos)
                    nTypePos += 1

                    ' A move-to starts a new item. Line and Bezier points add to it, and the
                    ' closing types finish, style and add it, then clear item12.
                    Select Case EMRTA
                        Case PT_MOVETO
                            item12 = New MfMake
                            Call WorldTransform(pLong(j), pLong(j + 1), jx, jy)
                            item12.AddData(LogicalX(jx), LogicalY(jy))
                            j += 2

                        Case PT_LINETO, PT_BEZIERTO

                            Call WorldTransform(pLong(j), pLong(j + 1), jx, jy)
                            item12.AddData(LogicalX(jx), LogicalY(jy))
                            j += 2

                        Case PT_CLOSEFIGURE + PT_LINETO
                            Call WorldTransform(pLong(j), pLong(j + 1), jx, jy)
                            With item12
                                .FigType = FigTypeConstants.FIG_LINE
                                .AddData(LogicalX(jx), LogicalY(jy))
                                j += 2
                                .AddData(.DataX(0), .DataY(0))
                                .Closed = True
                                .CalcPoints(False)
                                .LineColor = dp(jPen).LineColor
                                .LineWidth = dp(jPen).LineWidth
                                .LineStyle = dp(jPen).LineStyle
                                .FillColor = dp(jBrush).FillColor
                                .FillStyle = dp(jBrush).FillStyle
                                .PolyFillMode = PfMode
                                .Selected = True
                            End With
                            Call AddMfItem(item12)

                            item12 = Nothing

                        Case PT_CLOSEFIGURE + PT_BEZIERTO
                            Call WorldTransform(pLong(j), pLong(j + 1), jx, jy)
                            With item12
                                .FigType = FigTypeConstants.FIG_CURVE
                                .FundType = "bezier"
                                .AddData(LogicalX(jx), LogicalY(jy))
                                j += 2
                                .AddData(.DataX(0), .DataY(0))
                                .Closed = True
                                .CalcPoints(False)
                                .LineColor = dp(jPen).LineColor
                                .LineWidth = dp(jPen).LineWidth
                                .LineStyle = dp(jPen).LineStyle
                                .FillColor = dp(jBrush).FillColor
                                .FillStyle = dp(jBrush).FillStyle
                                .PolyFillMode = PfMode
                                .Selected = True
                            End With
                            Call AddMfItem(item12)

                            item12 = Nothing


                    End Select
                Next n
                ' A figure still open when the points run out is finished according to the type of
                ' the last point read, and then added.
                If item12 IsNot Nothing Then
                    If EMRTA = PT_LINETO Then
                        With item12
                            .FigType = FigTypeConstants.FIG_LINE
                            .CalcPoints(False)
                            .LineColor = dp(jPen).LineColor
                            .LineWidth = dp(jPen).LineWidth
                            .LineStyle = dp(jPen).LineStyle
                            .Selected = True
                        End With
                    ElseIf EMRTA = PT_BEZIERTO Then
                        With item12
                            .FigType = FigTypeConstants.FIG_CURVE
                            .FundType = "bezier"
                            .CalcPoints(False)
                            .LineColor = dp(jPen).LineColor
                            .LineWidth = dp(jPen).LineWidth
                            .LineStyle = dp(jPen).LineStyle
                            .Selected = True
                        End With
                    End If
                    Call AddMfItem(item12)
                    item12 = Nothing
                End If
                PrevItem = Nothing

            ' Extends the previous open, unclosed line item when there is one; otherwise a new
            ' two-point segment is made from the current position. bUpdateWO records which of the
            ' two branches ran.
            Case EMR_LINETO
                bUpdateWO = False
                If Not PrevItem Is Nothing Then
                    item12 = PrevItem
                    If (item12.FigType = FigTypeConstants.FIG_LINE) And (Not item12.Closed) Then
                        Call WorldTransform(pLong(0), pLong(1), jx, jy)
                        item12.AddData(LogicalX(jx), LogicalY(jy))
                        item12.CalcPoints(False)
                        item12.LineColor = dp(jPen).LineColor
                        item12.LineWidth = dp(jPen).LineWidth
                        item12.LineStyle = dp(jPen).LineStyle
                        item12.FillColor = dp(jBrush).FillColor
                        item12.FillStyle = dp(jBrush).FillStyle
                        item12.PolyFillMode = PfMode
                        item12.Selected = True
                        j = item12.DataCount - 1
                        MoveToX = item12.DataX(j)
                        MoveToY = item12.DataY(j)
                        bUpdateWO = True
                    End If
                    item12 = Nothing
                End If
                ' A new segment is linked after PrevItem and becomes the chain tail, so a
                ' following close-figure can find the chain head.
                If Not bUpdateWO Then
                    item12 = New MfMake
                    With item12
                        .FigType = FigTypeConstants.FIG_LINE
                        .AddData(MoveToX, MoveToY)
                        Call WorldTransform(pLong(0), pLong(1), jx, jy)
                        .AddData(LogicalX(jx), LogicalY(jy))
                        .CalcPoints(False)
                        .LineColor = dp(jPen).LineColor
                        .LineWidth = dp(jPen).LineWidth
                        .LineStyle = dp(jPen).LineStyle
                        .FillColor = dp(jBrush).FillColor
                        .FillStyle = dp(jBrush).FillStyle
                        .PolyFillMode = PfMode
                        .Selected = True
                    End With
                    Call AddMfItem(item12)

                    If bInPath Then
                        cPath.Add(item12, Nothing, Nothing, Nothing)
                    End If

                    If Not PrevItem Is Nothing Then
                        PrevItem.MfNext = item12
                        item12.MfPrev = PrevItem
                    End If
                    j = item12.DataCount - 1
                    MoveToX = item12.DataX(j)
                    MoveToY = item12.DataY(j)
                    PrevItem = item12
                End If

            ' Stores the position already in page coordinates and ends the chain, so the next
            ' line-to starts a new figure.
            Case EMR_MOVETOEX
                Call WorldTransform(pLong(0), pLong(1), jx, jy)
                MoveToX = LogicalX(jx)
                MoveToY = LogicalY(jy)
                PrevItem = Nothing

            ' A new collection per path, so fill records act only on items from the most recent
            ' path.
            Case EMR_BEGINPATH
                bInPath = True
                cPath = New MfPageObj
                PrevItem = Nothing

            Case EMR_ENDPATH
                bInPath = False
                PrevItem = Nothing

            ' Only chain heads (items with no predecessor) are closed and get an invisible
            ' outline, so each connected figure is filled once without a stroke.
            Case EMR_FILLPATH
                For Each item12 In cPath
                    If item12.MfPrev Is Nothing Then
                        item12.LineStyle = LineStyleConstants.Invisible
                        item12.Closed = True
                    End If
                Next

            ' Same as fill-path, but the outline keeps its pen style.
            Case EMR_STROKEANDFILLPATH
                For Each item12 In cPath
                    If item12.MfPrev Is Nothing Then
                        item12.Closed = True
                    End If
                Next

            ' Closes the current chain by going back to the first point of its head. A closing
            ' segment is added only when the current position differs from that point.
            Case EMR_CLOSEFIGURE
                If Not PrevItem Is Nothing Then
                    With PrevItem.MfHead
                        x0 = .DataX(0)
                        y0 = .DataY(0)
                    End With
                    If (MoveToX <> x0) Or (MoveToY <> y0) Then
                        item12 = New MfMake
                        With item12
                            .FigType = FigTypeConstants.FIG_LINE
                            .AddData(MoveToX, MoveToY)
                            .AddData(x0, y0)
                            .CalcPoints(False)
                            .LineColor = dp(jPen).LineColor
                            .LineWidth = dp(jPen).LineWidth
                            .LineStyle = dp(jPen).LineStyle
                            .FillColor = dp(jBrush).FillColor
                            .FillStyle = dp(jBrush).FillStyle
                            .PolyFillMode = PfMode
                            .Selected = True
                        End With
                        Call AddMfItem(item12)
                        PrevItem.MfNext = item12
                        item12.MfPrev = PrevItem
                    End If
                    PrevItem.MfHead.Closed = True
                    PrevItem.MfHead.CalcPoints(False)
                    PrevItem = Nothing
                End If

            ' All four corners of the box are transformed one by one, so under a rotating
            ' transform they keep their true positions instead of being rebuilt from two points.
            Case EMR_ELLIPSE, EMR_RECTANGLE
                item12 = New MfMake
                With item12
                    Call WorldTransform(pLong(0), pLong(1), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(2), pLong(1), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(2), pLong(3), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(0), pLong(3), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    If psh.iType = EMR_RECTANGLE Then
                        .FundType = "rect"
                    Else
                        .FundType = "ellipse"
                    End If
                    .CalcPoints(False)
                    .LineColor = dp(jPen).LineColor
                    .LineWidth = dp(jPen).LineWidth
                    .LineStyle = dp(jPen).LineStyle
                    .FillColor = dp(jBrush).FillColor
                    .FillStyle = dp(jBrush).FillStyle
                End With
                item12.Selected = True
                Call AddMfItem(item12)
                PrevItem = Nothing

            ' Fields 4 and 5 are the destination origin and fields 16 and 17 its size. The
            ' rectangle is invisible and unfilled, and carries the picture.
            Case EMR_STRETCHDIBITS
                item12 = New MfMake
                With item12
                    Call WorldTransform(pLong(4), pLong(5), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4) + pLong(16), pLong(5), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4) + pLong(16), pLong(5) + pLong(17), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4), pLong(5) + pLong(17), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = "rect"
                    .CalcPoints(False)
                    .LineColor = 0
                    .LineWidth = 1
                    .LineStyle = LineStyleConstants.Invisible
                    .FillColor = 0
                    .FillStyle = FillStyleConstants.FSTransparent
                    .Isotropic = False
                End With
                item12.Selected = True
                Call AddMfItem(item12)
                PrevItem = Nothing
                ' Fields 10 to 13 are the header and bits offsets and sizes, counted from the
                ' start of the record. The bitmap is made only when both blocks lie inside it.
                If InRecord(pLong(10), pLong(11)) AndAlso InRecord(pLong(12), pLong(13)) Then
                    Using dc = My.Forms.frmMain.CreateGraphics
                        ' The DIB header doubles as the info block. Field 14 is the color usage.
                        ' The form's device context is released right after the call.
                        hBitmap = CreateDIBitmap(dc.GetHdc.ToInt32, lpEMFR + pLong(10), CBM_INIT, lpEMFR + pLong(12), lpEMFR + pLong(10), pLong(14))
                        dc.ReleaseHdc()
                    End Using
                Else
                    hBitmap = 0
                End If
                If hBitmap <> 0 Then
                    mPic = New MfPicture
                    mPic.CreateFromBitmap(hBitmap, FreePicName)
                    ' The item refers to the picture only when it received a name, and the picture
                    ' is stored under that name.
                    If Len(mPic.PictureName) > 0 Then
                        item12.PictureName = mPic.PictureName
                        mfPicCollection.Add(mPic, mPic.PictureName)
                    End If
                End If


            ' Here the destination size is at fields 6 and 7. The source usage, header and bits
            ' are at fields 18 to 22, after the source transform and background color.
            Case EMR_BITBLT, EMR_STRETCHBLT
                item12 = New MfMake
                With item12
                    Call WorldTransform(pLong(4), pLong(5), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4) + pLong(6), pLong(5), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4) + pLong(6), pLong(5) + pLong(7), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4), pLong(5) + pLong(7), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = "rect"
                    .CalcPoints(False)
                    .LineColor = 0
                    .LineWidth = 1
                    .LineStyle = LineStyleConstants.Invisible
                    .FillColor = 0
                    .FillStyle = FillStyleConstants.FSTransparent
                    .Isotropic = False
                End With
                item12.Selected = True
                Call AddMfItem(item12)
                PrevItem = Nothing
                If InRecord(pLong(19), pLong(20)) AndAlso InRecord(pLong(21), pLong(22)) Then
                    Using dc = My.Forms.frmMain.CreateGraphics
                        hBitmap = CreateDIBitmap(dc.GetHdc.ToInt32, lpEMFR + pLong(19), CBM_INIT, lpEMFR + pLong(21), lpEMFR + pLong(19), pLong(18))
                        dc.ReleaseHdc()
                    End Using
                Else
                    hBitmap = 0
                End If
                If hBitmap <> 0 Then
                    mPic = New MfPicture
                    mPic.CreateFromBitmap(hBitmap, FreePicName)
                    If Len(mPic.PictureName) > 0 Then
                        item12.PictureName = mPic.PictureName
                        mfPicCollection.Add(mPic, mPic.PictureName)
                    End If
                End If

            ' Same layout as the blit case. Field 8 holds the blend parameters instead of a raster
            ' operation.
            Case EMR_ALPHABLEND
                item12 = New MfMake
                With item12
                    Call WorldTransform(pLong(4), pLong(5), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4) + pLong(6), pLong(5), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4) + pLong(6), pLong(5) + pLong(7), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4), pLong(5) + pLong(7), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = "rect"
                    .CalcPoints(False)
                    .LineColor = 0
                    .LineWidth = 1
                    .LineStyle = LineStyleConstants.Invisible
                    .FillColor = 0
                    .FillStyle = FillStyleConstants.FSTransparent
                    .Isotropic = False
                End With
                item12.Selected = True
                Call AddMfItem(item12)
                PrevItem = Nothing
                If InRecord(pLong(19), pLong(20)) AndAlso InRecord(pLong(21), pLong(22)) Then
                    Using dc = My.Forms.frmMain.CreateGraphics
                        hBitmap = CreateDIBitmap(dc.GetHdc.ToInt32, lpEMFR + pLong(19), CBM_INIT, lpEMFR + pLong(21), lpEMFR + pLong(19), pLong(18))
                        dc.ReleaseHdc()
                    End Using
                Else
                    hBitmap = 0
                End If
                If hBitmap <> 0 Then
                    mPic = New MfPicture
                    mPic.CreateFromBitmap(hBitmap, FreePicName)
                    If Len(mPic.PictureName) > 0 Then
                        item12.PictureName = mPic.PictureName
                        mfPicCollection.Add(mPic, mPic.PictureName)
                    End If
                End If
                ' Uses the blend parameters' third byte, the constant alpha (integer division
                ' binds tighter than Mod). Example: 0x00800000 gives 128, so AlphaInverse = 127.
                item12.AlphaInverse = 255 - pLong(8) \ 65536 Mod 256

            ' Same layout again; field 8 is taken as the color to treat as transparent.
            Case EMR_TRANSPARENTBLT
                item12 = New MfMake
                With item12
                    Call WorldTransform(pLong(4), pLong(5), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4) + pLong(6), pLong(5), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4) + pLong(6), pLong(5) + pLong(7), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(4), pLong(5) + pLong(7), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = "rect"
                    .CalcPoints(False)
                    .LineColor = 0
                    .LineWidth = 1
                    .LineStyle = LineStyleConstants.Invisible
                    .FillColor = 0
                    .FillStyle = FillStyleConstants.FSTransparent
                    .Isotropic = False
                End With
                item12.Selected = True
                Call AddMfItem(item12)
                PrevItem = Nothing
                If InRecord(pLong(19), pLong(20)) AndAlso InRecord(pLong(21), pLong(22)) Then
                    Using dc = My.Forms.frmMain.CreateGraphics
                        hBitmap = CreateDIBitmap(dc.GetHdc.ToInt32, lpEMFR + pLong(19), CBM_INIT, lpEMFR + pLong(21), lpEMFR + pLong(19), pLong(18))
                        dc.ReleaseHdc()
                    End Using
                Else
                    hBitmap = 0
                End If
                If hBitmap <> 0 Then
                    mPic = New MfPicture
                    mPic.CreateFromBitmap(hBitmap, FreePicName)
                    If Len(mPic.PictureName) > 0 Then
                        item12.PictureName = mPic.PictureName
                        mfPicCollection.Add(mPic, mPic.PictureName)
                    End If
                End If
                item12.UseTrpColor = True
                item12.TrpColor = pLong(8)

            ' Center and radii come from the box in fields 0 to 3, and the start and end points
            ' from fields 4 to 7. The item is a parametric unit circle stretched over the box.
            Case EMR_ARC, EMR_PIE, EMR_ARCTO
                x0 = (pLong(0) + pLong(2)) / 2
                y0 = (pLong(1) + pLong(3)) / 2
                x1 = Math.Abs(pLong(2) - pLong(0)) / 2
                y1 = Math.Abs(pLong(3) - pLong(1)) / 2
                ' Y is flipped and scaled by x1/y1 so each angle is measured on the unit circle
                ' that cos(t) and -sin(t) trace. Example: box 0,0,200,100 and end point (100,0)
                ' give im = 100 and re = 0, so the angle is pi/2.
                Pt0X = Atangent(-(pLong(5) - y0) * x1 / y1, pLong(4) - x0)
                Pt1X = Atangent(-(pLong(7) - y0) * x1 / y1, pLong(6) - x0)
                ' Keeps the sweep positive: a start of 3pi/2 and an end of pi/2 become 3pi/2 to
                ' 5pi/2.
                If Pt1X < Pt0X Then Pt1X += 2 * Math.PI
                item12 = New MfMake
                With item12
                    .FigType = FigTypeConstants.FIG_FUNC2
                    Call WorldTransform(pLong(0), pLong(1), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(2), pLong(1), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(2), pLong(3), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(0), pLong(3), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    .MinStr = Pt0X
                    .MaxStr = Pt1X
                    ' The number of sample points equals the sweep in whole degrees, for example
                    ' 90 for a quarter turn.
                    .PointStr = Int((Pt1X - Pt0X) * 180 / Math.PI)
                    .XFuncStr = "cos(t)"
                    .YFuncStr = "-sin(t)"
                    .LimX1Str = "-1"
                    .LimX2Str = "1"
                    .LimY1Str = "-1"
                    .LimY2Str = "1"
                    .AutoRange = False
                    .FuncRange()
                    .CalcPoints(False)
                    .LineColor = dp(jPen).LineColor
                    .LineWidth = dp(jPen).LineWidth
                    .LineStyle = dp(jPen).LineStyle
                    .FillColor = dp(jBrush).FillColor
                    .FillStyle = dp(jBrush).FillStyle
                    .Selected = True
                End With
                Call AddMfItem(item12)

                ' Arcs move the current position to the arc's end, so a following line-to
                ' continues from it. Pies add a two-line wedge from the end through the center to
                ' the start and close the arc.
                Select Case psh.iType

                    Case EMR_ARC, EMR_ARCTO
                        Call WorldTransform(x0 + x1 * Math.Cos(Pt1X), y0 - y1 * Math.Sin(Pt1X), jx, jy)
                        MoveToX = LogicalX(jx)
                        MoveToY = LogicalY(jy)
                        PrevItem = item12

                    Case EMR_PIE
                        'Item wedge for Pie
                        PrevItem = item12
                        item12 = New MfMake
                        PrevItem.MfNext = item12
                        item12.MfPrev = PrevItem
                        With item12
                            .FigType = FigTypeConstants.FIG_LINE
                            Call WorldTransform(x0 + x1 * Math.Cos(Pt1X), y0 - y1 * Math.Sin(Pt1X), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            Call WorldTransform(x0, y0, jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            Call WorldTransform(x0 + x1 * Math.Cos(Pt0X), y0 - y1 * Math.Sin(Pt0X), jx, jy)
                            .AddData(LogicalX(jx), LogicalY(jy))
                            .CalcPoints(False)
                            .LineColor = dp(jPen).LineColor
                            .LineWidth = dp(jPen).LineWidth
                            .LineStyle = dp(jPen).LineStyle
                            .FillColor = dp(jBrush).FillColor
                            .FillStyle = dp(jBrush).FillStyle
                            .Selected = True
                        End With

                        Call AddMfItem(item12)

                        PrevItem.Closed = True
                        PrevItem.CalcPoints(False)
                        PrevItem = Nothing

                    Case Else
                        'Do nothing

                End Select

            ' The corner radius is stored as a percentage of the shorter side. Example: box 100 by
            ' 200 with corner 20,40 gives 20 / 100 * 100 = 20.
            Case EMR_ROUNDRECT
                item12 = New MfMake
                With item12
                    Call WorldTransform(pLong(0), pLong(1), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(2), pLong(1), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(2), pLong(3), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    Call WorldTransform(pLong(0), pLong(3), jx, jy)
                    .AddData(LogicalX(jx), LogicalY(jy))
                    ' The width is compared with the height to choose which side and corner field
                    ' to use.
                    If Math.Abs(pLong(2) - pLong(0)) < Math.Abs(pLong(3) - pLong(1)) Then
                        .MinStr = pLong(4) / Math.Abs(pLong(2) - pLong(0)) * 100
                    Else
                        .MinStr = pLong(5) / Math.Abs(pLong(3) - pLong(1)) * 100
                    End If
                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                    .FundType = "rrect"
                    .CalcPoints(False)
                    .LineColor = dp(jPen).LineColor
                    .LineWidth = dp(jPen).LineWidth
                    .LineStyle = dp(jPen).LineStyle
                    .FillColor = dp(jBrush).FillColor
                    .FillStyle = dp(jBrush).FillStyle
                End With
                item12.Selected = True
                Call AddMfItem(item12)
                PrevItem = Nothing

            ' db and dp are released. dp is rebuilt on the next record by the growth check, but db
            ' only by InitMetaFileProc.
            Case EMR_EOF
                PrevItem = Nothing
                db = Nothing
                dp = Nothing

            Case EMR_SETBKMODE
                BkMode = pLong(0)

            Case EMR_SETBKCOLOR
                BkCol = pLong(0)

            Case EMR_SETPOLYFILLMODE
                PfMode = pLong(0)

            ' Copies the whole record body into lRec. Index 9 is the character count and index 10
            ' the string offset from the record start; the item rectangle uses the bounds in
            ' indexes 0 to 3.
            Case EMR_EXTTEXTOUTW
                nPoints = CInt2(psh.nSize / 4)
                ReDim lRec(nPoints - 1)
                Call RMMIntFromPtr(lRec(0), lpParam, Math.Max(psh.nSize - 8, 0))
                ' The string is used only when there are characters and all 2 * count UTF-16 bytes
                ' lie inside the record.
                If nPoints > 10 AndAlso lRec(9) > 0 AndAlso InRecord(lRec(10), 2L * lRec(9)) Then
                    nPoints = 2 * lRec(9)
                    ReDim sa(nPoints - 1)
                    ' Subtracting 8 turns the record-relative offset into an offset from lpParam.
                    Call RMMByteFromPtr(sa(0), lpParam + lRec(10) - 8, nPoints)
                    item12 = New MfMake
                    With item12
                        .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                        .FundType = "string"
                        jx = lRec(0)
                        jy = lRec(1)
                        .AddData(jx, jy)
                        jx = lRec(2)
                        jy = lRec(1)
                        .AddData(jx, jy)
                        jx = lRec(2)
                        jy = lRec(3)
                        .AddData(jx, jy)
                        jx = lRec(0)
                        jy = lRec(3)
                        .AddData(jx, jy)
                        .FillStyle = FillStyleConstants.FSTransparent
                        .LineStyle = LineStyleConstants.Invisible
                        .TextAlign = TextAln
                        .FontName = System.Text.Encoding.Unicode.GetString(dp(jFont).FontName)
                        ' The font height is scaled by 3/4 and by the current viewport-to-window Y
                        ' ratio. Example: height 16 with equal extents gives 12.
                        .FontSize = dp(jFont).FontSize * 3 / 4 * vExtY / wExtY
                        .FontBold = dp(jFont).Bold
                        .FontItalic = dp(jFont).Italic
                        .FontCharSet = dp(jFont).CharSet
                        .FontUnderline = dp(jFont).Underline
                        .FontEscapement = dp(jFont).FontEscapement
                        .TextColor = TextCol
                        .BkMode = BkMode
                        .BkColor = BkCol
                        ' Converts the UTF-16 bytes to a caption with markup: a literal "<"
                        ' becomes "<lt>", and characters outside the kept ranges become "<0xHH>"
                        ' or "<0uHHHH>" markers.
                        Select Case .FontCharSet
                            Case FontCharSetConstants.SYMBOL_CHARSET
                                MinStr = ""
                                ' Steps by 2 to take the low byte of each UTF-16 unit. Bytes 32 to
                                ' 127 and 160 to 191 are kept as characters; others become
                                ' "\0xHH>". Example: byte F0 becomes "\0xF0>".
                                For i = 0 To nPoints - 1 Step 2
                                    If 32 <= sa(i) And sa(i) <= 127 Then
                                        MinStr = MinStr & Chr(sa(i))
                                    ElseIf 160 <= sa(i) And sa(i) <= 191 Then
                                        MinStr = MinStr & Chr(sa(i))
                                    Else
                                        MinStr = MinStr & "\0x" & Hex(sa(i)) & ">"
                                    End If
                                Next i
                                ' Escapes real "<" characters before the markers are made, so
                                ' markers are never escaped. Left() keeps the "<" and "lt>"
                                ' follows it, and the next search starts past the insert.
                                i = 0
                                Do
                                    i = InStr(i + 1, MinStr, "<")
                                    If i = 0 Then Exit Do
                                    MinStr = Left(MinStr, i) & "lt>" & Mid(MinStr, i + 1)
                                Loop
                                ' Turns the backslash of each marker into "<", so "\0xF0>" ends as
                                ' "<0xF0>".
                                Do
                                    i = InStr(MinStr, "\0x")
                                    If i = 0 Then Exit Do
                                    Mid(MinStr, i, 1) = "<"
                                Loop
                                Exit Select

                            ' Reads whole 16-bit units: 32 to 127 as characters, below 256 as
                            ' "<0xHH>", above as "<0uHHHH>". Both marker kinds are finished only
                            ' after the "<" escape, as above.
                            Case FontCharSetConstants.ANSI_CHARSET
                                MinStr = ""
                                ReDim sx(CInt2(nPoints / 2 - 1))
                                RMMShortFromByte(sx(0), sa(0), nPoints)
                                For i = 0 To CInt2(nPoints / 2 - 1)
                                    If 32 <= sx(i) And sx(i) <= 127 Then
                                        MinStr = MinStr & Chr(sx(i))
                                    ElseIf sx(i) < 256 Then
                                        MinStr = MinStr & "\0x" & Hex(sx(i)) & ">"
                                    Else
                                        MinStr = MinStr & "\0u" & Hex(sx(i)) & ">"
                                    End If
                                Next i
                                i = 0
                                Do
                                    i = InStr(i + 1, MinStr, "<")
                                    If i = 0 Then Exit Do
                                    MinStr = Left(MinStr, i) & "lt>" & Mid(MinStr, i + 1)
                                Loop
                                Do
                                    i = InStr(MinStr, "\0x")
                                    If i = 0 Then Exit Do
                                    Mid(MinStr, i, 1) = "<"
                                Loop
                                Do
                                    i = InStr(MinStr, "\0u")
                                    If i = 0 Then Exit Do
                                    Mid(MinStr, i, 1) = "<"
                                Loop

                            ' Other character sets decode the UTF-16 text directly, with "<"
                            ' escaped only.
                            Case Else
                                MinStr = System.Text.Encoding.Unicode.GetString(sa)
                                i = 0
                                Do
                                    i = InStr(i + 1, MinStr, "<")
                                    If i = 0 Then Exit Do
                                    MinStr = Left(MinStr, i) & "lt>" & Mid(MinStr, i + 1)
                                Loop
                        End Select
                        .Caption = MinStr
                        .CalcPoints(False)
                        .Selected = True
                    End With
                    Call AddMfItem(item12)
                    PrevItem = Nothing
                End If

            ' lRec(0) is the handle index and the LOGFONT starts at lRec(1): height, width,
            ' escapement, orientation, weight. lRec(6) packs the italic, underline, strike-out and
            ' charset bytes, and the face name starts at lRec(8).
            Case EMR_EXTCREATEFONTINDIRECTW
                nPoints = CInt2(psh.nSize / 4)
                ReDim lRec(nPoints - 1)
                Call RMMIntFromPtr(lRec(0), lpParam, Math.Max(psh.nSize - 8, 0))
                ' The font becomes current as soon as it is created; a later select of the same
                ' handle does not change jFont.
                jFont = 17 + lRec(0)
                ReDim sa(3)
                ' Splits the packed byte field into bytes 0 to 3 for the italic, underline and
                ' charset flags.
                Call RMMByteFromInt(sa(0), lRec(6), 4)
                With dp(jFont)
                    .ObjType = OBJ_FONT
                    .Italic = sa(0)
                    .Underline = sa(1)
                    .CharSet = sa(3)
                    .FontSize = Math.Abs(lRec(1))
                    ' Weights above 400 count as bold. The escapement is stored in tenths, so 900
                    ' gives 90.
                    .Bold = lRec(5) > 400
                    .FontEscapement = lRec(3) / 10
                    ' Copies the first 32 name bytes (16 UTF-16 characters) only when lRec reaches
                    ' index 15, so the whole copy source is inside lRec.
                    If nPoints >= 16 Then
                        Call RMMByteFromInt(.FontName(0), lRec(8), 32)
                    End If
                End With

            Case EMR_SETTEXTCOLOR
                TextCol = pLong(0)

            ' Bit 1 selects updating the current position. The horizontal flags come from bits 2
            ' and 4, and the vertical flags from bits 8 and 16. Example: 30 gives horizontal and
            ' vertical center.
            Case EMR_SETTEXTALIGN
                i = pLong(0)
                If i And 1 Then
                    UpdateCP = True
                Else
                    UpdateCP = False
                End If
                If (i And 6) = 6 Then
                    TextAln = TextAlignConstants.TA_HCENTER
                ElseIf i And 2 Then
                    TextAln = TextAlignConstants.TA_RIGHT
                Else
                    TextAln = TextAlignConstants.TA_LEFT
                End If
                If (i And 24) = 24 Then
                    TextAln = TextAln Or TextAlignConstants.TA_VCENTER
                ElseIf i And 8 Then
                    TextAln = TextAln Or TextAlignConstants.TA_BOTTOM
                Else
                    TextAln = TextAln Or TextAlignConstants.TA_TOP
                End If

            ' A map mode change resets the world transform to identity.
            Case EMR_SETMAPMODE
                With xf
                    .eDx = 0
                    .eDy = 0
                    .eM11 = 1
                    .eM12 = 0
                    .eM21 = 0
                    .eM22 = 1
                End With

            Case EMR_SETMAPPERFLAGS

            Case EMR_SETSTRETCHBLTMODE

            Case EMR_SETARCDIRECTION

            Case EMR_SETROP2

            Case EMR_SETBRUSHORGEX
            'do nothing

            Case EMR_SETWORLDTRANSFORM
                ' Copies the 24-byte matrix straight from the record body.
                RtlMoveMemoryXFormFromPtr(xf, lpParam, Len(xf))

            ' The mode field follows the 24-byte matrix. Left multiply puts the record's matrix
            ' first and right multiply puts it second; any other mode value replaces the transform
            ' with the record's matrix.
            Case EMR_MODIFYWORLDTRANSFORM
                RtlMoveMemoryXFormFromPtr(xf2, lpParam, Len(xf2))
                i = 10
                RMMIntFromPtr(i, lpParam + Len(xf2), 4)
                If i = MWT_IDENTITY Then
                    With xf
                        .eM11 = 1
                        .eM12 = 0
                        .eM21 = 0
                        .eM22 = 1
                        .eDx = 0
                        .eDy = 0
                    End With
                ElseIf i = MWT_LEFTMULTIPLY Then
                    xf = MatrixMultiply(xf2, xf)
                ElseIf i = MWT_RIGHTMULTIPLY Then
                    xf = MatrixMultiply(xf, xf2)
                Else
                    xf = xf2
                End If

            Case Else
                'do nothing

        End Select

        ' Returning 1 asks for the next record. When Esc is down the function returns its default
        ' 0, which stops enumeration.
        If EscKeyDown() Then
            EmfPasteCanceled = True
        Else
            EnhMetaFileProc = 1
        End If

    End Function

    ''' <summary>
    ''' Angle of the vector (re, im) normalized to the range 0 to 2pi. Example: im = 1, re = -1
    ''' gives atan(-1) + pi = 3pi/4; im = -1, re = -1 gives -3pi/4, which becomes 5pi/4.
    ''' </summary>
    Private Function Atangent(ByVal im As Single, ByVal re As Single) As Single
        If re = 0 Then
            If im >= 0 Then
                Atangent = Math.PI / 2
            Else
                Atangent = -Math.PI / 2
            End If
        ElseIf re > 0 Then
            Atangent = Math.Atan(im / re)
        ElseIf im = 0 Then
            Atangent = Math.PI
        Else
            Atangent = Math.Atan(im / re) + Math.Sign(im) * Math.PI
        End If
        If Atangent < 0 Then Atangent += 2 * Math.PI
    End Function

    ''' <summary>
    ''' Delegates to CombineTransform, which applies X1 first and then X2.
    ''' </summary>
    Private Function MatrixMultiply(ByVal X1 As XFORM, ByVal X2 As XFORM) As XFORM
        CombineTransform(MatrixMultiply, X1, X2)
    End Function

    ''' <summary>
    ''' Applies xf as a row-vector affine map. Example: eM11 = 2, eM22 = 1, eDx = 5 maps (3,4) to
    ''' (11,4).
    ''' </summary>
    Private Sub WorldTransform(ByVal ix As Single, ByVal iy As Single, ByRef jx As Single, ByRef jy As Single)
        With xf
            jx = .eDx + ix * .eM11 + iy * .eM21
            jy = .eDy + ix * .eM12 + iy * .eM22
        End With
    End Sub

    ''' <summary>
    ''' Second pass callback that rewrites each pen, brush, background and text color in place
    ''' through CalcColor. It resets lpParam and nRecSize from each record before pLong uses them,
    ''' and always returns 1 so every record is visited.
    ''' </summary>
    Public Function ColorEnhMetaFileProc(ByVal hdc As Integer, ByVal lpHTable As Integer, ByVal lpEMFR As Integer, ByVal nObj As Integer, ByVal lpData As Integer) As Integer

        Dim psh As EMRHEADER
        Dim itype As Integer

        Call RtlMoveMemoryEmrFromPtr(psh, lpEMFR, 8)
        lpParam = lpEMFR + 8
        nRecSize = psh.nSize

        itype = psh.iType
        Select Case itype

            ' The color fields sit at the same indexes that EnhMetaFileProc reads: 4 for pens, 8
            ' for extended pens and 2 for brushes.
            Case EMR_CREATEPEN
                pLong(4) = CalcColor(pLong(4), "")

            Case EMR_EXTCREATEPEN
                pLong(8) = CalcColor(pLong(8), "")

            Case EMR_CREATEBRUSHINDIRECT
                pLong(2) = CalcColor(pLong(2), "")

            Case EMR_SETBKCOLOR
                pLong(0) = CalcColor(pLong(0), "")

            Case EMR_SETTEXTCOLOR
                pLong(0) = CalcColor(pLong(0), "")

        End Select
        ColorEnhMetaFileProc = 1

    End Function

End Module
