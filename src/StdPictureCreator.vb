' Moves pictures between Win32 GDI handles, picture files and System.Drawing images. It wraps
' bitmap and metafile handles as Image objects, loads files through an in-memory stream, and saves
' images in a format chosen from a file extension. Windows metafiles are written by hand as a
' 22-byte placeable header followed by the raw metafile bits. Conversions between enhanced and
' Windows metafiles use either GDI bit-buffer calls or a clipboard round trip, where one format is
' put on the clipboard and the other is read back. PICtoDIB feeds the imgctl fallback used by the
' PNG, GIF and JPEG save paths.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Friend Module StdPictureCreator
	
	Private Const vbPicTypeEMetafile As Integer = 4
	
	'GlobalAllocのフラグ
	Public Const GMEM_MOVEABLE As Integer = &H2
	Public Const GMEM_ZEROINIT As Integer = &H40
	Public Const GMEM_DDESHARE As Integer = &H2000
	Public Const GHND As Integer = GMEM_MOVEABLE Or GMEM_ZEROINIT
	
	Private Const MM_ANISOTROPIC As Integer = 8
	Private Const GDICOMMENT_IDENTIFIER As Integer = &H43494447
	Private Const GDICOMMENT_BEGINGROUP As Integer = &H2
	Private Const GDICOMMENT_ENDGROUP As Integer = &H3
	
	''' <summary>
	''' Bit flags for load-failure messages in LoadPicture. A message is shown unless both low bits
	''' (value 3) are set, and showing one sets bit 1. Starting from 2, the first failure is
	''' reported and the value becomes 3, which silences the rest. Starting from 0, every failure is
	''' reported.
	''' </summary>
	Public LoadPicErrorMode As Integer
	''' <summary>
	''' Dots per inch stamped on bitmaps saved through GDI+ by SavePicture; zero or negative falls
	''' back to 300.
	''' </summary>
	Public pubBmpResolution As Integer
	
	Private Structure PicDescBitmap
		Dim Size As Integer
		Dim Type As Integer
		Dim hBmp As Integer
		Dim hPal As Integer
		Dim Reserved As Integer
	End Structure
	
	''' <summary>
	''' Field layout of the picture descriptor handed to OleCreatePictureIndirect: size, picture
	''' type, handle and the two extents, all 32-bit.
	''' </summary>
	Private Structure PicDescMetafile
		Dim Size As Integer
		Dim Type As Integer
		Dim hMeta As Integer
		Dim xExt As Integer
		Dim yExt As Integer
	End Structure
	
	Private Structure WmfHeader
		Dim FileType As Short
		Dim HeaderSize As Short
		Dim Version As Short
		Dim FileSize As Integer
		Dim NumOfObjects As Short
		Dim MaxRecordSize As Integer
		Dim NumOfParams As Short
	End Structure
	
	''' <summary>
	''' Mirrors the Win32 METAFILEPICT record. Its four 32-bit fields make it exactly 16 bytes, the
	''' count every RtlMoveMemory copy in this module uses. For MM_ANISOTROPIC the extents are in
	''' hundredths of a millimetre.
	''' </summary>
	Public Structure METAFILEPICTTYPE
		Dim mm As Integer
		Dim xExt As Integer
		Dim yExt As Integer
		Dim hMF As Integer
	End Structure
	
	''' <summary>
	''' Begin-group comment record for enhanced-metafile DCs: identifier, comment kind, bounding
	''' rectangle and a description field. Its seven Integers (28 bytes) are passed whole to
	''' GdiComment.
	''' </summary>
	Private Structure BEGINGROUPTYPE
		Dim bgIdent As Integer
		Dim bgComment As Integer
		Dim bgLeft As Integer
		Dim bgTop As Integer
		Dim bgRight As Integer
		Dim bgBottom As Integer
		Dim bgDescription As Integer
	End Structure
	
	Private Structure ENDGROUPTYPE
		Dim egIdent As Integer
		Dim egComment As Integer
	End Structure
	
	Private Declare Function CreateStreamOnHGlobal Lib "ole32" (ByVal hGlobal As Integer, ByVal fDeleteOnRelease As Integer, ByRef pStream As Integer) As Integer
	''' <summary>
	''' Alias of GetMetaFileBitsEx that takes the buffer as a plain Integer, so callers can pass 0
	''' and get back only the byte count needed. The ByRef Byte declaration then fills a buffer of
	''' that size.
	''' </summary>
	Private Declare Function GetMetaFileBitsGetSize Lib "gdi32" Alias "GetMetaFileBitsEx" (ByVal hMf As Integer, ByVal nSize As Integer, ByVal lpBuffer As Integer) As Integer
	Private Declare Function GetMetaFileBitsEx Lib "gdi32" (ByVal hMf As Integer, ByVal nSize As Integer, ByRef Buffer As Byte) As Integer
	Private Declare Function SetMetaFileBitsEx Lib "gdi32" (ByVal nSize As Integer, ByRef Buffer As Byte) As Integer
	''' <summary>
	''' Same size-query pattern for GetWinMetaFileBits: a 0 buffer returns the number of bytes the
	''' converted Windows metafile needs.
	''' </summary>
	Private Declare Function GetWinMetaFileBitsGetSize Lib "gdi32" Alias "GetWinMetaFileBits" (ByVal hEmf As Integer, ByVal nSize As Integer, ByVal lpBuffer As Integer, ByVal nMapMode As Integer, ByVal hdcRef As Integer) As Integer
	Private Declare Function GetWinMetaFileBits Lib "gdi32" (ByVal hEmf As Integer, ByVal nSize As Integer, ByRef lpBuffer As Byte, ByVal nMapMode As Integer, ByVal hdcRef As Integer) As Integer
	Private Declare Function SetWinMetaFileBits Lib "gdi32" (ByVal nSize As Integer, ByRef Buffer As Byte, ByVal hdcRef As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef lpMFP As METAFILEPICTTYPE) As Integer
	
	Private Declare Auto Function OleSavePictureFile Lib "oleaut32" (<MarshalAs(UnmanagedType.IDispatch)> ByVal ipic As Object, ByVal s As Integer) As Integer
	Private Declare Auto Function OleLoadPictureFile Lib "oleaut32" (ByVal s As Object, <MarshalAs(UnmanagedType.IDispatch)> ByRef ipic As Object) As Integer
	Private Declare Function OleLoadPicture Lib "olepro32.dll" (ByVal pStream As Integer, ByVal nSize As Integer, ByVal fRunmode As Integer, ByRef RefIID As System.Guid, <MarshalAs(UnmanagedType.Interface)> ByRef pPic As Object) As Integer
	Private Declare Function OleCreatePictureIndirect Lib "olepro32.dll" (ByRef pDesc As PicDescMetafile, ByRef RefIID As System.Guid, ByVal fPictureOwnsHandle As Integer, <MarshalAs(UnmanagedType.Interface)> ByRef pPic As Object) As Integer
	
	Private Declare Auto Function SysAllocString Lib "oleaut32" (ByRef s As String) As Integer
	
	Private Declare Function GetObjectType Lib "gdi32" (ByVal hObj As Integer) As Integer
	Public Declare Function GlobalAlloc Lib "kernel32" (ByVal wFlags As Integer, ByVal dwBytes As Integer) As Integer
	Public Declare Function GlobalLock Lib "kernel32" (ByVal hmem As Integer) As Integer
	Public Declare Function GlobalUnlock Lib "kernel32" (ByVal hmem As Integer) As Integer
	Public Declare Function GlobalSize Lib "kernel32" (ByVal hmem As Integer) As Integer
	Public Declare Function GlobalFree Lib "kernel32" (ByVal hmem As Integer) As Integer
	Private Declare Function GdiComment Lib "gdi32" (ByVal hdc As Integer, ByVal cbSize As Integer, ByRef lpData As BEGINGROUPTYPE) As Integer
	Private Declare Function GdiComment Lib "gdi32" (ByVal hdc As Integer, ByVal cbSize As Integer, ByRef lpData As ENDGROUPTYPE) As Integer
	Private Declare Function Escape Lib "gdi32" (ByVal hdc As Integer, ByVal nEscape As Integer, ByVal nCount As Integer, ByRef lpInData As Short, ByVal lpOutData As Integer) As Long
	''' <summary>
	''' RtlMoveMemory aliases that copy a METAFILEPICTTYPE to or from a global-memory pointer,
	''' always with 16 as the size here.
	''' </summary>
	Private Declare Sub RMMPtrFromMetafilePictType Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef Src As METAFILEPICTTYPE, ByVal nSize As Integer)
	Private Declare Sub RMMMetafilePictTypeFromPtr Lib "kernel32" Alias "RtlMoveMemory" (<MarshalAs(UnmanagedType.Struct)> ByRef Dest As METAFILEPICTTYPE, ByVal lpSrc As Integer, ByVal nSize As Integer)
	''' <summary>
	''' Alias of CopyMetaFile whose name parameter is an Integer. Passing 0 makes GDI return a new
	''' memory-based copy instead of writing a file, so the copy can be deleted independently of the
	''' source.
	''' </summary>
	Private Declare Auto Function CopyMetaFileZero Lib "gdi32" Alias "CopyMetaFile" (ByVal hMF As Integer, ByVal lpNameDummy As Integer) As Integer
	Private Declare Auto Function CopyMetaFile Lib "gdi32" (ByVal hMf As Integer, ByRef lpSaveName As String) As Integer
	Private Declare Auto Function CopyEnhMetaFile Lib "gdi32" (ByVal hEmf As Integer, ByVal lpSaveName As String) As Integer
	Private Declare Function DeleteEnhMetaFile Lib "gdi32" (ByVal hEmf As Integer) As Integer
	Private Declare Function DeleteMetaFile Lib "gdi32" (ByVal hMF As Integer) As Integer
	Private Declare Function CopyImage Lib "user32" (ByVal hImg As Integer, ByVal uType As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlag As Integer) As Integer
	Private Declare Function GetDC Lib "user32" (ByVal hWnd As Integer) As Integer
	Private Declare Function ReleaseDC Lib "user32" (ByVal hWnd As Integer, ByVal hdc As Integer) As Integer
	
	Public Function CreateBitmapPicture(ByVal hBmp As Integer) As System.Drawing.Image
		
		CreateBitmapPicture = System.Drawing.Image.FromHbitmap(hBmp)
	End Function
	
	''' <summary>
	''' The True argument hands ownership of the enhanced metafile handle to the returned Metafile,
	''' which deletes it when disposed, so the caller must not delete hMeta afterwards.
	''' </summary>
	Public Function CreateEnhMetafilePicture(ByVal hMeta As Integer) As System.Drawing.Image
		
		CreateEnhMetafilePicture = New System.Drawing.Imaging.Metafile(New System.IntPtr(hMeta), True)
	End Function
	
	'メタファイルからピクチャーを作成
	Public Function CreateMetafilePicture(ByVal hMeta As Integer, ByVal xExt As Integer, ByVal yExt As Integer, Optional ByRef bCopy As Boolean = False) As System.Drawing.Image
		
		Dim WmfPFH As System.Drawing.Imaging.WmfPlaceableFileHeader
		Dim hMetaCopy As Integer
		
		' Builds a placeable header for the Windows metafile: a bounding box from (0,0) to the
		' extents at 1440 units per inch, plus the header checksum.
		WmfPFH = New System.Drawing.Imaging.WmfPlaceableFileHeader
		' Extents are clamped to 32767 because the bounding-box fields are 16-bit. An xExt of
		' 40000 becomes 32767, which draws as 32767/1440, about 22.75 inches wide.
		If xExt > 32767 Then xExt = 32767
		If yExt > 32767 Then yExt = 32767
		With WmfPFH
			.Key = &H9AC6CDD7
			.Hmf = 0
			.BboxLeft = 0
			.BboxRight = CShort(xExt)
			.BboxTop = 0
			.BboxBottom = CShort(yExt)
			.Inch = 1440 '72 * 20
			.Reserved = 0
			Dim lngSum As Integer
			' Sums both halves of the key with the non-zero box and inch fields and keeps the low
			' 16 bits. Values above &H7FFF are then mapped into signed range so the Short field
			' accepts them: a sum of &H9000 becomes &H9000 - &H10000 = -28672.
			lngSum = ((.Key And &HFFFF) + (.Key \ &H10000) + .BboxRight + .BboxBottom + .Inch) And &HFFFF
			If lngSum > &H7FFF Then lngSum = lngSum - &H10000
			.Checksum = lngSum
		End With
		
		' With bCopy, a memory copy is wrapped and the caller keeps hMeta; without it, the
		' caller's own handle is wrapped.
		If bCopy Then
			hMetaCopy = CopyMetaFileZero(hMeta, 0)
		Else
			hMetaCopy = hMeta
		End If
		
		' The True argument gives the Metafile ownership of hMetaCopy, which it deletes on
		' dispose.
		CreateMetafilePicture = New System.Drawing.Imaging.Metafile(hMetaCopy, WmfPFH, True)
	End Function
	
	'WMFを読み込んで、エンハンスメタファイルのハンドルを返す
	Public Function LoadWMFAndReturnEMFHandle(ByVal hWndOwner As Integer, ByVal FileName As String) As Integer
		
		Dim hGlobal As Integer
		Dim byteFile() As Byte
		Dim lngFileLength As Integer
		Dim stmFile As Integer
		Dim picOLE As Object
		Dim mfp As METAFILEPICTTYPE
		Dim lngMetaHandle As Integer
		
		byteFile = System.IO.File.ReadAllBytes(FileName)
		lngFileLength = UBound(byteFile) + 1
		
		' Copies the bytes into a moveable, zero-filled global block, the form
		' CreateStreamOnHGlobal needs. GlobalSize is read back afterwards, and OleLoadPicture is
		' given that size.
		hGlobal = GlobalAlloc(GHND, lngFileLength)
		' An empty file gives a zero-length array, so the byteFile(0) access here throws.
		RMMPtrFromByte(GlobalLock(hGlobal), byteFile(0), lngFileLength)
		GlobalUnlock(hGlobal)
		lngFileLength = GlobalSize(hGlobal)
		' A non-zero HRESULT means no stream was made, so the block is freed here. On success, the
		' 1 for fDeleteOnRelease hands the block to the stream, which frees it on its last
		' release.
		If CreateStreamOnHGlobal(hGlobal, 1, stmFile) Then
			GlobalFree(hGlobal)
		Else
			Dim iid As System.Guid = New System.Guid("7BF80980-BF32-101A-8BBB-00AA00300CAB") ' IPicture 
			' Non-zero from OleLoadPicture is failure. Both branches release the stream, and on
			' failure the function returns 0.
			If OleLoadPicture(stmFile, lngFileLength, False, iid, picOLE) Then
				Marshal.Release(New System.IntPtr(stmFile))
			Else
				Marshal.Release(New System.IntPtr(stmFile))
				' Width, Height and Handle are read by late binding on the picture object. The
				' handle is copied into a memory metafile, so the clipboard receives a handle
				' independent of picOLE.
				mfp.xExt = CInt2(CallByName(picOLE, "Width", CallType.Get))
				mfp.yExt = CInt2(CallByName(picOLE, "Height", CallType.Get))
				mfp.mm = MM_ANISOTROPIC
				mfp.hMF = CopyMetaFileZero(CInt2(CallByName(picOLE, "Handle", CallType.Get)), 0)
				' The METAFILEPICT record goes into its own 16-byte global block, because
				' CF_METAFILEPICT clipboard data is a global handle to that record.
				lngMetaHandle = GlobalAlloc(GHND, 16)
				RMMPtrFromMetafilePictType(GlobalLock(lngMetaHandle), mfp, 16)
				GlobalUnlock(lngMetaHandle)
				' Putting the Windows metafile on the clipboard and then asking for CF_ENHMETAFILE
				' makes Windows synthesize the enhanced form. The clipboard is closed and reopened
				' between the write and the read.
				OpenClipboard(hWndOwner)
				EmptyClipboard()
				SetClipboardData(CF_METAFILEPICT, lngMetaHandle)
				CloseClipboard()
				OpenClipboard(hWndOwner)
				LoadWMFAndReturnEMFHandle = GetClipboardData(CF_ENHMETAFILE)
				CloseClipboard()
			End If
		End If
	End Function
	
	Public Function LoadPicture(ByVal FileName As String) As System.Drawing.Image
		
		Dim Ret As System.Drawing.Image = Nothing
		' The FileStream is opened outside the Try, so a missing or locked file throws to the
		' caller instead of returning Nothing.
		Dim S As System.IO.FileStream = New System.IO.FileStream(FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
		Try
			' Copying into a MemoryStream lets the file close at once, while Image.FromStream
			' keeps using the memory stream for the image's lifetime.
			Dim M As New System.IO.MemoryStream
			S.CopyTo(M)
			M.Position = 0
			Ret = System.Drawing.Image.FromStream(M)
		Catch ex As Exception
			Dim xxx As String = ex.Message
		Finally
			S.Close()
		End Try

		If Ret Is Nothing Then
			If (LoadPicErrorMode And 3) <> 3 Then
				GMsgBox(pubPreviewMfd & "ピクチャーを読み込めませんでした。<BR>" & FileName, MsgBoxStyle.Exclamation, "", Nothing, 0) : LoadPicErrorMode = LoadPicErrorMode Or 1
			End If
		End If

		Return Ret
		
	End Function
	
	''' <summary>
	''' Linear search of the installed GDI+ encoders by exact MIME type string; returns Nothing when
	''' none matches.
	''' </summary>
	Private Function GetEncoderInfo(ByVal s As String) As System.Drawing.Imaging.ImageCodecInfo
		Dim encs() As System.Drawing.Imaging.ImageCodecInfo
		Dim enc As System.Drawing.Imaging.ImageCodecInfo

		encs = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()

		For Each enc In encs
			If enc.MimeType = s Then
				GetEncoderInfo = enc
				Exit Function
			End If
		Next

		GetEncoderInfo = Nothing
	End Function

	''' <summary>
	''' Returns 1 when the file was written and 0 otherwise, including when the JPEG quality entered
	''' is 0 or less. On Error Resume Next carries on past failing calls, so each branch judges
	''' success by whether the file exists afterwards or by Err.Number. The format comes from the
	''' extension of FileNameOfPreferredFormat, while the data goes to SaveName, which defaults to
	''' the same path.
	''' </summary>
	Public Function SavePicture(ByVal pic As System.Drawing.Image, ByVal FileNameOfPreferredFormat As String, Optional ByVal SaveName As String = "") As Integer
		On Error Resume Next
		With pic

			If Len(SaveName) = 0 Then SaveName = FileNameOfPreferredFormat


			Dim pubTempFile As String
			pubTempFile = pubWorkDir & "mf_temp.pic"

			' An existing target is deleted first. If it is still there afterwards, the user is
			' told it is write-protected and 0 is returned. Deleting first also makes the later
			' existence checks mean this call wrote the file.
			If System.IO.File.Exists(SaveName) Then System.IO.File.Delete(SaveName)
			If System.IO.File.Exists(SaveName) Then GMsgBox(SaveName & "<BR 2>ファイルが書き込み禁止です。", MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Function

			Dim hDIB As Integer
			If True Then '=================================================================
				Dim bSuccess As Boolean
				' Upper-casing lets the Like patterns match any case, e.g. "photo.Jpeg" matches
				' "*.JPEG".
				Dim FileName As String : FileName = UCase(FileNameOfPreferredFormat)
				Select Case True
					Case (FileName Like "*.TIF") Or (FileName Like "*.TIFF")
						Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
						Dim myEncoder As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/tiff")
						Dim myEncoderParameter As System.Drawing.Imaging.EncoderParameter = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Compression, CInt2(2.0F))

						myEncoderParameters.Param(0) = myEncoderParameter
						' The resolution is set on a Bitmap clone, so the caller's image is left
						' unchanged.
						Using bmp2 As Bitmap = CType(pic.Clone, Bitmap)
							If pubBmpResolution > 0 Then
								bmp2.SetResolution(pubBmpResolution, pubBmpResolution)
							Else
								bmp2.SetResolution(300, 300)
							End If
							bmp2.Save(SaveName, myEncoder, myEncoderParameters)
						End Using
						bSuccess = System.IO.File.Exists(SaveName)

					' PNG, GIF and JPEG share a three-step fallback. First, GDI+ on a clone when
					' pubSaveBitmapGDIP is set. If that produced no file, imgctl via a DIB when
					' pubUseImgCtl is set. A direct pic.Save runs only when the GDI+ route was not
					' tried.
					Case FileName Like "*.PNG"
						hDIB = 0
						If pubSaveBitmapGDIP Then
							Using bmp2 As Bitmap = CType(pic.Clone, Bitmap)
								If pubBmpResolution > 0 Then
									bmp2.SetResolution(pubBmpResolution, pubBmpResolution)
								Else
									bmp2.SetResolution(300, 300)
								End If
								bmp2.Save(SaveName, System.Drawing.Imaging.ImageFormat.Png)
							End Using
							bSuccess = System.IO.File.Exists(SaveName)
						End If
						If Not bSuccess Then
							If pubUseImgCtl Then
								hDIB = PICtoDIB(pic)
								If hDIB Then
									If imgctl.DIBtoPNG(SaveName, hDIB, 0) Then bSuccess = True
									' The DIB from PICtoDIB is freed here whether or not the
									' conversion succeeded.
									imgctl.DeleteDIB(hDIB)
								End If
							End If
							If Not (bSuccess Or pubSaveBitmapGDIP) Then
								pic.Save(SaveName, System.Drawing.Imaging.ImageFormat.Png)
								bSuccess = System.IO.File.Exists(SaveName)
							End If
						End If
					Case FileName Like "*.GIF"
						hDIB = 0
						If pubSaveBitmapGDIP Then
							Using bmp2 As Bitmap = CType(pic.Clone, Bitmap)
								If pubBmpResolution > 0 Then
									bmp2.SetResolution(pubBmpResolution, pubBmpResolution)
								Else
									bmp2.SetResolution(300, 300)
								End If
								bmp2.Save(SaveName, System.Drawing.Imaging.ImageFormat.Gif)
							End Using
							bSuccess = System.IO.File.Exists(SaveName)
						End If

						If Not bSuccess Then
							If pubUseImgCtl Then
								hDIB = PICtoDIB(pic)
								If hDIB Then
									If imgctl.DIBtoGIF(SaveName, hDIB, 0) Then bSuccess = True
									imgctl.DeleteDIB(hDIB)
								End If
							End If
							If Not (bSuccess Or pubSaveBitmapGDIP) Then
								pic.Save(SaveName, System.Drawing.Imaging.ImageFormat.Gif)
								bSuccess = System.IO.File.Exists(SaveName)
							End If
						End If
					Case (FileName Like "*.JPG") Or (FileName Like "*.JPEG")
						' Static, so the quality entered persists across calls. The prompt appears
						' when pubAskDontAskAgain is off or on the first call; otherwise the
						' previous value is reused. The reply is converted to narrow characters
						' first, so full-width digits are accepted.
						Static Quality As Integer
						If Not pubAskDontAskAgain Or pubAskFirstTime Then pubAskFirstTime = False : Quality = CInt2(Eval(StrConv(GInputBox(Nothing, "出力するJPGファイルの精度を<BR>1（低品位・高圧縮率）～100（高品位・低圧縮率）<BR>で入力してください。", "", "100", "", "", False), vbNarrow)).Real)
						' A quality of 0 or less stops the save and returns 0; values above 100
						' are clamped, so 150 saves at 100.
						If Quality <= 0 Then SavePicture = 0 : Exit Function
						If Quality > 100 Then Quality = 100
						hDIB = 0
						If pubSaveBitmapGDIP Then
							Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
							Dim myEncoder As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
							Dim myEncoderParameter As System.Drawing.Imaging.EncoderParameter = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Quality)
							myEncoderParameters.Param(0) = myEncoderParameter
							Using bmp2 As Bitmap = CType(pic.Clone, Bitmap)
								If pubBmpResolution > 0 Then
									bmp2.SetResolution(pubBmpResolution, pubBmpResolution)
								Else
									bmp2.SetResolution(300, 300)
								End If
								bmp2.Save(SaveName, myEncoder, myEncoderParameters)
							End Using
							bSuccess = System.IO.File.Exists(SaveName)
						End If

						If Not bSuccess Then
							If pubUseImgCtl Then
								hDIB = PICtoDIB(pic)
								If hDIB Then
									If imgctl.DIBtoJPG(SaveName, hDIB, Quality, 0) Then bSuccess = True
									imgctl.DeleteDIB(hDIB)
								End If
							End If
							If Not (bSuccess Or pubSaveBitmapGDIP) Then
								Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
								Dim myEncoder As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
								Dim myEncoderParameter As System.Drawing.Imaging.EncoderParameter = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Quality)
								myEncoderParameters.Param(0) = myEncoderParameter
								pic.Save(SaveName, myEncoder, myEncoderParameters)
								bSuccess = System.IO.File.Exists(SaveName)
							End If
						End If


					Case FileName Like "*.EMF"
						' Works on a Metafile clone because GetHenhmetafile leaves the Metafile it
						' is called on unusable. The clone is disposed at the end.
						With CType(pic.Clone, System.Drawing.Imaging.Metafile)
							Dim hMeta As Integer
							Dim hMeta2 As Integer
							hMeta = .GetHenhmetafile.ToInt32
							' CopyEnhMetaFile with a file name writes the metafile to SaveName and
							' returns a handle to that disk copy. Both handles are deleted,
							' leaving only the file.
							hMeta2 = CopyEnhMetaFile(hMeta, SaveName)
							DeleteEnhMetaFile(hMeta2)
							DeleteEnhMetaFile(hMeta)
							.Dispose()
						End With
						bSuccess = System.IO.File.Exists(SaveName)
					Case FileName Like "*.WMF"
						Dim tMeta As METAFILEPICTTYPE
						With CType(pic.Clone, System.Drawing.Imaging.Metafile)

							Dim hEMeta As Integer
							Dim hEmfClip As Integer

							hEMeta = .GetHenhmetafile.ToInt32
							' Enh Metafile をクリップボードに設定し、直後に取り出す。WMF Metafile に変換されている。
							OpenClipboard(frmMain.Handle.ToInt32)
							EmptyClipboard()
							SetClipboardData(CF_ENHMETAFILE, hEMeta)
							CloseClipboard()
							OpenClipboard(frmMain.Handle.ToInt32)
							hEmfClip = GetClipboardData(CF_METAFILEPICT)
							CloseClipboard()

							' もし DeleteEnhMetaFile を実行すると、Meta File が壊れてビット列 lngEmfBufByte(0) にコピーができない。
							Dim hMeta As Integer
							' The clipboard's 16-byte METAFILEPICT block is copied into tMeta and
							' its metafile duplicated into memory. Deleting that duplicate below
							' therefore leaves the clipboard data intact.
							hMeta = GlobalLock(hEmfClip)
							RMMMetafilePictTypeFromPtr(tMeta, hMeta, 16)
							GlobalUnlock(hEmfClip)
							tMeta.hMF = CopyMetaFileZero(tMeta.hMF, 0)

							.Dispose()
						End With

						Dim lngSize As Integer
						' Two-step read: the size query, then a buffer filled with exactly that
						' many bytes.
						lngSize = GetMetaFileBitsGetSize(tMeta.hMF, 0, 0)
						Dim lngEmfBufByte() As Byte
						ReDim lngEmfBufByte(lngSize - 1)
						GetMetaFileBitsEx(tMeta.hMF, lngSize, lngEmfBufByte(0))

						DeleteMetaFile(tMeta.hMF)


						Dim WMFHead(1) As Byte
						' The file begins with an 11-Short (22-byte) placeable header. The key
						' field in slots 0-1 is filled by copying the two byte pairs in as raw
						' memory. Slots 5-6 hold the right and bottom of the bounding box, slot 7
						' the units per inch, and slot 10 the checksum; slots 2-4, 8 and 9 stay 0.
						Dim WMFRecord(10) As Short


						WMFHead(0) = 215
						WMFHead(1) = 205
						RMMShortFromByte(WMFRecord(0), WMFHead(0), 2)
						WMFHead(0) = 198
						WMFHead(1) = 154
						RMMShortFromByte(WMFRecord(1), WMFHead(0), 2)

						' For MM_ANISOTROPIC, the extents are hundredths of a millimetre, and
						' dividing by 2.54 gives thousandths of an inch to match slot 7's 1000
						' units per inch. An xExt of 2540 (one inch) becomes 1000. Other map
						' modes, or non-positive results, fall back to a 1000 by 1000 box, one
						' inch square.
						If tMeta.mm = MM_ANISOTROPIC Then
							WMFRecord(5) = Int(tMeta.xExt / 2.54)
							WMFRecord(6) = Int(tMeta.yExt / 2.54)
						End If
						If WMFRecord(5) <= 0 Or WMFRecord(6) <= 0 Then
							WMFRecord(5) = (1000)
							WMFRecord(6) = (1000)
						End If
						WMFRecord(7) = (1000)
						Dim i As Integer
						' The checksum is the XOR of the first ten Shorts, stored in the eleventh.
						For i = 0 To 9
							WMFRecord(10) = WMFRecord(10) Xor WMFRecord(i)
						Next

						Dim fn As Integer : fn = FreeFile()
						' Binary mode writes the header array and then the metafile bits back to
						' back.
						FileOpen(fn, SaveName, OpenMode.Binary, OpenAccess.Write)
						FilePut(fn, WMFRecord)
						FilePut(fn, lngEmfBufByte)
						FileClose(fn)

						bSuccess = True
					Case FileName Like "*.BMP"
						pic.Save(SaveName, System.Drawing.Imaging.ImageFormat.Bmp)
						' BMP and other extensions rely on Err.Number, since On Error Resume Next
						' turns a failed Save into a set error instead of an exception.
						bSuccess = (Err.Number = 0)
					Case Else
						' Without a format argument, Image.Save uses the image's own raw format
						' rather than the extension.
						pic.Save(SaveName)
						bSuccess = (Err.Number = 0)
				End Select

				If bSuccess Then
					SavePicture = 1
				Else
					' Reset closes any files FileOpen left open before the message reports
					' Err.Description from the last failure.
					Reset() : GMsgBox("ピクチャーを保存できませんでした。<BR>" & Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Function
				End If
			End If '=========================================================================

		End With
	End Function
	
	''' <summary>
	''' Saves the Windows metafile currently on the clipboard as a placeable .wmf. Returns 1 when
	''' the clipboard holds no CF_METAFILEPICT, and 0 otherwise. The metafile is copied to memory
	''' first, so deleting the copy after reading its bits leaves the clipboard unchanged. The
	''' header uses the same layout and 1/2.54 extent conversion as the WMF branch of SavePicture.
	''' </summary>
	Public Function SaveClipboardWMF(ByVal SaveName As String) As Integer
		
		Dim hClip As Integer
		Dim mfp As METAFILEPICTTYPE
		Dim hGlobal As Integer
		
		OpenClipboard(frmMain.Handle.ToInt32)
		hClip = GetClipboardData(CF_METAFILEPICT)
		CloseClipboard()
		
		If hClip = 0 Then SaveClipboardWMF = 1 : Exit Function
		hGlobal = GlobalLock(hClip)
		RMMMetafilePictTypeFromPtr(mfp, hGlobal, 16)
		GlobalUnlock(hClip)
		mfp.hMF = CopyMetaFileZero(mfp.hMF, 0)

		Dim lngSize As Integer
		lngSize = GetMetaFileBitsGetSize(mfp.hMF, 0, 0)
		Dim lngEmfBufByte() As Byte
		ReDim lngEmfBufByte(lngSize - 1)
		GetMetaFileBitsEx(mfp.hMF, lngSize, lngEmfBufByte(0))

		DeleteMetaFile(mfp.hMF)


		Dim WMFHead(1) As Byte
		Dim WMFRecord(10) As Short


		WMFHead(0) = 215
		WMFHead(1) = 205
		RMMShortFromByte(WMFRecord(0), WMFHead(0), 2)
		WMFHead(0) = 198
		WMFHead(1) = 154
		RMMShortFromByte(WMFRecord(1), WMFHead(0), 2)

		' 8 is MM_ANISOTROPIC, the same test as in SavePicture.
		If mfp.mm = 8 Then
			WMFRecord(5) = Int(mfp.xExt / 2.54)
			WMFRecord(6) = Int(mfp.yExt / 2.54)
		End If
		If WMFRecord(5) <= 0 Or WMFRecord(6) <= 0 Then
			WMFRecord(5) = (1000)
			WMFRecord(6) = (1000)
		End If
		WMFRecord(7) = (1000)
		Dim i As Integer
		For i = 0 To 9
			WMFRecord(10) = WMFRecord(10) Xor WMFRecord(i)
		Next

		Dim fn As Integer : fn = FreeFile()
		FileOpen(fn, SaveName, OpenMode.Binary, OpenAccess.Write)
		FilePut(fn, WMFRecord)
		FilePut(fn, lngEmfBufByte)
		FileClose(fn)

	End Function


	''' <summary>
	''' Writes hMF as a placeable .wmf and then deletes hMF, so the caller gives up the handle. xExt
	''' and yExt go straight into the bounding box in thousandths of an inch, with no conversion or
	''' fallback: 2000 by 1000 describes a 2 by 1 inch picture. Both must fit in a Short.
	''' </summary>
	Public Function SaveWMF(ByVal hMF As Integer, ByVal xExt As Integer, ByVal yExt As Integer, ByVal SaveName As String) As Integer
		Dim lngSize As Integer
		lngSize = GetMetaFileBitsGetSize(hMF, 0, 0)
		Dim lngEmfBufByte() As Byte
		ReDim lngEmfBufByte(lngSize - 1)
		GetMetaFileBitsEx(hMF, lngSize, lngEmfBufByte(0))
		DeleteMetaFile(hMF)

		Dim WMFHead(1) As Byte
		Dim WMFRecord(10) As Short


		WMFHead(0) = 215
		WMFHead(1) = 205
		RMMShortFromByte(WMFRecord(0), WMFHead(0), 2)
		WMFHead(0) = 198
		WMFHead(1) = 154
		RMMShortFromByte(WMFRecord(1), WMFHead(0), 2)

		WMFRecord(5) = xExt
		WMFRecord(6) = yExt
		WMFRecord(7) = (1000)
		Dim i As Integer
		For i = 0 To 9
			WMFRecord(10) = WMFRecord(10) Xor WMFRecord(i)
		Next

		Dim fn As Integer : fn = FreeFile()
		FileOpen(fn, SaveName, OpenMode.Binary, OpenAccess.Write)
		FilePut(fn, WMFRecord)
		FilePut(fn, lngEmfBufByte)
		FileClose(fn)

	End Function
	
	''' <summary>
	''' Creates a bottom-up, uncompressed DIB section and returns its bitmap handle, or 0 on
	''' failure. This overload always uses 32 bits per pixel, and the pixel pointer CreateDIBSection
	''' returns is not kept.
	''' </summary>
	Public Function CreateBitmap24(ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
		
		Dim hDIB As Integer
		Dim pBits As Integer
		Dim bmInfo As tagBITMAPINFOHEADER
		
		bmInfo.biSize = Len(bmInfo)
		bmInfo.biBitCount = 32
		bmInfo.biPlanes = 1
		bmInfo.biCompression = BI_RGB
		bmInfo.biWidth = nWidth
		bmInfo.biHeight = nHeight
		
		hDIB = CreateDIBSection(0, bmInfo, DIB_RGB_COLORS, pBits, 0, 0)
		
		CreateBitmap24 = hDIB

	End Function

	''' <summary>
	''' Same as the two-argument form, but uses 24 bits per pixel when Is24Bits is True and 32
	''' otherwise.
	''' </summary>
	Public Function CreateBitmap24(ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal Is24Bits As Boolean) As Integer

		Dim hDIB As Integer
		Dim pBits As Integer
		Dim bmInfo As tagBITMAPINFOHEADER

		bmInfo.biSize = Len(bmInfo)
		If Is24Bits Then
			bmInfo.biBitCount = 24
		Else
			bmInfo.biBitCount = 32
		End If
		bmInfo.biPlanes = 1
		bmInfo.biCompression = BI_RGB
		bmInfo.biWidth = nWidth
		bmInfo.biHeight = nHeight

		hDIB = CreateDIBSection(0, bmInfo, DIB_RGB_COLORS, pBits, 0, 0)

		CreateBitmap24 = hDIB

	End Function
	
	''' <summary>
	''' Writes a begin-group marker with the rectangle (X1,Y1)-(X2,Y2) into a metafile DC; it is
	''' meant to be paired with EndGroup on the same DC. GetObjectType picks the encoding: type 4
	''' gets a 16-bit Escape record, type 12 a GdiComment record, and any other DC is left
	''' untouched.
	''' </summary>
	Public Sub BeginGroup(ByVal hdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer)
		
		Dim hdcType As Integer
		Dim nData(8) As Short
		Dim lpData As BEGINGROUPTYPE
		
		hdcType = GetObjectType(hdc)
		Select Case hdcType
			Case 4
				' Nine Shorts make the 18-byte payload given to Escape. The coordinates are
				' narrowed to Short, so values outside -32768..32767 raise an overflow.
				nData(0) = -1
				nData(1) = -1
				nData(2) = 0
				nData(3) = 8
				nData(4) = 0
				nData(5) = X1
				nData(6) = Y1
				nData(7) = X2
				nData(8) = Y2
				Escape(hdc, 15, 18, nData(0), 0)
			Case 12
				With lpData
					.bgIdent = GDICOMMENT_IDENTIFIER
					.bgComment = GDICOMMENT_BEGINGROUP
					.bgLeft = X1
					.bgTop = Y1
					.bgRight = X2
					.bgBottom = Y2
				End With
				' Len gives 28 bytes, so the whole record, including the zero description field,
				' is written.
				GdiComment(hdc, Len(lpData), lpData)
		End Select
		
	End Sub
	
	''' <summary>
	''' Writes the matching end-group marker. The Escape payload is five Shorts (10 bytes), and the
	''' enhanced form carries only the identifier and the end-group code.
	''' </summary>
	Public Sub EndGroup(ByVal hdc As Integer)
		
		Dim hdcType As Integer
		Dim nData(4) As Short
		Dim lpData As ENDGROUPTYPE
		
		hdcType = GetObjectType(hdc)
		Select Case hdcType
			Case 4
				nData(0) = -1
				nData(1) = -1
				nData(2) = 1
				nData(3) = 0 'Parameter Count must be 0
				nData(4) = 0 'Parameter Check Sum must be 0
				Escape(hdc, 15, 10, nData(0), 0)
			Case 12
				With lpData
					.egIdent = GDICOMMENT_IDENTIFIER
					.egComment = GDICOMMENT_ENDGROUP
				End With
				GdiComment(hdc, Len(lpData), lpData)
		End Select
		
	End Sub
	''' <summary>
	''' Converts a Windows metafile handle to a new enhanced metafile through its raw bits. Returns
	''' 0 when the size query gives 0, and leaves hWmf for the caller to delete. The record suggests
	''' an anisotropic size of 32000 by 32000 hundredths of a millimetre (320 mm square), whatever
	''' the source's own size, and no reference DC is given.
	''' </summary>
	Public Function ConvertWmfToEnhMetafileHandle(ByVal hWmf As Integer) As Integer
		
		Dim strMeta() As Byte
		Dim mfp As METAFILEPICTTYPE
		Dim Length As Integer
		
		Length = GetMetaFileBitsGetSize(hWmf, 0, 0)
		
		If Length Then
			ReDim strMeta(Length - 1)
			GetMetaFileBitsEx(hWmf, Length, strMeta(0))
			
			mfp.mm = MM_ANISOTROPIC
			mfp.xExt = 32000
			mfp.yExt = 32000
			ConvertWmfToEnhMetafileHandle = SetWinMetaFileBits(Length, strMeta(0), 0, mfp)
		End If
		
	End Function
	
	''' <summary>
	''' Converts an enhanced metafile into a new memory Windows metafile, using the main form's
	''' device context as the reference in MM_ANISOTROPIC mode. The first call only sizes the
	''' buffer; a size of 0 ends the function with 0. hEmf is not deleted.
	''' </summary>
	Public Function ConvertEmfToWinMetafileHandle(ByVal hEmf As Integer) As Integer
		
		Dim hdc As Integer
		Dim Length As Integer
		Dim strMeta() As Byte
		
		Using g As Graphics = frmMain.CreateGraphics
			hdc = g.GetHdc.ToInt32
			Length = GetWinMetaFileBitsGetSize(hEmf, 0, 0, MM_ANISOTROPIC, hdc)
			If Length Then
				ReDim strMeta(Length - 1)
				' The HDC is released right after the bits are copied, before End Using disposes
				' the Graphics.
				GetWinMetaFileBits(hEmf, Length, strMeta(0), MM_ANISOTROPIC, hdc) : g.ReleaseHdc()
			Else
				Exit Function
			End If
		End Using
		ConvertEmfToWinMetafileHandle = SetMetaFileBitsEx(Length, strMeta(0))
		
	End Function
	
	''' <summary>
	''' Turns a Bitmap into an imgctl DIB handle that the caller frees with imgctl.DeleteDIB. pic
	''' must be a Bitmap, or the cast throws.
	''' </summary>
	Public Function PICtoDIB(ByVal pic As System.Drawing.Image) As Integer
		Dim hDIB As Integer
		Dim hDC As Integer
		
		Dim biMem As imgctl.BITMAPINFO

		Dim d As System.IntPtr
		Dim hBmp As Integer
		Dim lngPic() As Byte

		With pic
			d = (CType(pic, Bitmap)).GetHbitmap
			hBmp = d.ToInt32

			hDC = GetDC(0)


			' biSize must be set before the first GetDIBits call, which passes no buffer and only
			' fills the header with the bitmap's size and format.
			biMem.bmiHeader.biSize = Len(biMem.bmiHeader)

			' GetDIBits API を実行する
			GetDIBits(hDC, hBmp, 0, 0, 0, biMem, 0)

			' The header is then rewritten to request 32-bit uncompressed rows at four bytes per
			' pixel. A 100 by 50 bitmap needs 4*100*50 = 20000 bytes, and ReDim(20000) allocates
			' 20001.
			With biMem.bmiHeader
				.biPlanes = 1
				.biBitCount = 32
				.biCompression = 0
				.biSizeImage = 4 * .biWidth * .biHeight
			End With

			ReDim lngPic(biMem.bmiHeader.biSizeImage)

			Dim Ls As Integer
			' Returns the number of scan lines copied, and only a full copy (equal to the height)
			' goes to imgctl.CreateDIB. The temporary HBITMAP and the screen DC are released
			' before that check.
			Ls = GetDIBits(hDC, hBmp, 0, biMem.bmiHeader.biHeight, lngPic(0), biMem, 0)

			DeleteObject(hBmp)
			ReleaseDC(0, hDC)

			If Ls = biMem.bmiHeader.biHeight Then hDIB = imgctl.CreateDIB(biMem, lngPic(0))
		End With

		' If the direct conversion gave nothing, the image is saved as a temporary BMP in the work
		' directory, loaded through imgctl.ToDIB, and the file is then removed.
		If hDIB = 0 Then
			Dim t As String = pubWorkDir & "mf_temp.bmp"
			pic.Save(t, System.Drawing.Imaging.ImageFormat.Bmp)
			hDIB = imgctl.ToDIB(t)
			System.IO.File.Delete(t)
		End If

		PICtoDIB = hDIB

	End Function
End Module
