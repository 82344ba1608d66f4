' Records drawing commands into a Windows metafile device context, in enhanced (EMF) or older
' (WMF) format depending on the public Enhanced flag. StartDraw opens the recording DC in hdcMF,
' sets its coordinate mapping and selects a default pen, brush and font built from the m_ fields.
' Drawing then goes through the hdc property, with BeginGroup/EndGroup adding group records. One
' End method closes the recording: EndDraw returns an Image, EndDrawToHandle returns a raw handle,
' and EndDrawToClipboard and EndDrawToFile export it. Each End method resets hdcMF to 0, so a
' later call returns Nothing, 0 or False.
Option Strict Off
Option Explicit On
Friend Class MFDraw
	
	Private Const PROPERROR As String = "プロパティのエラー"
	
	'エンハンスドメタファイル用
	Private Structure BEGINGROUPTYPE
		Dim ident As Integer
		Dim comment As Integer
		Dim Left_Renamed As Integer
		Dim Top As Integer
		Dim right_Renamed As Integer
		Dim bottom As Integer
		Dim ndescription As Integer
	End Structure
	
	Private Structure ENDGROUPTYPE
		Dim ident As Integer
		Dim comment As Integer
	End Structure
	
	Private Declare Function CreateMetaFile Lib "gdi32"  Alias "CreateMetaFileA"(ByRef lpString As String) As Integer
	' ↑PeekMFは、FileName = 0なので、上と一緒ではエラーになる。
	Private Declare Function CreateMetaFile Lib "gdi32"  Alias "CreateMetaFileA"(ByVal lpDummy As Integer) As Integer
	Private Declare Function CloseMetaFile Lib "gdi32" (ByVal hdcMF As Integer) As Integer
	Private Declare Function DeleteMetaFile Lib "gdi32" (ByVal hMF As Integer) As Integer
	'メタファイルの生成
	Private Declare Function SetWindowOrgEx Lib "gdi32" (ByVal hdc As Integer, ByVal nx As Integer, ByVal ny As Integer, ByVal lpPoint As Integer) As Integer
	Private Declare Function SetWindowExtEx Lib "gdi32" (ByVal hdc As Integer, ByVal nx As Integer, ByVal ny As Integer, lpSize As Integer) As Integer
	
	''' <summary>
	''' The two RtlMoveMemory overloads copy the 16-byte picture structure out of and into raw
	''' memory; GetMetafileSize and EndDrawToClipboard call them with pointers from GlobalLock.
	''' </summary>
	Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef Dest As StdPictureCreator.METAFILEPICTTYPE, ByVal lpSrc As Integer, ByVal nBytes As Integer)
	Private Declare Sub RtlMoveMemory Lib "kernel32" (ByVal lpDest As Integer, ByRef Src As StdPictureCreator.METAFILEPICTTYPE, ByVal nBytes As Integer)
	
	Private Declare Function MoveToEx Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal lpPoint As Integer) As Integer
	Private Declare Function LineTo Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
	Private Declare Function Rectangle Lib "gdi32" (ByVal hdc As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Integer
	Private Declare Function Ellipse Lib "gdi32" (ByVal hdc As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Integer
	Private Declare Function Pie Lib "gdi32" (ByVal hdc As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal X4 As Integer, ByVal Y4 As Integer) As Integer
	Private Declare Function Arc Lib "gdi32" (ByVal hdc As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal X4 As Integer, ByVal Y4 As Integer) As Integer
	Private Declare Function Chord Lib "gdi32" (ByVal hdc As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal X4 As Integer, ByVal Y4 As Integer) As Integer
	Private Declare Function RoundRect Lib "gdi32" (ByVal hdc As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer) As Integer
	Private Declare Function Polyline Lib "gdi32"  Alias "PolyBezier"(ByVal hdc As Integer, ByRef lppt As Integer, ByVal nCount As Integer) As Integer
	Private Declare Function Polygon Lib "gdi32" (ByVal hdc As Integer, ByRef lpPoint As Integer, ByVal nCount As Integer) As Integer
	Private Declare Function SetPolyFillMode Lib "gdi32" (ByVal hdc As Integer, ByVal nPolyFillMode As Integer) As Integer
	Private Declare Function FloodFill Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal crColor As Integer) As Integer
	Private Declare Function SetPixel Lib "gdi32" (ByVal hdc As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal crColor As Integer) As Integer
	
	Private Declare Function SetTextColor Lib "gdi32" (ByVal hdc As Integer, ByVal crColor As Integer) As Integer
	Private Declare Function SetTextAlign Lib "gdi32" (ByVal hdc As Integer, ByVal wFlags As Integer) As Integer
	Private Declare Function SetTextCharacterExtra Lib "gdi32" (ByVal hdc As Integer, ByVal nCharExtra As Integer) As Integer
	Private Declare Function lstrlen Lib "kernel32" (ByVal lpString As String) As Integer
	
	Private Declare Function SetBkMode Lib "gdi32" (ByVal hdc As Integer, ByVal nBkMode As Integer) As Integer
	Private Declare Function SetBkColor Lib "gdi32" (ByVal hdc As Integer, ByVal crColor As Integer) As Integer
	Private Declare Function SetROP2 Lib "gdi32" (ByVal hdc As Integer, ByVal nDrawMode As Integer) As Integer
	Private Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
	Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
	Private Declare Function CreatePen Lib "gdi32" (ByVal nPenStyle As Integer, ByVal nWidth As Integer, ByVal crColor As Integer) As Integer
	Private Declare Function CreateBrushIndirect Lib "gdi32" (ByRef lpLogBrush As Integer) As Integer
	
	'**迷路ワイド用API
	Private Declare Function Escape Lib "gdi32" (ByVal hdc As Integer, ByVal nEscape As Integer, ByVal nCount As Integer, ByRef lpInData As Integer, ByRef lpOutData As Integer) As Integer
	Private Declare Function SaveDC Lib "gdi32" (ByVal hdc As Integer) As Integer
	Private Declare Function RestoreDC Lib "gdi32" (ByVal hdc As Integer, ByVal nSavedDC As Integer) As Integer
	
	'**エンハンスドメタファイル
	Private Declare Function CloseEnhMetaFile Lib "gdi32" (ByVal hdc As Integer) As Integer
	''' <summary>
	''' Each Copy*MetaFile is declared twice: the String overload writes the copy to the named file,
	''' and the Integer overload is called with 0 to get an in-memory copy.
	''' </summary>
	Private Declare Auto Function CopyEnhMetaFile Lib "gdi32" (ByVal hemfSrc As Integer, ByVal lpszFile As String) As Integer
	Private Declare Auto Function CopyEnhMetaFile Lib "gdi32" (ByVal hemfSrc As Integer, ByVal lpNull As Integer) As Integer
	Private Declare Auto Function CopyMetaFile Lib "gdi32" (ByVal hmfSrc As Integer, ByVal lpszFile As String) As Integer
	Private Declare Auto Function CopyMetaFile Lib "gdi32" (ByVal hmfSrc As Integer, ByVal lpNull As Integer) As Integer
	Private Declare Auto Function CreateEnhMetaFile Lib "gdi32" (ByVal hdcRef As Integer, ByVal lpFileName As String, ByRef lpRect As Integer, ByVal lpDescription As String) As Integer
	Private Declare Auto Function CreateEnhMetaFile Lib "gdi32" (ByVal hdcRef As Integer, ByVal Dummy As Integer, ByRef lpRect As Integer, ByVal lpDescription As String) As Integer
	Private Declare Function DeleteEnhMetaFile Lib "gdi32" (ByVal hemf As Integer) As Integer
	Private Declare Function PlayEnhMetaFile Lib "gdi32" (ByVal hdc As Integer, ByVal hemf As Integer, ByRef lpRect As Integer) As Integer
	
	Private Declare Function GdiComment Lib "gdi32" (ByVal hdc As Integer, ByVal cbSize As Integer, ByRef lpData As BEGINGROUPTYPE) As Integer

	Private Declare Function GdiComment Lib "gdi32" (ByVal hdc As Integer, ByVal cbSize As Integer, ByRef lpData As ENDGROUPTYPE) As Integer
	
	''' <summary>
	''' Called with a zero buffer, GetMetaFileBitsEx returns the byte count the bits need; the
	''' aliased name keeps this size query apart from the Byte overload below, which fills a buffer.
	''' </summary>
	Private Declare Function GetMetaFileBitsGetSize Lib "gdi32"  Alias "GetMetaFileBitsEx"(ByVal hMf As Integer, ByVal nSize As Integer, ByVal lpBuffer As Integer) As Integer

	Private Declare Function GetMetaFileBitsEx Lib "gdi32" (ByVal hMf As Integer, ByVal nSize As Integer, ByRef Buffer As Byte) As Integer
	
	Private Const GDICOMMENT_IDENTIFIER As Integer = &H43494447
	Private Const GDICOMMENT_BEGINGROUP As Integer = 2
	Private Const GDICOMMENT_ENDGROUP As Integer = 3
	
	''' <summary>
	''' Writes a begin-group record into the enhanced recording, so hdcMF must be open and the call
	''' paired with EndEnhGroup. Len of the seven-Integer structure is 28 bytes; ndescription stays
	''' 0, so no description text follows the bounds.
	''' </summary>
	Public Sub BeginEnhGroup(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
		Dim GrpStart As BEGINGROUPTYPE
		
		GrpStart.ident = GDICOMMENT_IDENTIFIER
		GrpStart.comment = GDICOMMENT_BEGINGROUP
		GrpStart.Left_Renamed = x1
		GrpStart.Top = y1
		GrpStart.right_Renamed = x2
		GrpStart.bottom = y2
		
		GdiComment(hdcMF, Len(GrpStart), GrpStart)
	End Sub
	
	Public Sub EndEnhGroup()
		Dim grpend As ENDGROUPTYPE
		
		grpend.ident = GDICOMMENT_IDENTIFIER
		grpend.comment = GDICOMMENT_ENDGROUP
		
		GdiComment(hdcMF, Len(grpend), grpend)
	End Sub
	
	''' <summary>
	''' In WMF mode the group start is nine Shorts, 18 bytes, handed to Escape through its first
	''' element. The bounds are stored as Shorts, so coordinates outside -32768..32767 overflow in
	''' the implicit conversion.
	''' </summary>
	Public Sub BeginGroup(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
		Dim GrpStart(8) As Short
		
		If Enhanced Then
			BeginEnhGroup(x1, y1, x2, y2)
			Exit Sub
		End If
		
		GrpStart(0) = -1
		GrpStart(1) = -1 'id
		GrpStart(2) = GDICOMMENT_BEGINGROUP 'type
		GrpStart(3) = 8 'len
		GrpStart(4) = 0 'rsv
		GrpStart(5) = x1
		GrpStart(6) = y1
		GrpStart(7) = x2
		GrpStart(8) = y2
		Escape(hdcMF, 15, 18, GrpStart(0), 0)
	End Sub
	
	''' <summary>
	''' Same pattern as BeginGroup with five Shorts, 10 bytes, and no bounds; each BeginGroup needs
	''' a matching EndGroup in the same mode.
	''' </summary>
	Public Sub EndGroup()
		Dim GrpEnd(4) As Short
		
		If Enhanced Then
			EndEnhGroup()
			Exit Sub
		End If
		
		GrpEnd(0) = -1
		GrpEnd(1) = -1 'id
		GrpEnd(2) = GDICOMMENT_ENDGROUP 'type
		GrpEnd(3) = 0 'len
		GrpEnd(4) = 0 'rsv
		Escape(hdcMF, 15, 10, GrpEnd(0), 0)
	End Sub
	''' <summary>
	''' Frees a handle from EndDrawToHandle with the delete call that matches the current Enhanced
	''' flag, then zeroes the caller's variable through ByRef so a repeat call does nothing.
	''' </summary>
	Public Sub DeleteMetafileHandle(ByRef hMF As Integer)
		If hMF <> 0 Then
			If Enhanced Then
				DeleteEnhMetaFile(hMF)
			Else
				DeleteMetaFile(hMF)
			End If
			hMF = 0
		End If
	End Sub
	
	''' <summary>
	''' Recording DC: nonzero only between a Start call and the End method that closes it; every
	''' Change method selects into it.
	''' </summary>
	Private hdcMF As Integer
	Private m_BkColor As Integer
	Private m_BkMode As Integer
	Private m_CharSet As Byte
	Private m_DrawColor As Integer
	Private m_DrawMode As Integer
	Private m_DrawStyle As Integer
	Private m_DrawWidth As Integer
	Private m_FillColor As Integer
	Private m_FillStyle As Integer
	Private m_TextAlign As Short
	Private m_TextColor As Integer
	Private m_TextRotation As Single
	Private m_TextSpacing As Short
	Private m_PolyFillMode As Short
	Private m_FontSize As Integer
	Private m_FontBold As Boolean
	Private m_FontItalic As Boolean
	Private m_FontUnderline As Boolean
	Private m_FontStrikethru As Boolean
	Private m_FontName As String
	''' <summary>
	''' Flags meaning a pen, brush or font setting needs rebuilding; UpdateObject checks them and
	''' each Change method clears its own.
	''' </summary>
	Private bPenChanged As Boolean
	Private bBrushChanged As Boolean
	Private bFontChanged As Boolean
	Private Points(,) As Integer
	Private m_DataLen As Integer
	
	Private edw, edh As Integer
	
	''' <summary>
	''' Chooses EMF over WMF in every method; keep it unchanged from StartDraw through the End call
	''' and DeleteMetafileHandle, since each branches on it to pick matching GDI calls.
	''' </summary>
	Public Enhanced As Boolean
	''' <summary>
	''' Drawing bounds saved by StartDraw in both modes, in the caller's coordinates.
	''' </summary>
	Public xRight, xLeft, yTop, yBottom As Integer
	
	'8/1/10 樹形図作成時のメタファイル生成開始　追加
	Public Sub StartDraw(ByVal hdc As Integer, ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nRight As Integer, ByVal nBottom As Integer)
		
		' In enhanced mode the bounds go to StartEnhDraw with 0 in place of hdc, so its
		' window-based branch runs.
		xLeft = nLeft
		yTop = nTop
		xRight = nRight
		yBottom = nBottom
		
		If Enhanced Then
			StartEnhDraw(0, nLeft, nTop, nRight, nBottom)
			Exit Sub
		End If
		
		'MetafileComposerオリジナル手順では、ビットマップ→メタファイル→貼付で、
		'メタファイル内部でビットマップは倍率ベースでX,Y拡大可変だった
		'樹形図などで自動調整しサイズが変わることの方が多く、アスペクト比保持もオプションにされていた
		'メタファイルは-32768～32768の範囲ならどこでも書けて都合が良いことから、
		'今バージョンでは全座標で専用関数を呼ばない限りビットマップ作成時の座標をそのままメタファイル座標に引き継ぐ様に書き換え
		hdcMF = CreateMetaFile(0)
		edw = nRight - nLeft
		edh = nBottom - nTop
		
		Call SetWindowOrgEx(hdcMF, nLeft, nTop, 0)
		Call SetWindowExtEx(hdcMF, nRight - nLeft, nBottom - nTop, 0)
		
		' The DC state is saved after the mapping is set and before any defaults are selected, so
		' the RestoreDC(-1) in each WMF End path unwinds to this point before closing.
		Call SaveDC(hdcMF)
		
		dev_BkMode = 1 '透過
		dev_BkColor = ColorTranslator.ToOle(Color.White)
		dev_PolyFillMode = 1
		SetBkMode(hdcMF, dev_BkMode)
		SetPolyFillMode(hdcMF, dev_PolyFillMode)
		
		m_BkMode = 1 '透過
		m_BkColor = ColorTranslator.ToOle(Color.White)
		
		m_DrawColor = ColorTranslator.ToOle(Color.Black)
		m_TextColor = ColorTranslator.ToOle(Color.Black)
		m_DrawMode = 13
		m_DrawWidth = 1
		m_DrawStyle = 0
		m_FillStyle = 1
		m_FillColor = ColorTranslator.ToOle(Color.Black)
		m_PolyFillMode = 1 '交互モード
		m_CharSet = 1
		m_FontName = "ＭＳ Ｐゴシック"
		' The default font size is a tenth of the bound height; with Option Strict Off the Double
		' quotient is rounded to even, so a height of 305 gives 30.5 and then 30.
		m_FontSize = Math.Abs(nBottom - nTop) / 10
		
		dev_PenColor = 0
		dev_PenStyle = 0
		dev_PenWidth = 1
		' Pen, brush and font are created and selected now so drawing can start without
		' UpdateObject; each replaces and deletes the object selected before it.
		ChangePen()
		ChangeBrush()
		ChangeFont()
	End Sub
	
	''' <summary>
	''' Converts the pixel bounds into the frame rectangle for CreateEnhMetaFile. Each coordinate is
	''' multiplied by the factor from Pixel2Himetric and divided by DisplayScaling, which falls back
	''' to 1 when it returns 0. With a factor of 2, a scaling of 1.25 and nRight 200, rect(2)
	''' becomes 320.
	''' </summary>
	Public Sub StartEnhDraw(ByVal hdc As Integer, ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nRight As Integer, ByVal nBottom As Integer)
		Dim xHimeMtrc, yHimeMtrc As Single
		Dim xLarge, yLarge As Integer
		Dim rect(3) As Integer
		
		Dim DispScale As Single = DisplayScaling()
		If DispScale = 0.0 Then DispScale = 1.0
		
		' With hdc 0 the factors come from a temporary Graphics on picWork, released and disposed
		' at once. Otherwise they come from hdc, and the right and bottom edges are clamped to
		' HimetricMaxWidth and HimetricMaxHeight.
		If hdc = 0 Then
			Dim g As Graphics = MetafileComposer.frmMain.picWork.CreateGraphics
			Pixel2Himetric(g.GetHdc.ToInt32, xHimeMtrc, yHimeMtrc)
			g.ReleaseHdc()
			g.Dispose()
			rect(0) = nLeft * xHimeMtrc / DispScale
			rect(1) = nTop * yHimeMtrc / DispScale
			rect(2) = nRight * xHimeMtrc / DispScale
			rect(3) = nBottom * yHimeMtrc / DispScale
		Else
			xLarge = HimetricMaxWidth(hdc)
			yLarge = HimetricMaxHeight(hdc)
			Pixel2Himetric(hdc, xHimeMtrc, yHimeMtrc)
			rect(0) = nLeft * xHimeMtrc / DispScale
			rect(1) = nTop * yHimeMtrc / DispScale
			rect(2) = nRight * xHimeMtrc / DispScale
			rect(3) = nBottom * yHimeMtrc / DispScale
			
			If rect(2) >= xLarge Then rect(2) = xLarge
			If rect(3) >= yLarge Then rect(3) = yLarge
		End If
		' The four rect elements go from element 0 in left, top, right, bottom order; 0 as the
		' file name keeps the recording in memory. No SaveDC is done here, matching the enhanced
		' End paths, which skip RestoreDC.
		hdcMF = CreateEnhMetaFile(hdc, 0, rect(0), "")
		
		' These defaults repeat those of StartDraw, so both formats begin with the same pen, brush
		' and font.
		m_BkMode = 1 '透過
		m_BkColor = ColorTranslator.ToOle(Color.White)
		
		m_DrawColor = ColorTranslator.ToOle(Color.Black)
		m_TextColor = ColorTranslator.ToOle(Color.Black)
		m_DrawMode = 13
		m_DrawWidth = 1
		m_DrawStyle = 0
		m_FillStyle = 1
		m_FillColor = ColorTranslator.ToOle(Color.Black)
		m_PolyFillMode = 1 '交互モード
		m_CharSet = 1
		m_FontName = "ＭＳ Ｐゴシック"
		m_FontSize = Math.Abs(nBottom - nTop) / 10
		
		ChangePen()
		ChangeBrush()
		ChangeFont()
		
	End Sub
	
	
	''' <summary>
	''' xExt and yExt matter only for WMF, where they go to CreateMetafilePicture as the picture
	''' extents; with no recording open the result is Nothing.
	''' </summary>
	Public Function EndDraw(Optional ByRef xExt As Integer = 10000, Optional ByRef yExt As Integer = 10000) As System.Drawing.Image
		Dim hMF As Integer
		
		If hdcMF = 0 Then
			EndDraw = Nothing
			
		ElseIf Enhanced Then 'エンハンスドメタファイル時
			' ハンドルを取得後作業メタファイル使用直後だからDC破棄
			hMF = CloseEnhMetaFile(hdcMF)
			hdcMF = 0
			' ハンドルからエンハンスドメタファイル作成（削除はMetaFile側が自動で処理）
			EndDraw = New System.Drawing.Imaging.Metafile(New IntPtr(hMF), True)
			'hMF を MetaFile の Dispose を待たず直接削除してはならない、WMF-PictureBox絡みの不具合発生
			
		Else 'WMF時：描写作業後DCの状態を復元する
			Call RestoreDC(hdcMF, -1)
			
			hMF = CloseMetaFile(hdcMF)
			hdcMF = 0
			
			EndDraw = StdPictureCreator.CreateMetafilePicture(hMF, xExt, yExt, False)
			
		End If
		
	End Function
	
	''' <summary>
	''' Closes the recording and gives the raw handle to the caller, who then owns it and should
	''' free it with DeleteMetafileHandle while Enhanced keeps the same value; 0 comes back when
	''' nothing was open.
	''' </summary>
	Public Function EndDrawToHandle(Optional ByRef xExt As Integer = 10000, Optional ByRef yExt As Integer = 10000) As Integer
		If hdcMF = 0 Then
			EndDrawToHandle = 0
		ElseIf Enhanced Then
			EndDrawToHandle = CloseEnhMetaFile(hdcMF)
		Else
			RestoreDC(hdcMF, -1)
			EndDrawToHandle = CloseMetaFile(hdcMF)
		End If
		hdcMF = 0
	End Function
	
	''' <summary>
	''' Puts a copy on the clipboard and deletes the original, so the clipboard holds the only
	''' surviving handle; when closing yields 0 the function keeps its default False.
	''' </summary>
	Public Function EndDrawToClipboard(Optional ByRef xExt As Integer = 10000, Optional ByRef yExt As Integer = 10000) As Boolean
		Dim MF As StdPictureCreator.METAFILEPICTTYPE
		Dim hMF, hn As Integer
		
		If hdcMF = 0 Then
			EndDrawToClipboard = False
		Else
			If Enhanced Then 'エンハンスドメタファイル時
				hMF = CloseEnhMetaFile(hdcMF)
				hdcMF = 0
				If hMF <> 0 Then
					' The clipboard is opened for frmMain's window and emptied before
					' SetClipboardData, so the new data replaces whatever was there.
					OpenClipboard(frmMain.Handle.ToInt32)
					EmptyClipboard()
					SetClipboardData(14, CopyEnhMetaFile(hMF, 0))
					CloseClipboard()
					DeleteEnhMetaFile(hMF)
					hMF = 0
					EndDrawToClipboard = True
				End If
			Else 'WMF時
				Call RestoreDC(hdcMF, -1)
				
				hMF = CloseMetaFile(hdcMF)
				hdcMF = 0
				
				' The picture block carries the caller's extents, 10000 by 10000 when omitted, and
				' the copied handle; its 16 bytes go into a GlobalAlloc block that the clipboard
				' takes over.
				MF.xExt = xExt
				MF.yExt = yExt
				MF.mm = 8
				
				MF.hMF = CopyMetaFile(hMF, 0)
				
				If MF.hMF <> 0 Then
					hn = StdPictureCreator.GlobalAlloc(66, 16)
					RtlMoveMemory(StdPictureCreator.GlobalLock(hn), MF, 16)
					StdPictureCreator.GlobalUnlock(hn)
					
					OpenClipboard(frmMain.Handle.ToInt32)
					EmptyClipboard()
					SetClipboardData(3, hn)
					CloseClipboard()
					EndDrawToClipboard = True
				End If
				DeleteMetaFile(hMF)
			End If
		End If
	End Function
	
	''' <summary>
	''' Any existing file is deleted first; if it still exists, the user is told it is
	''' write-protected and False is returned. Enhanced mode writes through CopyEnhMetaFile with the
	''' name and deletes both handles; WMF mode writes an 11-Short header, 22 bytes, then the raw
	''' bits.
	''' </summary>
	Public Function EndDrawToFile(ByVal SaveName As String, Optional ByRef xExt As Integer = 10000, Optional ByRef yExt As Integer = 10000) As Boolean
		Dim MF As StdPictureCreator.METAFILEPICTTYPE
		Dim BufSize As Integer
		Dim B() As Byte
		Dim P(1) As Byte
		Dim S(10) As Short
		Dim i, hMF As Integer
		Dim hFile As Integer
		
		If System.IO.File.Exists(SaveName) = True Then System.IO.File.Delete(SaveName)
		If System.IO.File.Exists(SaveName) = True Then
			GMsgBox("ファイル " & SaveName & " は書き込み禁止です。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			EndDrawToFile = False
		ElseIf hdcMF = 0 Then
			EndDrawToFile = False
		Else
			If Enhanced Then 'エンハンスドメタファイル時
				hMF = CloseEnhMetaFile(hdcMF)
				hdcMF = 0
				If hMF <> 0 Then
					DeleteEnhMetaFile(CopyEnhMetaFile(hMF, SaveName))
					DeleteEnhMetaFile(hMF)
					EndDrawToFile = True
				End If
			Else 'WMF時
				Call RestoreDC(hdcMF, -1)
				
				hMF = CloseMetaFile(hdcMF)
				hdcMF = 0
				
				MF.xExt = xExt
				MF.yExt = yExt
				MF.mm = 8
				
				MF.hMF = CopyMetaFile(hMF, 0)
				DeleteMetaFile(hMF)
				
				If MF.hMF <> 0 Then
					' A zero size means the bits cannot be read, so the copy is freed and False
					' returned.
					BufSize = GetMetaFileBitsGetSize(MF.hMF, 0, 0)
					If BufSize = 0 Then
						DeleteMetaFile(MF.hMF)
						EndDrawToFile = False
					Else
						ReDim B(BufSize - 1)
						GetMetaFileBitsEx(MF.hMF, BufSize, B(0))
						DeleteMetaFile(MF.hMF)
						
						' S(0) and S(1) are filled from these byte pairs by RMMShortFromByte; S(2)
						' to S(4), S(8) and S(9) stay 0.
						P(0) = &HD7
						P(1) = &HCD
						RMMShortFromByte(S(0), P(0), 2)
						P(0) = &HC6
						P(1) = &H9A
						RMMShortFromByte(S(1), P(0), 2)
						' The extents are divided by 2.54 and truncated: the default 10000 gives
						' 3937. An extent of 83231 or more no longer fits a Short and overflows; a
						' zero or negative result sets both to 1000.
						If MF.mm = 8 Then
							S(5) = Int(MF.xExt / 2.54)
							S(6) = Int(MF.yExt / 2.54)
						End If
						If S(5) <= 0 Or S(6) <= 0 Then
							S(5) = 1000
							S(6) = 1000
						End If
						S(7) = 1000
						' S(10) is the XOR of the first ten Shorts, so it must be computed after
						' all of them are set and before the header is written.
						For i = 0 To 9
							S(10) = S(10) Xor S(i)
						Next
						
						' Header S is written first, then buffer B; FileClose releases the number
						' FreeFile returned.
						hFile = FreeFile()
						FileOpen(hFile, SaveName, OpenMode.Binary, OpenAccess.Write)
						FilePut(hFile, S)
						FilePut(hFile, B)
						FileClose(hFile)
						EndDrawToFile = True
					End If
				End If
			End If
		End If
		
	End Function
	
	''' <summary>
	''' Copies the 16-byte picture structure out under a lock, then gives the same block to the
	''' clipboard, which owns it from then on, so the caller must not free hmem afterwards.
	''' </summary>
	Public Sub GetMetafileSize(ByVal hmem As Integer)
		Dim MFPicture As StdPictureCreator.METAFILEPICTTYPE
		Dim tmem As Integer
		
		tmem = StdPictureCreator.GlobalLock(hmem)
		RtlMoveMemory(MFPicture, tmem, 16)
		StdPictureCreator.GlobalUnlock(hmem)
		OpenClipboard(0)
		EmptyClipboard()
		SetClipboardData(3, hmem)
		CloseClipboard()
	End Sub
	
	
	'エンハンスドメタファイルのデバイスコンテキストを取得するためのコード
	
	
	Public ReadOnly Property hdc() As Integer
		Get
			' 0 before StartDraw and after any End method.
			hdc = hdcMF
		End Get
	End Property
	
	''' <summary>
	''' Creates a pen from the style, width and colour fields and selects it, deleting the object it
	''' displaces so only the newest pen remains. If CreatePen fails, the current pen stays and the
	''' flag is still cleared.
	''' </summary>
	Private Sub ChangePen()
		Dim hPen As Integer
		
		hPen = CreatePen(m_DrawStyle, m_DrawWidth, m_DrawColor)
		If hPen <> 0 Then DeleteObject(modMain.SelectObject(hdcMF, hPen))
		bPenChanged = False
	End Sub
	
	''' <summary>
	''' LogBrush holds style, colour and hatch as three Integers, passed through its first element.
	''' Fill style 1 leaves colour and hatch at 0; any style above 1 becomes a hatched brush with
	''' index m_FillStyle - 2, so style 3 gives hatch 1.
	''' </summary>
	Private Sub ChangeBrush()
		Dim hBrush, LogBrush(2) As Integer
		
		Select Case m_FillStyle
			Case 0 '中実
				LogBrush(0) = 0
				LogBrush(1) = m_FillColor
			Case 1 '非中実
				LogBrush(0) = 1
			Case Else '模様
				LogBrush(0) = 2
				LogBrush(1) = m_FillColor
				LogBrush(2) = m_FillStyle - 2
		End Select
		hBrush = CreateBrushIndirect(LogBrush(0))
		If hBrush <> 0 Then DeleteObject(modMain.SelectObject(hdcMF, hBrush))
		bBrushChanged = False
	End Sub
	
	''' <summary>
	''' Builds a .NET Font from name, point size, style flags and character set, and turns it into a
	''' GDI font only to read 60 bytes of its description into lf; that temporary handle is then
	''' deleted. Escapement and orientation become ten times m_TextRotation, so 45.5 gives 455. A
	''' new font is created from lf and selected, deleting the one it replaces.
	''' </summary>
	Private Sub ChangeFont()
		Dim X As Integer
		Dim hTmpFont As Integer
		Dim lf As LOGFONT
		Dim myFontStyle As FontStyle
		
		If m_FontBold = True Then myFontStyle = myFontStyle Or FontStyle.Bold
		If m_FontItalic = True Then myFontStyle = myFontStyle Or FontStyle.Italic
		If m_FontStrikethru = True Then myFontStyle = myFontStyle Or FontStyle.Strikeout
		If m_FontUnderline = True Then myFontStyle = myFontStyle Or FontStyle.Underline
		Dim dev_Font As Font = New Font(m_FontName, CType(m_FontSize, Single), myFontStyle, GraphicsUnit.Point, m_CharSet)
		
		hTmpFont = dev_Font.ToHfont.ToInt32
		GetObjectA(hTmpFont, 60, lf.lfHeight)
		DeleteObject(hTmpFont)
		lf.lfEscapement = CType((10.0! * m_TextRotation), Integer)
		lf.lfOrientation = CType((10.0! * m_TextRotation), Integer)
		X = CreateFontIndirectA(lf.lfHeight)
		If X <> 0 Then DeleteObject(SelectObject(hdcMF, X))
		dev_Font.Dispose()
		bFontChanged = False
	End Sub
	
	''' <summary>
	''' Rebuilds only the objects whose flag is set; call it after changing pen, brush or font
	''' fields and before the next drawing call, so the DC uses the new settings.
	''' </summary>
	Public Sub UpdateObject()
		If bPenChanged Then ChangePen()
		If bBrushChanged Then ChangeBrush()
		If bFontChanged Then ChangeFont()
	End Sub
End Class
