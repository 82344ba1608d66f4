' Replays a Windows metafile onto a device context while remapping its coordinates from a source
' rectangle to a destination rectangle, and separately recolours metafile records.
' PlayMetaFileScaled stores the source and destination rectangles and the scale ratios in module
' fields, then has GDI enumerate the metafile, which calls EnumMetaFileProc once per record. That
' callback copies each record of interest into a Short array, rewrites its coordinate or size
' words using the stored mapping, and plays the copy. Window and viewport records update the
' mapping fields instead of being played. ColorMetaFileProc is a second enumeration callback that
' passes colour fields through CalcColor and writes them back into the record.
Option Strict Off
Option Explicit On
Friend Module modScaleRec
	''' <summary>
	''' Signature GDI uses for the per-record callback, which EnumMetaFileProc and ColorMetaFileProc
	''' both match; a nonzero return keeps enumeration going and zero stops it.
	''' </summary>
	Public Delegate Function EnumMetaFileProcDelegate(ByVal hdc As Integer, ByVal lptable As Integer, ByVal lpmfr As Integer, ByVal nObj As Integer, ByVal lparam As Integer) As Integer
	Private Declare Function EnumMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hMF As Integer, ByVal lpFunc As EnumMetaFileProcDelegate, ByVal lparam As Integer) As Integer
	''' <summary>
	''' Typed aliases of one kernel copy routine let a record be read from a raw pointer into a
	''' Short or Integer, a two-word colour be joined or split, and an edited array be copied back
	''' to the pointer.
	''' </summary>
	Private Declare Sub RtlMoveMemoryIntFromPtr Lib "kernel32"  Alias "RtlMoveMemory"(ByRef ByteDest As Integer, ByVal lpSrc As Integer, ByVal nBytes As Integer)
	Private Declare Sub RtlMoveMemoryShortFromPtr Lib "kernel32"  Alias "RtlMoveMemory"(ByRef ByteDest As Short, ByVal lpSrc As Integer, ByVal nBytes As Integer)
	Private Declare Sub RtlMoveMemoryIntFromShort Lib "kernel32"  Alias "RtlMoveMemory"(ByRef IntDest As Integer, ByRef ByteSrc As Short, ByVal nBytes As Integer)
	Private Declare Sub RtlMoveMemoryShortFromInt Lib "kernel32"  Alias "RtlMoveMemory"(ByRef ByteDest As Short, ByRef IntSrc As Integer, ByVal nBytes As Integer)
	Private Declare Sub RtlMoveMemoryPtrFromShort Lib "kernel32"  Alias "RtlMoveMemory"(ByVal PtrDest As Integer, ByRef ByteSrc As Short, ByVal nBytes As Integer)
	''' <summary>
	''' Overloads of the same GDI call: the Byte and Short forms take a record held in a managed
	''' array by reference, while the Integer form passes a record pointer as it is.
	''' </summary>
	Private Declare Function PlayMetaFileRecord Lib "gdi32" (ByVal hdc As Integer, ByVal lptable As Integer, ByRef lpmfr As Byte, ByVal nObj As Integer) As Integer
	Private Declare Function PlayMetaFileRecord Lib "gdi32" (ByVal hdc As Integer, ByVal lptable As Integer, ByRef lpmfr As Short, ByVal nObj As Integer) As Integer
	Private Declare Function PlayMetaFileRecord Lib "gdi32" (ByVal hdc As Integer, ByVal lptable As Integer, ByVal lpmfr As Integer, ByVal nObj As Integer) As Integer
	
    Private Structure DevRect
        Dim xWinOrg As Integer
        Dim yWinOrg As Integer
        Dim xWinExt As Integer
        Dim yWinExt As Integer
        Dim xViewOrg As Integer
        Dim yViewOrg As Integer
        Dim xViewExt As Integer
        Dim yViewExt As Integer
    End Structure

    Private Dev(20) As DevRect
	''' <summary>
	''' Viewport extent divided by window extent on each axis. Each mapped position becomes viewOrg
	''' + scale * (value - winOrg), and widths, heights and offsets become scale * value.
	''' </summary>
	Private xScale, yScale As Single
	''' <summary>
	''' Current source window, which starts as the rectangle given to PlayMetaFileScaled and is
	''' replaced when the metafile sets its own window origin or extent.
	''' </summary>
	Private xWinOrg, yWinOrg, xWinExt, yWinExt As Integer
	''' <summary>
	''' Destination rectangle in device units; a SETVIEWPORTORG record can replace the origin during
	''' playback.
	''' </summary>
	Private xViewOrg, yViewOrg, xViewExt, yViewExt As Integer
	Private DevN As Integer
	
	'GDI Records Windows 3.1/NT 3.5 Metafile Specifications June 2007 edition
	
	'Control records
	Private Const META_SETMAPMODE As Integer = 259
	Private Const META_SETTEXTCHAREXTRA As Integer = 264
	'Object Creation records
	Private Const META_SETBKCOLOR As Integer = 513
	Private Const META_SETTEXTCOLOR As Integer = 521
	'Object Definition records
	Private Const META_SETWINDOWORG As Integer = 523
	Private Const META_SETWINDOWEXT As Integer = 524
	Private Const META_SETVIEWPORTORG As Integer = 525
	Private Const META_SETVIEWPORTEXT As Integer = 526
	Private Const META_OFFSETWINDOWORG As Integer = 527
	Private Const META_SCALEWINDOWEXT As Integer = 1040
	Private Const META_OFFSETVIEWPORTORG As Integer = 529
	Private Const META_SCALEVIEWPORTEXT As Integer = 1042
	'Drawing records
	Private Const META_LINETO As Integer = 531
	Private Const META_MOVETO As Integer = 532
	Private Const META_EXCLUDECLIPRECT As Integer = 1045
	Private Const META_INTERSECTCLIPRECT As Integer = 1046
	Private Const META_ARC As Integer = 2071
	Private Const META_ELLIPSE As Integer = 1048
	Private Const META_FLOODFILL As Integer = 1049
	Private Const META_PIE As Integer = 2074
	Private Const META_RECTANGLE As Integer = 1051
	Private Const META_ROUNDRECT As Integer = 1564
	Private Const META_PATBLT As Integer = 1565
	Private Const META_SAVEDC As Integer = 30
	Private Const META_SETPIXEL As Integer = 1055
	Private Const META_OFFSETCLIPRGN As Integer = 544
	Private Const META_TEXTOUT As Integer = 1313
	Private Const META_BITBLT As Integer = 2338
	Private Const META_STRETCHBLT As Integer = 2851
	Private Const META_POLYGON As Integer = 804
	Private Const META_POLYLINE As Integer = 805
	Private Const META_ESCAPE As Integer = 1574
	Private Const META_RESTOREDC As Integer = 295
	Private Const META_FILLREGION As Integer = 552
	Private Const META_FRAMEREGION As Integer = 1065
	Private Const META_INVERTREGION As Integer = 298
	Private Const META_PAINTREGION As Integer = 299
	Private Const META_SELECTCLIPREGION As Integer = 300
	Private Const META_SELECTOBJECT As Integer = 301
	Private Const META_SETTEXTALIGN As Integer = 302
	Private Const META_CHORD As Integer = 2096
	Private Const META_SETMAPPERFLAGS As Integer = 561
	Private Const META_EXTTEXTOUT As Integer = 2610
	Private Const META_SETDIBTODEV As Integer = 3379
	
	'GDI Palette Objects
	Private Const META_SELECTPALETTE As Integer = 564
	Private Const META_REALIZEPALETTE As Integer = 53
	Private Const META_ANIMATEPALETTE As Integer = 1078
	Private Const META_SETPALENTRIES As Integer = 55
	
	'GDI Region Objects
	Private Const META_POLYPOLYGON As Integer = 1336
	Private Const META_RESIZEPALETTE As Integer = 313
	
	'GDI DIB Objects
	Private Const META_DIBBITBLT As Integer = 2368
	Private Const META_DIBSTRETCHBLT As Integer = 2881
	Private Const META_DIBCREATEPATTERNBRUSH As Integer = 322
	Private Const META_STRETCHDIB As Integer = 3907
	
	'GDI Device-Independent Bitmaps
	Private Const META_EXTFLOODFILL As Integer = 1352
	
	'Object Manipulation records
	Private Const META_DELETEOBJECT As Integer = 496
	
	'Object Creation records
	Private Const META_CREATEPALETTE As Integer = 247
	Private Const META_CREATEPATTERNBRUSH As Integer = 505
	Private Const META_CREATEPENINDIRECT As Integer = 762
	Private Const META_CREATEFONTINDIRECT As Integer = 763
	Private Const META_CREATEBRUSHINDIRECT As Integer = 764
	Private Const META_CREATEREGION As Integer = 1791
	
	''' <summary>
	''' Draws the part of the metafile inside the source rectangle into the destination rectangle.
	''' Example: xSrc 0, wSrc 1000, xDest 10 and wDest 500 give xScale 0.5, so a metafile x of 400
	''' lands at 10 + 0.5 * 400 = 210.
	''' </summary>
	Public Sub PlayMetaFileScaled(ByVal hdc As Integer, ByVal hMF As Integer, ByVal xDest As Integer, ByVal yDest As Integer, ByVal wDest As Integer, ByVal hDest As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal wSrc As Integer, ByVal hSrc As Integer)
		Dim Dummy As Integer
		On Error Resume Next
		' A zero width or height would make a scale divide by zero, so nothing is drawn.
		If ((wSrc = 0) Or (hSrc = 0)) Then Exit Sub
		If ((wDest = 0) Or (hDest = 0)) Then Exit Sub
		xWinOrg = xSrc
		yWinOrg = ySrc
		xWinExt = wSrc
		yWinExt = hSrc
		xViewOrg = xDest
		yViewOrg = yDest
		xViewExt = wDest
		yViewExt = hDest
		' The scales are set before enumeration because the callback reads them for every record.
		' The fields hold one mapping, so a second playback started during this one would
		' overwrite it.
		xScale = (xViewExt / xWinExt)
		yScale = (yViewExt / yWinExt)
		' EnumMetaFile calls EnumMetaFileProc synchronously for each record in order, and its
		' result is not used.
		Dummy = EnumMetaFile(hdc, hMF, AddressOf EnumMetaFileProc, 0)
	End Sub
	''' <summary>
	''' Callback for one record, read as 16-bit words: words 0-1 hold the size in words, word 2 the
	''' function number, and the parameters follow from word 3. For most records the parameters are
	''' in reverse order, so y comes before x. A record too short for the words its case touches
	''' returns 1 and is skipped without being played.
	''' </summary>
	Public Function EnumMetaFileProc(ByVal hdc As Integer, ByVal lptable As Integer, ByVal lpmfr As Integer, ByVal nObj As Integer, ByVal lparam As Integer) As Integer
		Dim rdSize As Integer
		RtlMoveMemoryIntFromPtr(rdSize, lpmfr, 4)
		Dim rdFunc As Integer
		' Only two bytes are copied, so the upper half of rdFunc keeps the zero it was declared
		' with.
		RtlMoveMemoryIntFromPtr(rdFunc, lpmfr + 4, 2)
		Dim bytSize As Integer
		Dim i As Integer
		' The size is counted in 16-bit words, so the byte length is twice it; for example, 5
		' words give 10 bytes.
		bytSize = rdSize + rdSize
		Select Case rdFunc
			Case META_LINETO, META_MOVETO
				If rdSize < 5 Then Return 1
				Dim iArray(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArray(0), lpmfr, bytSize)
				' Word 3 is y and word 4 is x. Assigning the Single result to a Short rounds it to
				' the nearest integer.
				iArray(3) = (yViewOrg + yScale * (iArray(3) - yWinOrg))
				iArray(4) = (xViewOrg + xScale * (iArray(4) - xWinOrg))
				' Passing the first element by reference hands GDI the edited copy. The return
				' value becomes the callback's result, so a failed play ends enumeration.
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArray(0), nObj)
			Case META_OFFSETCLIPRGN
				If rdSize < 5 Then Return 1
				Dim iArrayOffsetClip(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayOffsetClip(0), lpmfr, bytSize)
				' The offsets are distances, so they are scaled but not shifted by an origin.
				iArrayOffsetClip(3) = (yScale * iArrayOffsetClip(3))
				iArrayOffsetClip(4) = (xScale * iArrayOffsetClip(4))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayOffsetClip(0), nObj)
			Case META_POLYGON, META_POLYLINE
				If rdSize < 3 Then Return 1
				Dim iArrayPoly(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayPoly(0), lpmfr, bytSize)
				' Word 3 is the point count, and the pairs start at word 4 in x, y order. For a
				' 3-point polygon rdSize is 10, so i runs 4, 6, 8.
				For i = 4 To rdSize - 2 Step 2
					iArrayPoly(i) = xViewOrg + xScale * (iArrayPoly(i) - xWinOrg)
					iArrayPoly(i + 1) = (yViewOrg + yScale * (iArrayPoly(i + 1) - yWinOrg))
				Next i
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayPoly(0), nObj)
			Case META_POLYPOLYGON
				If rdSize < 4 Then Return 1
				Dim iArrayPolyPoly(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayPolyPoly(0), lpmfr, bytSize)
				' A negative polygon count would start the loop before the point data, so the
				' record is skipped.
				If iArrayPolyPoly(3) < 0 Then Return 1
				' Word 3 is the polygon count, followed by that many point counts. With 2
				' polygons, words 4 and 5 hold the counts and the first x is at word 6.
				For i = 4 + iArrayPolyPoly(3) To rdSize - 2 Step 2
					iArrayPolyPoly(i) = xViewOrg + xScale * (iArrayPolyPoly(i) - xWinOrg)
					iArrayPolyPoly(i + 1) = (yViewOrg + yScale * (iArrayPolyPoly(i + 1) - yWinOrg))
				Next i
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayPolyPoly(0), nObj)
			Case META_CREATEFONTINDIRECT
				If rdSize < 5 Then Return 1
				Dim iArrayFont(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayFont(0), lpmfr, bytSize)
				'DO NOT INVERT THE CHARACTER HEIGHT->keep it POSITIVE
				iArrayFont(3) = (iArrayFont(3) * yScale)
				' Word 3 is the font height and word 4 the width; both are sizes, so only the
				' scale applies and no origin is added.
				iArrayFont(4) = (iArrayFont(4) * xScale)
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayFont(0), nObj)
			Case META_CREATEPENINDIRECT
				If rdSize < 5 Then Return 1
				Dim iArrayPen(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayPen(0), lpmfr, bytSize)
				' Word 4 is the pen width, scaled by the vertical ratio; word 5 and the colour in
				' words 6-7 are left as they are.
				iArrayPen(4) = (iArrayPen(4) * yScale)
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayPen(0), nObj)
			Case META_TEXTOUT
				If rdSize < 5 Then Return 1
				Dim iArrayTxtOut(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayTxtOut(0), lpmfr, bytSize)
				' The string and its padding sit between the length in word 3 and the position, so
				' y and x are the last two words of the record.
				iArrayTxtOut(rdSize - 2) = (yViewOrg + yScale * (iArrayTxtOut(rdSize - 2) - yWinOrg))
				iArrayTxtOut(rdSize - 1) = (xViewOrg + xScale * (iArrayTxtOut(rdSize - 1) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayTxtOut(0), nObj)
			Case META_EXTTEXTOUT
				If rdSize < 7 Then Return 1
				Dim iArrayExtTxtOut(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayExtTxtOut(0), lpmfr, bytSize)
				' Flag &H2 or &H4 means a rectangle follows in words 7 to 10, so the record must be
				' long enough to hold it before those words are touched.
				If ((iArrayExtTxtOut(6) And &H6) <> 0) And (rdSize < 11) Then Return 1
				' Words 3 and 4 are the y and x of the text; word 5 is the character count and
				' word 6 holds the option flags.
				iArrayExtTxtOut(3) = (yViewOrg + yScale * (iArrayExtTxtOut(3) - yWinOrg))
				iArrayExtTxtOut(4) = (xViewOrg + xScale * (iArrayExtTxtOut(4) - xWinOrg))
				If iArrayExtTxtOut(6) And &H6 Then
					' The rectangle words are left, top, right, bottom in natural order, so x and
					' y alternate starting with x.
					iArrayExtTxtOut(7) = (xViewOrg + xScale * (iArrayExtTxtOut(7) - xWinOrg))
					iArrayExtTxtOut(8) = (yViewOrg + yScale * (iArrayExtTxtOut(8) - yWinOrg))
					iArrayExtTxtOut(9) = (xViewOrg + xScale * (iArrayExtTxtOut(9) - xWinOrg))
					iArrayExtTxtOut(10) = (yViewOrg + yScale * (iArrayExtTxtOut(10) - yWinOrg))
				End If
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayExtTxtOut(0), nObj)
			Case META_STRETCHDIB
				If rdSize < 14 Then Return 1
				Dim iArrayStretchDIB(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayStretchDIB(0), lpmfr, bytSize)
				' Only the destination height, width, y and x in words 10-13 are mapped. The
				' source fields in words 6-9 address bitmap pixels and stay unchanged.
				iArrayStretchDIB(10) = (yScale * iArrayStretchDIB(10))
				iArrayStretchDIB(11) = (xScale * iArrayStretchDIB(11))
				iArrayStretchDIB(12) = (yViewOrg + yScale * (iArrayStretchDIB(12) - yWinOrg))
				iArrayStretchDIB(13) = (xViewOrg + xScale * (iArrayStretchDIB(13) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayStretchDIB(0), nObj)
			Case META_DIBSTRETCHBLT
				If rdSize < 13 Then Return 1
				Dim iArrayDIBStretchBlt(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayDIBStretchBlt(0), lpmfr, bytSize)
				' Same layout as STRETCHDIB shifted down one word: destination height and width
				' are in words 9 and 10, and y and x in words 11 and 12.
				iArrayDIBStretchBlt(9) = (yScale * iArrayDIBStretchBlt(9))
				iArrayDIBStretchBlt(10) = (xScale * iArrayDIBStretchBlt(10))
				iArrayDIBStretchBlt(11) = (yViewOrg + yScale * (iArrayDIBStretchBlt(11) - yWinOrg))
				iArrayDIBStretchBlt(12) = (xViewOrg + xScale * (iArrayDIBStretchBlt(12) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayDIBStretchBlt(0), nObj)
			Case META_ELLIPSE, META_RECTANGLE
				If rdSize < 7 Then Return 1
				Dim iArray4(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArray4(0), lpmfr, bytSize)
				' The bounds are bottom, right, top, left in words 3 to 6, all absolute positions.
				iArray4(3) = (yViewOrg + yScale * (iArray4(3) - yWinOrg))
				iArray4(4) = (xViewOrg + xScale * (iArray4(4) - xWinOrg))
				iArray4(5) = (yViewOrg + yScale * (iArray4(5) - yWinOrg))
				iArray4(6) = (xViewOrg + xScale * (iArray4(6) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArray4(0), nObj)
			Case META_ROUNDRECT
				If rdSize < 9 Then Return 1
				Dim iArrayRoundRect(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayRoundRect(0), lpmfr, bytSize)
				' Words 3 and 4 are the corner ellipse height and width, scaled as sizes, followed
				' by the bounding rectangle in words 5-8.
				iArrayRoundRect(3) = (yScale * iArrayRoundRect(3))
				iArrayRoundRect(4) = (xScale * iArrayRoundRect(4))
				iArrayRoundRect(5) = (yViewOrg + yScale * (iArrayRoundRect(5) - yWinOrg))
				iArrayRoundRect(6) = (xViewOrg + xScale * (iArrayRoundRect(6) - xWinOrg))
				iArrayRoundRect(7) = (yViewOrg + yScale * (iArrayRoundRect(7) - yWinOrg))
				iArrayRoundRect(8) = (xViewOrg + xScale * (iArrayRoundRect(8) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayRoundRect(0), nObj)
			Case META_ARC, META_PIE, META_CHORD
				If rdSize < 11 Then Return 1
				Dim iArray5(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArray5(0), lpmfr, bytSize)
				' Words 3-6 are the end and start points of the arc and words 7-10 the bounding
				' rectangle, all mapped as positions.
				iArray5(3) = (yViewOrg + yScale * (iArray5(3) - yWinOrg))
				iArray5(4) = (xViewOrg + xScale * (iArray5(4) - xWinOrg))
				iArray5(5) = (yViewOrg + yScale * (iArray5(5) - yWinOrg))
				iArray5(6) = (xViewOrg + xScale * (iArray5(6) - xWinOrg))
				iArray5(7) = (yViewOrg + yScale * (iArray5(7) - yWinOrg))
				iArray5(8) = (xViewOrg + xScale * (iArray5(8) - xWinOrg))
				iArray5(9) = (yViewOrg + yScale * (iArray5(9) - yWinOrg))
				iArray5(10) = (xViewOrg + xScale * (iArray5(10) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArray5(0), nObj)
			Case META_PATBLT
				If rdSize < 9 Then Return 1
				Dim iArrayPatBlt(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayPatBlt(0), lpmfr, bytSize)
				' Words 3-4 hold the raster operation; height and width are scaled as sizes, and y
				' and x are mapped as a position.
				iArrayPatBlt(5) = (yScale * iArrayPatBlt(5))
				iArrayPatBlt(6) = (xScale * iArrayPatBlt(6))
				iArrayPatBlt(7) = (yViewOrg + yScale * (iArrayPatBlt(7) - yWinOrg))
				iArrayPatBlt(8) = (xViewOrg + xScale * (iArrayPatBlt(8) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayPatBlt(0), nObj)
			Case META_FRAMEREGION
				If rdSize < 7 Then Return 1
				Dim iArrayCreateRegion(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayCreateRegion(0), lpmfr, bytSize)
				' Words 3 and 4 are the region and brush indexes and stay as they are; words 5 and
				' 6 are the frame height and width.
				iArrayCreateRegion(5) = (yScale * iArrayCreateRegion(5))
				iArrayCreateRegion(6) = (xScale * iArrayCreateRegion(6))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayCreateRegion(0), nObj)
			Case META_EXTFLOODFILL
				If rdSize < 8 Then Return 1
				Dim iArrayExtFloodFill(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayExtFloodFill(0), lpmfr, bytSize)
				' Words 3-5 hold the fill mode and colour, so only the seed point in words 6 and 7
				' is mapped.
				iArrayExtFloodFill(6) = (yViewOrg + yScale * (iArrayExtFloodFill(6) - yWinOrg))
				iArrayExtFloodFill(7) = (xViewOrg + xScale * (iArrayExtFloodFill(7) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArrayExtFloodFill(0), nObj)
			Case META_SETDIBTODEV
				If rdSize < 12 Then Return 1
				Dim iArraySetDIBtoDev(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArraySetDIBtoDev(0), lpmfr, bytSize)
				' Only the destination y and x are mapped. The DIB fields in words 4-9 are in
				' bitmap terms and stay unchanged.
				iArraySetDIBtoDev(10) = (yViewOrg + yScale * (iArraySetDIBtoDev(10) - yWinOrg))
				iArraySetDIBtoDev(11) = (xViewOrg + xScale * (iArraySetDIBtoDev(11) - xWinOrg))
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, iArraySetDIBtoDev(0), nObj)
            Case META_SETWINDOWORG '523 hex 0x20B
                'This record requires special handling before calling the replay function.
                'You should modify the record to reflect the correct output rectangle size,
                'which can be determined from either the METAHEADER.mtSize or from the
                'bounding box parameters in the enhanced metafile header. The preserved
                'metafile, therefore, is no longer the same as the original metafile.
                'http://download.microsoft.com/download/d/c/b/dcb5e01f-ace7-4211-b95e-117b7046f449/%5BMS-EMFSPEC%5D.pdf  Page 39/388 WMF spec
                If rdSize < 5 Then Return 1
                ' The record is not played. Its origin replaces the window origin used by every
                ' later mapping, so the device context keeps the origin set up outside the
                ' metafile.
                Dim iArrayWinOrg(rdSize - 1) As Short
                RtlMoveMemoryShortFromPtr(iArrayWinOrg(0), lpmfr, bytSize)
                yWinOrg = iArrayWinOrg(3)
                xWinOrg = iArrayWinOrg(4)
                EnumMetaFileProc = 1
			Case META_SETWINDOWEXT
				If rdSize < 5 Then Return 1
				Dim iArrayWinExt(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayWinExt(0), lpmfr, bytSize)
				yWinExt = iArrayWinExt(3)
				xWinExt = iArrayWinExt(4)
				' New extents change both ratios. For example, a viewport width of 500 over a new
				' window width of 2000 gives xScale 0.25 for the records that follow.
				yScale = (yViewExt / yWinExt)
				xScale = (xViewExt / xWinExt)
				EnumMetaFileProc = 1
            Case META_SCALEVIEWPORTEXT 'Special handling required 1042 hex 0x412
                'This record requires special handling before calling the replay function.
                'This is a limitation of the META files due to a 16-bit integers
                If rdSize < 3 Then Return 1
                ' The record is read and then dropped, so the viewport extent and the scales keep
                ' their current values.
                Dim iArrayScaleViewport(rdSize - 1) As Short
                RtlMoveMemoryShortFromPtr(iArrayScaleViewport(0), lpmfr, bytSize)
                EnumMetaFileProc = 1
			Case META_SETVIEWPORTORG
				If rdSize < 5 Then Return 1
				Dim iArrayViewPort(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayViewPort(0), lpmfr, bytSize)
				' Replaces the destination origin added to every later mapped position; the record
				' itself is not played.
				yViewOrg = iArrayViewPort(3)
				xViewOrg = iArrayViewPort(4)
				EnumMetaFileProc = 1
			Case META_SETMAPMODE
				' Not played, so the metafile cannot change the device context's mapping mode
				' under the coordinates computed here.
				EnumMetaFileProc = 1
			Case Else
				' Any other record is played unchanged from GDI's own memory.
				EnumMetaFileProc = PlayMetaFileRecord(hdc, lptable, lpmfr, nObj)
		End Select
		
	End Function
	''' <summary>
	''' Enumeration callback that recolours records in place. A colour stored over two words is
	''' joined into one Integer, passed through CalcColor, split back, and the whole record is
	''' copied over the original at lpmfr. Records are never played here, and 1 is always returned
	''' so enumeration continues to the end.
	''' </summary>
	Public Function ColorMetaFileProc(ByVal hdc As Integer, ByVal lptable As Integer, ByVal lpmfr As Integer, ByVal nObj As Integer, ByVal lparam As Integer) As Integer
		Dim rdSize As Integer
		Dim rdFunc As Integer
		Dim bytSize As Integer
		Dim swp As Integer
		RtlMoveMemoryIntFromPtr(rdSize, lpmfr, 4)
		RtlMoveMemoryIntFromPtr(rdFunc, lpmfr + 4, 2)
		bytSize = rdSize + rdSize
		Select Case rdFunc
			Case META_SETBKCOLOR, META_SETTEXTCOLOR, META_SETPIXEL
				' Words 3-4 hold the colour for these records, so 5 words are needed; shorter
				' records are left untouched.
				If rdSize < 5 Then Exit Select
				Dim iArray(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArray(0), lpmfr, bytSize)
				' Copies four bytes starting at word 3, joining words 3 and 4 into one colour
				' value.
				RtlMoveMemoryIntFromShort(swp, iArray(3), 4)
                swp = CalcColor(swp, "")
				RtlMoveMemoryShortFromInt(iArray(3), swp, 4)
				' Writes the whole edited record back over the memory at lpmfr.
				RtlMoveMemoryPtrFromShort(lpmfr, iArray(0), bytSize)
			Case META_CREATEPENINDIRECT
                ' The pen colour sits in words 6-7, after the style and the two width words, so 8
                ' words are needed.
                If rdSize < 8 Then Exit Select
                Dim iArrayPen(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayPen(0), lpmfr, bytSize)
				RtlMoveMemoryIntFromShort(swp, iArrayPen(6), 4)
                swp = CalcColor(swp, "")
				RtlMoveMemoryShortFromInt(iArrayPen(6), swp, 4)
				RtlMoveMemoryPtrFromShort(lpmfr, iArrayPen(0), bytSize)
			Case META_CREATEBRUSHINDIRECT
				' The brush colour sits in words 4-5, after the style in word 3.
				If rdSize < 6 Then Exit Select
				Dim iArrayBrush(rdSize - 1) As Short
				RtlMoveMemoryShortFromPtr(iArrayBrush(0), lpmfr, bytSize)
				RtlMoveMemoryIntFromShort(swp, iArrayBrush(4), 4)
                swp = CalcColor(swp, "")
				RtlMoveMemoryShortFromInt(iArrayBrush(4), swp, 4)
				RtlMoveMemoryPtrFromShort(lpmfr, iArrayBrush(0), bytSize)
			Case Else
		End Select
		ColorMetaFileProc = 1
		
	End Function
End Module
