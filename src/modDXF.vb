' Imports a DXF drawing into the current page as layer groups of lines, curves and text, and can
' write a small fixed DXF file. DXFOpenFile lets CheckDelimiter find the line-break style, then
' reads alternating group-code and value lines through DXFInputValue and DXFInputText, passing
' each entity named after a code 0 to its reader. The readers share fid, gcode, the bNoRead flag
' that returns an already read code 0 to the main loop, the extents that GetScale turns into a
' scale, and the open block. INSERTs of blocks not yet read wait in BlockResolve until the
' ENTITIES section starts.
Option Compare Text
Option Strict Off
Option Explicit On

Module modDXF
	
	Public DXFObjNum As Integer
	
	Const C_CHECK_DXF As Integer = 0
	
	''' <summary>
	''' Upper bound given to Limit together with the page scale whenever an entity's line width is
	''' set.
	''' </summary>
	Const THIN_LINE As Single = 0.0!
	Const THICK_LINE As Single = 0.1!
	
	''' <summary>
	''' DXF colour number 256 means "by layer". Readers start with it; a code 62 value below it is
	''' turned into RGB by DXFColor, and a value equal to it makes the entity take its layer group's
	''' GroupLineColor when it is filed under that layer.
	''' </summary>
	Const C_BYLAYER As Integer = 256
	
	''' <summary>
	''' Number of valid records at the start of BlockResolve; reset to 0 for every import and
	''' lowered by ResolvePending as records are resolved.
	''' </summary>
	Dim nResolve As Integer
	
	''' <summary>
	''' Group code last read from the file. It is module-wide so that a reader which stops on code 0
	''' can leave that code for the main loop in DXFOpenFile, together with bNoRead.
	''' </summary>
	Dim gcode As Integer
	
	''' <summary>
	''' Drawing extents in file units, the union of $EXTMIN/$LIMMIN and $EXTMAX/$LIMMAX. They start
	''' at ±1E+33 so the first header value replaces them; a point x maps to the page as sc * (x -
	''' xmin), and y as canh - sc * (y - ymin).
	''' </summary>
	Dim xmin As Double
	Dim xmax As Double
	Dim ymin As Double
	Dim ymax As Double
	
	''' <summary>
	''' Base point from the $INSBASE header variable, kept in file units.
	''' </summary>
	Dim insx As Double
	Dim insy As Double
	
	''' <summary>
	''' File number of the DXF file being imported, shared by DXFInputValue, DXFInputText and
	''' DXFCount; CheckDelimiter and DXFSaveFile use their own local numbers.
	''' </summary>
	Dim fid As Integer
	''' <summary>
	''' Set by a reader that has already consumed the code 0 which starts the next item. The main
	''' loop then skips one code read and uses gcode = 0 as it stands, so the next entity name is
	''' read as text rather than as a code.
	''' </summary>
	Dim bNoRead As Boolean
	''' <summary>
	''' True from a BLOCK header that added a new block group until the next ENDBLK. While it is
	''' set, the readers file their objects under clayers(BlockName) instead of their layer, and no
	''' layer colour is applied.
	''' </summary>
	Dim bWithinBlock As Boolean
	
	''' <summary>
	''' Chosen in the import dialog: makes the page black and the default line and text colours
	''' white; DXFColor also returns white rather than black for numbers outside 1 to 6.
	''' </summary>
	Dim bBkgBlack As Boolean
	''' <summary>
	''' Chosen in the import dialog: when set, TEXT and MTEXT with a width factor other than 1 get a
	''' "&lt;FWIDTH n&gt;" prefix, n being the factor in percent, so 0.8 gives 80.
	''' </summary>
	Dim bTextScaling As Boolean
	
	''' <summary>
	''' Collection key ("BLOCK:" plus the name) of the block whose entities are being read; ENDBLK
	''' clears it.
	''' </summary>
	Dim BlockName As String
	
	''' <summary>
	''' Last LINE or POLYLINE object read. DXFLine appends to it when the next line continues it,
	''' DXFPolyline creates it, DXFPolylineVertex adds points to it and DXFPolylineSeqend completes
	''' and clears it. DXFOpenFile, DXFDimension and DXFLeader declare their own local m0, which
	''' hides this one.
	''' </summary>
	Dim m0 As MfMake
	
	''' <summary>
	''' $ANGDIR value; with 0, the default, arc and ellipse angles run upward from start to end, and
	''' any other value makes them run downward.
	''' </summary>
	Dim angdir As Integer
	Dim aunits As Integer
	''' <summary>
	''' $TEXTSIZE in file units; multiplied by the scale it is the default pixel height for TEXT,
	''' MTEXT and dimension text.
	''' </summary>
	Dim defth As Double
	
	''' <summary>
	''' Line-break style found by CheckDelimiter: 1 for CR, 2 for LF, 3 for CR+LF. DXFInputValue and
	''' DXFInputText read nothing for any other value.
	''' </summary>
	Dim nDelim As Integer
	
	''' <summary>
	''' Page area for the drawing: the canvas size less 20. canh also flips Y, because file Y grows
	''' upward and page Y grows downward.
	''' </summary>
	Dim canw As Integer
	Dim canh As Integer
	
	''' <summary>
	''' Last file chosen, offered again as the dialog's default name.
	''' </summary>
	Dim DXFFileName As String
	
	''' <summary>
	''' $DIMBLK, $DIMBLK1 and $DIMBLK2 header values as read.
	''' </summary>
	Dim DimBlk As String
	Dim DimBlk1 As String
	Dim DimBlk2 As String
	
	''' <summary>
	''' One INSERT entity held until its block exists. val is indexed by group code and holds each
	''' value as text (val(0) is "INSERT", val(2) the block key, val(50) the rotation in radians);
	''' aBlockName and bInBlock record the block being defined when the INSERT was read, so the
	''' copies go into that block later.
	''' </summary>
	Private Structure tagResolve
		Dim val() As String
		''' <summary>
		''' Must be called before val is used, because a structure's array field starts as Nothing;
		''' 101 slots cover every group code DXFInsert stores, the highest being 71.
		''' </summary>
		Public Sub Initialize()
			ReDim val(100)
		End Sub
		Public aBlockName As String
		Public bInBlock As Boolean
	End Structure
	
	''' <summary>
	''' Pending INSERT records; only the first nResolve are valid. DXFInsert keeps the array at
	''' least one slot longer than the count, which ResolvePending relies on when it shifts records
	''' down.
	''' </summary>
	Dim BlockResolve() As tagResolve
	
	''' <summary>
	''' One DIMSTYLE table row. DimLdrBlk holds the handle from code 341, which DXFLeader turns into
	''' "BLOCK_ID:handle" and matches against a block group's LoopStr.
	''' </summary>
	Private Structure Name2Dimstyle
		Dim Name As String
		Dim DimLdrBlk As String
		Dim DimBlk As String
		Dim DimBlk1 As String
		Dim DimBlk2 As String
	End Structure
	
	''' <summary>
	''' One LTYPE table row: the type's name, the page line style chosen for its dash pattern and,
	''' for dot styles, the absolute length of the first dash, used to tell dots from dashes.
	''' </summary>
	Private Structure Name2LType
		Dim Name As String
		Dim Style As LineStyleConstants
		Dim Length As Single
	End Structure
	
	''' <summary>
	''' One STYLE table row: Vertical from bit 4 of code 70, FixedHeight from code 40 (0 means not
	''' fixed), WidthFactor from code 41. GetTextStyle applies it to TEXT and MTEXT.
	''' </summary>
	Private Structure Name2Style
		Dim Name As String
		Dim Vertical As Boolean
		Dim FixedHeight As Double
		Dim WidthFactor As Double
	End Structure
	
	''' <summary>
	''' Reads single characters until the first CR or LF and stops there: CR then LF gives 3, CR
	''' then anything else gives 1, a lone LF gives 2. Only the first break is examined, so mixed
	''' break styles later in the file go unnoticed. With no break before end of file, nDelim keeps
	''' its earlier value.
	''' </summary>
	Private Sub CheckDelimiter(ByVal f As String)
		Dim fid As Integer
		Dim n As Integer
		
		fid = FreeFile
		FileOpen(fid, f, OpenMode.Input)
		Do While Not EOF(fid)
			n = Asc(InputString(fid, 1))
			' The character after a CR is consumed only to tell CR from CR+LF; the file is closed
			' straight afterwards, so nothing is lost.
			If n = 13 Then
				n = Asc(InputString(fid, 1))
				If n = 10 Then
					nDelim = 3
				Else
					nDelim = 1
				End If
				Exit Do
			ElseIf n = 10 Then 
				nDelim = 2
				Exit Do
			End If
		Loop 
		FileClose(fid)
	End Sub
	
	''' <summary>
	''' Maps DXF colour numbers 1 to 6 to pure red, yellow, green, cyan, blue and magenta. Every
	''' other number, including 7, all higher numbers and a negative value from a LAYER row, becomes
	''' white on a black background and black otherwise; 3 gives RGB(0, 255, 0), and 8 on a white
	''' page gives black.
	''' </summary>
	Private Function DXFColor(ByVal nIndex As Integer) As Integer
		
		Select Case nIndex
			Case 1
				DXFColor = RGB(255, 0, 0)
			Case 2
				DXFColor = RGB(255, 255, 0)
			Case 3
				DXFColor = RGB(0, 255, 0)
			Case 4
				DXFColor = RGB(0, 255, 255)
			Case 5
				DXFColor = RGB(0, 0, 255)
			Case 6
				DXFColor = RGB(255, 0, 255)
			Case Else
				If bBkgBlack Then
					DXFColor = RGB(255, 255, 255)
				Else
					DXFColor = RGB(0, 0, 0)
				End If
		End Select
	End Function
	
	''' <summary>
	''' Reads one line from fid character by character up to the break chosen by nDelim and returns
	''' Val of it: blanks are ignored, "  10" gives 10 and non-numeric text gives 0. With CR+LF the
	''' LF is read and dropped, so the next call starts on the next line. The result is a Single, so
	''' values keep only about seven significant digits.
	''' </summary>
	Private Function DXFInputValue() As Single
		Dim t As String
		Dim c As String
		
		t = ""
		' Each branch ends the line on a different character; a value of nDelim outside 1 to 3
		' returns 0 without reading.
		Select Case nDelim
			Case 1
				Do 
					c = InputString(fid, 1)
					If Asc(c) = 13 Then
						DXFInputValue = Val(t)
						Exit Do
					End If
					t = t & c
				Loop 
			Case 2
				Do 
					c = InputString(fid, 1)
					If Asc(c) = 10 Then
						DXFInputValue = Val(t)
						Exit Do
					End If
					t = t & c
				Loop 
			Case 3
				Do 
					c = InputString(fid, 1)
					If Asc(c) = 13 Then
						c = InputString(fid, 1)
						DXFInputValue = Val(t)
						Exit Do
					End If
					t = t & c
				Loop 
		End Select
	End Function
	
	''' <summary>
	''' The same line reader as DXFInputValue, but it returns the text as it stands, blanks
	''' included, so callers compare names such as "LINE" or "$EXTMIN" directly. An nDelim outside 1
	''' to 3 gives an empty string without reading.
	''' </summary>
	Private Function DXFInputText() As String
		Dim t As String
		Dim c As String
		
		t = ""
		Select Case nDelim
			Case 1
				Do 
					c = InputString(fid, 1)
					If Asc(c) = 13 Then
						DXFInputText = t
						Exit Do
					End If
					t = t & c
				Loop 
			Case 2
				Do 
					c = InputString(fid, 1)
					If Asc(c) = 10 Then
						DXFInputText = t
						Exit Do
					End If
					t = t & c
				Loop 
			Case 3
				Do 
					c = InputString(fid, 1)
					If Asc(c) = 13 Then
						c = InputString(fid, 1)
						DXFInputText = t
						Exit Do
					End If
					t = t & c
				Loop 
			Case Else
				DXFInputText = ""
		End Select
	End Function
	
	''' <summary>
	''' Recursive B-spline basis of order k on knot vector X at parameter t, used by DXFSpline.
	''' Order 1 returns 1 when X(i) &lt;= t &lt;= X(i + 1) and otherwise the default 0; both ends
	''' are inclusive, so two neighbouring bases can both be 1 at a shared knot. For knots 0, 0, 1,
	''' 1 with i = 0, k = 2, t = 0.5: p = 0.5 because the first span is empty, q = (1 - 0.5) / 1 =
	''' 0.5, so the result is 0 * 0.5 + 1 * 0.5 = 0.5.
	''' </summary>
	Private Function knotfunc(ByVal X() As Double, ByVal i As Integer, ByVal k As Integer, ByVal t As Double) As Double
		' An index past the end of X raises an error that is passed over, so that statement is
		' skipped and the function keeps whatever was assigned before it.
		On Error Resume Next
		Dim v As Double
		Dim p As Double
		Dim q As Double
		
		If (k = 1) Then
			If t < X(i) Then Exit Function
			If t > X(i + 1) Then Exit Function
			knotfunc = 1.0#
		Else
			v = X(i + k - 1) - X(i)
			' A zero-length span weights its half by 0.5 instead of dividing by zero.
			If v = 0 Then
				p = 0.5
			Else
				p = (t - X(i)) / v
			End If
			v = X(i + k) - X(i + 1)
			If v = 0 Then
				q = 0.5
			Else
				q = (X(i + k) - t) / v
			End If
			knotfunc = knotfunc(X, i, k - 1, t) * p + knotfunc(X, i + 1, k - 1, t) * q
		End If
	End Function
	
	''' <summary>
	''' Writes to a fixed path, one group code or value a line: a header whose extents run from 0 to
	''' ten times the canvas size, then an LTYPE table of five types, then the closing EOF.
	''' </summary>
	Public Sub DXFSaveFile()
		
		Dim fid As Integer
		
		' The output path is fixed and the file is opened for Output, so each call replaces what
		' was there.
		fid = FreeFile
		FileOpen(fid, "c:\dxf\testdxf.dxf", OpenMode.Output)
		
		'----- Header section.
		PrintLine(fid, 0)
		PrintLine(fid, "SECTION")
		PrintLine(fid, 2)
		PrintLine(fid, "HEADER")
		PrintLine(fid, 9)
		PrintLine(fid, "$EXTMIN")
		PrintLine(fid, 10)
		PrintLine(fid, "0")
		PrintLine(fid, 20)
		PrintLine(fid, "0")
		PrintLine(fid, 9)
		PrintLine(fid, "$EXTMAX")
		PrintLine(fid, 10)
		PrintLine(fid, CStr(CanvasWidth * 10))
		PrintLine(fid, 20)
		PrintLine(fid, CStr(CanvasHeight * 10))
		PrintLine(fid, 0)
		PrintLine(fid, "ENDSEC")
		
		'----- Table section
		PrintLine(fid, 0)
		PrintLine(fid, "SECTION")
		PrintLine(fid, 2)
		PrintLine(fid, "TABLES")
		
		'----- LTYPE table.
		PrintLine(fid, 0)
		PrintLine(fid, "TABLE")
		PrintLine(fid, 2)
		PrintLine(fid, "LTYPE")
		' Code 70 of a TABLE gives its maximum entry count; 9 is written here.
		PrintLine(fid, 70)
		PrintLine(fid, 9)
		PrintLine(fid, 0)
		PrintLine(fid, "LTYPE")
		PrintLine(fid, 2)
		PrintLine(fid, "CONTINUOUS")
		PrintLine(fid, 3)
		PrintLine(fid, "実線")
		' For each type, 72 is the alignment code 65 (ASCII "A"), 40 the total pattern length, 73
		' the number of elements and each 49 one element, negative for a gap. DASHED below is 2
		' and -2, so its total is 4.
		PrintLine(fid, 72)
		PrintLine(fid, "65")
		PrintLine(fid, 40)
		PrintLine(fid, "0")
		PrintLine(fid, 73)
		PrintLine(fid, "0")
		PrintLine(fid, 0)
		PrintLine(fid, "LTYPE")
		PrintLine(fid, 2)
		PrintLine(fid, "DASHED")
		PrintLine(fid, 3)
		PrintLine(fid, "破線")
		PrintLine(fid, 72)
		PrintLine(fid, "65")
		PrintLine(fid, 40)
		PrintLine(fid, "4")
		PrintLine(fid, 73)
		PrintLine(fid, "2")
		PrintLine(fid, 49)
		PrintLine(fid, "2")
		PrintLine(fid, 49)
		PrintLine(fid, "-2")
		PrintLine(fid, 0)
		PrintLine(fid, "LTYPE")
		PrintLine(fid, 2)
		PrintLine(fid, "DOT")
		PrintLine(fid, 3)
		PrintLine(fid, "点線")
		PrintLine(fid, 72)
		PrintLine(fid, "65")
		PrintLine(fid, 40)
		PrintLine(fid, "2")
		PrintLine(fid, 73)
		PrintLine(fid, "2")
		PrintLine(fid, 49)
		PrintLine(fid, "1")
		PrintLine(fid, 49)
		PrintLine(fid, "-1")
		PrintLine(fid, 0)
		PrintLine(fid, "LTYPE")
		PrintLine(fid, 2)
		PrintLine(fid, "DASHDOT")
		PrintLine(fid, 3)
		PrintLine(fid, "一点鎖線")
		PrintLine(fid, 72)
		PrintLine(fid, "65")
		PrintLine(fid, 40)
		' DASHDOT's elements are 2, -1, 1, -1, total 5; a first dash longer than the third element
		' and equal gaps are what DXFOpenFile reads back as DashDot.
		PrintLine(fid, "5")
		PrintLine(fid, 73)
		PrintLine(fid, "4")
		PrintLine(fid, 49)
		PrintLine(fid, "2")
		PrintLine(fid, 49)
		PrintLine(fid, "-1")
		PrintLine(fid, 49)
		PrintLine(fid, "1")
		PrintLine(fid, 49)
		PrintLine(fid, "-1")
		PrintLine(fid, 0)
		PrintLine(fid, "LTYPE")
		PrintLine(fid, 2)
		PrintLine(fid, "DASHDOTDOT")
		PrintLine(fid, 3)
		PrintLine(fid, "二点鎖線")
		PrintLine(fid, 72)
		PrintLine(fid, "65")
		PrintLine(fid, 40)
		PrintLine(fid, "7")
		PrintLine(fid, 73)
		PrintLine(fid, "6")
		PrintLine(fid, 49)
		PrintLine(fid, "2")
		PrintLine(fid, 49)
		PrintLine(fid, "-1")
		PrintLine(fid, 49)
		PrintLine(fid, "1")
		PrintLine(fid, 49)
		PrintLine(fid, "-1")
		PrintLine(fid, 49)
		PrintLine(fid, "1")
		PrintLine(fid, 49)
		PrintLine(fid, "-1")
		PrintLine(fid, 0)
		PrintLine(fid, "ENDTAB")
		PrintLine(fid, 0)
		PrintLine(fid, "ENDSEC")
		PrintLine(fid, 0)
		PrintLine(fid, "EOF")
		
		FileClose(fid)
	End Sub
	
	''' <summary>
	''' Imports a DXF file into the page. After both dialogs, the main loop reads one group code per
	''' pass, or reuses gcode when bNoRead is set. Code 0 is followed by an item name: table rows
	''' and block bounds are read here, entities go to their readers, and each of these stops after
	''' reading the next item's code 0 and sets bNoRead. Code 9 header variables set extents, angle
	''' direction and text size; other codes' value lines are read and dropped. Escape or the EOF
	''' item ends the loop.
	''' </summary>
	Public Sub DXFOpenFile()
		Dim dlg As New OpenFileDialog
		dlg.FileName = DXFFileName
		dlg.CheckFileExists = True
		dlg.CheckPathExists = True
		dlg.ShowReadOnly = False
		dlg.Filter = "DXFﾌｧｲﾙ(*.dxf)|*.dxf|すべて(*.*)|*.*"
		If dlg.ShowDialog() = DialogResult.Cancel Then Exit Sub
		
		Dim t0 As String
		
		Dim clayers As New MfPageObj
		
		' m0 here is local and hides the module's m0; the module field is reached as modDXF.m0
		' below.
		Dim m, m0, mn As MfMake
		
		Dim knots As Integer
		Dim knt() As Single
		Dim il As Integer
		Dim it As Integer
		Dim layer As String
		
		' Table rows are kept in file order in arrays of 101 slots; each count stops at 100, so
		' any further rows overwrite index 100.
		Dim di(100) As Name2Dimstyle
		Dim ndi As Integer
		
		Dim sc As Single
		
		Dim bPointSkip As Boolean
		
		Dim bpoly As Boolean
		
		Dim ns(100) As Name2Style
		Dim nns As Integer
		
		Dim nl1(100) As Name2LType
		Dim nt1 As Integer
		
		DXFFileName = dlg.FileName
		
		' When CheckDelimiter has found no line break, the import stops with a message.
		CheckDelimiter(DXFFileName)
		If nDelim = 0 Then
			GMsgBox("DXFファイルの改行コードは CR+LF、LF、CR のいずれかでなければなりません。<BR>これらの改行コードが混在するときは正常に読み込めません。", MsgBoxStyle.Exclamation)
			Exit Sub
		End If
		
		' Extents start inverted so that any header value replaces them; if none is read, GetScale
		' finds xmin still at 1E+33 and falls back to a scale of 1.
		xmin = 1.0E+33
		ymin = 1.0E+33
		xmax = -1.0E+33
		ymax = -1.0E+33
		
		' A margin of 20 is kept off the canvas size for the drawing area.
		canw = CanvasWidth - 20
		canh = CanvasHeight - 20
		
		CenterAlign(frmDXF)
		With frmDXF
			If (.ShowDialog() = DialogResult.Cancel) Then Exit Sub
			
			Application.DoEvents()
			
			bPointSkip = .optPointSkip.Checked
			bBkgBlack = .chkBkgBlack.Checked
			bTextScaling = .chkTextScaling.Checked
		End With
		
		' If the current page already holds objects, frmMain.DoAddPage(0) is called before the
		' background colour is set on MfCollection(MfPage).
		If (MfCollection(MfPage).Count() > 0) Then
			frmMain.DoAddPage(0)
		End If
		If bBkgBlack Then
			MfCollection(MfPage).BackColor = RGB(0, 0, 0)
		Else
			MfCollection(MfPage).BackColor = RGB(255, 255, 255)
		End If
		
		mn = Nothing
		' The module's m0 may still hold the last line of an earlier import, which the first LINE
		' would otherwise be joined onto.
		modDXF.m0 = Nothing
		bNoRead = False
		bWithinBlock = False
		angdir = 0
		
		' Pending INSERT records from an earlier import are discarded and the list starts with 101
		' empty slots.
		nResolve = 0
		ReDim BlockResolve(100)
		
		' Layer "0" exists before any table is read, so entities on layer 0 have a group even when
		' the file defines no such layer; a LAYER row named 0 then only updates its colours.
		m = New MfMake
		m.FigType = FigTypeConstants.FIG_GROUP
		If bBkgBlack Then
			m.LineColor = RGB(255, 255, 255)
			m.TextColor = RGB(255, 255, 255)
		Else
			m.LineColor = RGB(0, 0, 0)
			m.TextColor = RGB(0, 0, 0)
		End If
		m.ObjectName = "LAYER:0"
		clayers.Add(m, m.ObjectName)
		
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		
		fid = FreeFile
		FileOpen(fid, DXFFileName, OpenMode.Input)
		Do
			
			' Escape ends reading early; what has been read so far is still added to the page
			' below.
			If EscKeyDown() Then Exit Do
			
			' The previous reader has already read this code 0, so it must not be read again.
			If bNoRead Then
				bNoRead = False
			Else
				gcode = CInt2(DXFInputValue())
			End If
			
			Select Case gcode
				
				Case 0
					
					t0 = DXFInputText()
					' Option Compare Text makes these name matches ignore case, so "line" also
					' matches "LINE".
					Select Case t0
						
						'------------------------------------------------------------
						' レイヤー定義
						'------------------------------------------------------------
						Case "LAYER"
							' LAYER row: code 2 gives the name and 62 the colour number. At the
							' next code 0 an existing layer of that name, such as the pre-made
							' "LAYER:0", takes the new line colour and the default text colour,
							' and a new name is added to clayers. The code 0 is left in gcode for
							' the main loop.
							m = New MfMake
							m.FigType = FigTypeConstants.FIG_GROUP
							If bBkgBlack Then
								m.LineColor = RGB(255, 255, 255)
								m.TextColor = RGB(255, 255, 255)
							Else
								m.LineColor = RGB(0, 0, 0)
								m.TextColor = RGB(0, 0, 0)
							End If
							
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 2
										m.ObjectName = "LAYER:" & DXFInputText()
									Case 62
										m.LineColor = DXFColor(CInt2(DXFInputValue()))
									Case 0
										If clayers.Exists(m.ObjectName) Then
											m0 = clayers(m.ObjectName)
											m0.LineColor = m.LineColor
											m0.TextColor = m.TextColor
										Else
											clayers.Add(m, m.ObjectName)
										End If
										bNoRead = True
										Exit Do
									Case Else
										t0 = DXFInputText()
								End Select
							Loop 
						' LTYPE row: code 73 is the element count, capped by DXFCount, 40 the
						' total length and each 49 one element; a pattern with no elements is
						' Solid. Once every element is in, two give Dot with Length = |first|;
						' four give DashDot when element 0 is longer than element 2 and elements 1
						' and 3 are equal; six give DashDotDot when elements 2 and 4 match,
						' element 0 is longer and all gaps are equal; anything else gives Solid.
						Case "LTYPE"
							il = 0
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 2
										nl1(nt1).Name = DXFInputText
									Case 73
										knots = DXFCount(CInt2(DXFInputValue()))
										If knots <= 0 Then Exit Select
										ReDim knt(knots)
									Case 40
										sc = DXFInputValue
										If knots <> 0 Then Exit Select
										nl1(nt1).Style = LineStyleConstants.Solid
									Case 49
										sc = DXFInputValue
										If knt Is Nothing OrElse il >= knots Then Exit Select
										knt(il) = sc
										il = il + 1
										If il <> knots Then Exit Select
										' A symmetric pair such as 2, -2 also revisits the
										' earliest row styled Dot: if its Length is greater than
										' this dash, it becomes Dash. With the file DXFSaveFile
										' writes, DASHED (2, -2) first becomes Dot with Length 2;
										' then DOT (1, -1) finds it, 2 > 1, so DASHED becomes Dash
										' and DOT stays Dot with Length 1.
										If knots = 2 Then
											If knt(0) = -knt(1) Then
												For it = 0 To nt1 - 1
													If nl1(it).Style = LineStyleConstants.Dot Then
														If nl1(it).Length > Math.Abs(knt(0)) Then
															nl1(it).Style = LineStyleConstants.Dash
														End If
														Exit For
													End If
												Next 
												nl1(nt1).Style = LineStyleConstants.Dot
												nl1(nt1).Length = Math.Abs(knt(0))
											Else
												nl1(nt1).Style = LineStyleConstants.Dot
												nl1(nt1).Length = Math.Abs(knt(0))
											End If
										ElseIf knots = 4 Then 
											If knt(0) > knt(2) And knt(1) = knt(3) Then
												nl1(nt1).Style = LineStyleConstants.DashDot
											Else
												nl1(nt1).Style = LineStyleConstants.Solid
											End If
										ElseIf knots = 6 Then 
											If knt(0) > knt(2) And knt(2) = knt(4) And knt(1) = knt(3) And knt(3) = knt(5) Then
												nl1(nt1).Style = LineStyleConstants.DashDotDot
											Else
												nl1(nt1).Style = LineStyleConstants.Solid
											End If
										Else
											nl1(nt1).Style = LineStyleConstants.Solid
										End If
									Case 0
										If nt1 < 100 Then nt1 = nt1 + 1
										bNoRead = True
										Exit Do
									Case Else
										t0 = DXFInputText()
								End Select
							Loop 
						' STYLE row: bit 4 of code 70 marks vertical text, 40 a fixed height and
						' 41 a width factor; GetTextStyle looks the row up again by name.
						Case "STYLE"
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 2
										ns(nns).Name = DXFInputText()
									Case 70
										If (CInt2(DXFInputValue()) And 4) = 4 Then
											ns(nns).Vertical = True
										End If
									Case 40
										ns(nns).FixedHeight = DXFInputValue()
									Case 41
										ns(nns).WidthFactor = DXFInputValue()
									Case 0
										If nns < 100 Then nns = nns + 1
										bNoRead = True
										Exit Do
									Case Else
										t0 = DXFInputText()
								End Select
							Loop 
							
						' DIMSTYLE row: code 341 is the handle of the leader arrow block, 6 and 7
						' the names of the first and second arrow blocks. DXFLeader reads back
						' only DimLdrBlk.
						Case "DIMSTYLE"
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 2
										di(ndi).Name = DXFInputText()
									Case 341
										di(ndi).DimLdrBlk = DXFInputText()
									Case 6
										di(ndi).DimBlk1 = DXFInputText()
									Case 7
										di(ndi).DimBlk2 = DXFInputText()
									Case 0
										If ndi < 100 Then ndi = ndi + 1
										bNoRead = True
										Exit Do
									Case Else
										t0 = DXFInputText()
								End Select
							Loop 
							
						' BLOCK header: a new group keyed "BLOCK:" plus the name. Its handle (code
						' 5) goes to LoopStr as "BLOCK_ID:handle" for DXFLeader, its layer (code
						' 8) to CommentStr when that layer exists, and its base point (10, 20),
						' unscaled, to XFuncStr and YFuncStr, which ResolveInsert, DXFDimension
						' and DXFLeader read back with Val to place copies of the children.
						Case "BLOCK"
							
							m = New MfMake
							m.FigType = FigTypeConstants.FIG_GROUP
							If bBkgBlack Then
								m.LineColor = RGB(255, 255, 255)
								m.TextColor = RGB(255, 255, 255)
							Else
								m.LineColor = RGB(0, 0, 0)
								m.TextColor = RGB(0, 0, 0)
							End If
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 2
										BlockName = "BLOCK:" & DXFInputText()
										m.ObjectName = BlockName
									Case 5
										m.LoopStr = "BLOCK_ID:" & DXFInputText()
									Case 8
										layer = "LAYER:" & DXFInputText()
										If clayers.Exists(layer) Then
											m.CommentStr = layer
										End If
									Case 10
										m.XFuncStr = CStr(DXFInputValue())
									Case 20
										m.YFuncStr = CStr(DXFInputValue())
									' Only a block name not yet in clayers starts a new group and
									' sets bWithinBlock; a repeated name adds nothing and leaves
									' bWithinBlock as it was.
									Case 0
										If Not clayers.Exists(m.ObjectName) Then
											clayers.Add(m, m.ObjectName)
											bWithinBlock = True
										End If
										bNoRead = True
										Exit Do
									Case Else
										t0 = DXFInputText()
								End Select
							Loop 
							
						' m still refers to the group made by the BLOCK branch, because only the
						' LAYER and BLOCK branches assign m in this loop, so the handle and layer
						' found here update that block.
						Case "ENDBLK"
							
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 5
										m.LoopStr = "BLOCK_ID:" & DXFInputText()
									Case 8
										layer = "LAYER:" & DXFInputText()
										If clayers.Exists(layer) Then
											m.CommentStr = layer
										End If
									Case 0
										bWithinBlock = False
										BlockName = vbNullString
										bNoRead = True
										Exit Do
									Case Else
										t0 = DXFInputText()
								End Select
							Loop 
							
						' The readers below consume their entity's groups up to the next code 0
						' and set bNoRead, except that DXFPolylineVertex and DXFPolylineSeqend
						' read nothing when m0 is Nothing; all take clayers to file new objects
						' under a layer or block.
						Case "LINE"
							DXFLine(clayers, nl1, nt1)
							
						Case "SPLINE"
							DXFSpline(clayers, nl1, nt1)
							
						Case "CIRCLE"
							DXFCircle(clayers, nl1, nt1)
							
						Case "ELLIPSE"
							DXFEllipse(clayers, nl1, nt1)
							
						Case "ARC"
							DXFArc(clayers, nl1, nt1)
							
						' A skipped POINT's groups are read one by one by the main loop's other
						' Case branches and dropped.
						Case "POINT"
							If Not bPointSkip Then
								DXFPoint(clayers, nl1, nt1)
							End If
							
						Case "SOLID"
							DXFSolid(clayers, nl1, nt1)
							
						Case "TEXT"
							DXFText(clayers, ns, nns)
							
						Case "MTEXT"
							DXFMText(clayers, ns, nns)
							
						Case "DIMENSION"
							DXFDimension(clayers, nl1, nt1)
							
						' bpoly makes VERTEX and SEQEND count only after a POLYLINE header, whose
						' object DXFPolyline leaves in the module's m0.
						Case "POLYLINE"
							bpoly = True
							DXFPolyline(clayers, nl1, nt1)
							
						Case "VERTEX"
							If bpoly Then
								DXFPolylineVertex()
							End If
							
						Case "SEQEND"
							If bpoly Then
								DXFPolylineSeqend()
								bpoly = False
							End If
							
						Case "LWPOLYLINE"
							DXFLWPolyline(clayers, nl1, nt1)
							
						Case "INSERT"
							DXFInsert(clayers)
							
						Case "LEADER"
							DXFLeader(clayers, nl1, nt1, di, ndi)
							
						' Reads the section name directly. By the time ENTITIES starts every block
						' has been read, so pending INSERTs made inside blocks can now find their
						' blocks.
						Case "SECTION"
							gcode = CInt2(DXFInputValue())
							t0 = DXFInputText()
							If t0 = "ENTITIES" Then
								' Resolve the delayed INSERT items.
								ResolvePending(clayers)
							End If
						Case "EOF"
							Exit Do
						' Items with no branch, such as TRACE or TABLE, are skipped: their groups
						' fall through to the outer Case branches, which read and drop each value
						' line.
						Case Else
					End Select
					
					'---------------------------------------------------
					
				Case 1
					t0 = DXFInputText()
					
				' At this level code 2 carries table names, so the "2 LAYER" after "0 TABLE" is
				' dropped here and only "0 LAYER" rows reach the LAYER branch above.
				Case 2
					t0 = DXFInputText()
					
				' A header variable: its name line is followed by one or more code and value
				' pairs, which each branch reads itself.
				Case 9
					
					t0 = DXFInputText()
					Select Case t0
						
						'-------------------------------------------------------------------------------
						' 角度方向
						'-------------------------------------------------------------------------------
						Case "$ANGDIR"
							gcode = CInt2(DXFInputValue())
							angdir = CInt2(DXFInputValue())
							'-------------------------------------------------------------------------------
							' 角度単位
							'-------------------------------------------------------------------------------
						Case "$AUNITS"
							gcode = CInt2(DXFInputValue())
							aunits = CInt2(DXFInputValue())
							'-------------------------------------------------------------------------------
							' デフォルトのテキスト高さ
							'-------------------------------------------------------------------------------
						Case "$TEXTSIZE"
							gcode = CInt2(DXFInputValue())
							defth = DXFInputValue()
							'-------------------------------------------------------------------------------
							' EXTMIN
							'-------------------------------------------------------------------------------
						Case "$EXTMIN"
							' Collects codes 10 and 20 and stops at the first other code, normally
							' 30, leaving it in gcode with bNoRead set; the main loop then drops
							' its value line through Case Else.
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 10
										sc = DXFInputValue()
										If sc < xmin Then xmin = sc
									Case 20
										sc = DXFInputValue()
										If sc < ymin Then ymin = sc
									Case Else
										Exit Do
								End Select
							Loop 
							bNoRead = True
							'-------------------------------------------------------------------------------
							' EXTMAX
							'-------------------------------------------------------------------------------
						Case "$EXTMAX"
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 10
										sc = (DXFInputValue())
										If sc > xmax Then xmax = sc
									Case 20
										sc = (DXFInputValue())
										If sc > ymax Then ymax = sc
									Case Else
										Exit Do
								End Select
							Loop 
							bNoRead = True
							'-------------------------------------------------------------------------------
							' LIMMIN
							'-------------------------------------------------------------------------------
						Case "$LIMMIN"
							' LIMMIN and LIMMAX widen the same extents as EXTMIN and EXTMAX, so
							' the page is fitted to the union of both areas.
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 10
										sc = DXFInputValue
										If sc < xmin Then xmin = sc
									Case 20
										sc = DXFInputValue
										If sc < ymin Then ymin = sc
									Case Else
										Exit Do
								End Select
							Loop 
							bNoRead = True
							'-------------------------------------------------------------------------------
							' LIMMAX
							'-------------------------------------------------------------------------------
						Case "$LIMMAX"
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 10
										sc = DXFInputValue
										If sc > xmax Then xmax = sc
									Case 20
										sc = DXFInputValue
										If sc > ymax Then ymax = sc
									Case Else
										Exit Do
								End Select
							Loop 
							bNoRead = True
							'-------------------------------------------------------------------------------
							' Drawing origin.
							'-------------------------------------------------------------------------------
						Case "$INSBASE"
							Do
								gcode = CInt2(DXFInputValue())
								Select Case gcode
									Case 10
										insx = DXFInputValue()
									Case 20
										insy = DXFInputValue()
									Case Else
										Exit Do
								End Select
							Loop 
							bNoRead = True
							'-------------------------------------------------------------------------------
							' $DIMBLK
							'-------------------------------------------------------------------------------
						Case "$DIMBLK"
							' The first read takes the code line, the second the block name.
							gcode = CInt2(DXFInputValue())
							DimBlk = DXFInputText()
							'-------------------------------------------------------------------------------
							' $DIMBLK1
							'-------------------------------------------------------------------------------
						Case "$DIMBLK1"
							gcode = CInt2(DXFInputValue())
							DimBlk1 = DXFInputText()
							'-------------------------------------------------------------------------------
							' $DIMBLK2
							'-------------------------------------------------------------------------------
						Case "$DIMBLK2"
							gcode = CInt2(DXFInputValue())
							DimBlk2 = DXFInputText()
							'-------------------------------------------------------------------------------
							' 無視
							'-------------------------------------------------------------------------------
						Case "$INSBASE"
						Case Else
					End Select
					
				Case Else
					t0 = DXFInputText()
					
			End Select
			
			' Processes window messages between groups so the window stays responsive while
			' reading.
			Application.DoEvents()
		Loop 
		FileClose(fid)
		
		' BlockResolve is released; INSERTs still pending, whose block never appeared, are
		' dropped.
		mn = Nothing
		BlockResolve = Nothing
		' Block groups stay off the page and show only through copies made for INSERT, DIMENSION
		' and LEADER. A layer group loses its "LAYER:" key name and, when it has children, is
		' completed with GroupComplete and added to the page after its children; empty layers are
		' left out.
		For Each m In clayers
			If InStr(m.ObjectName, "BLOCK:") <> 1 Then
				m.ObjectName = ""
				If (m.ChildrenCount() > 0) Then
					m.GroupComplete(0, 0, 0, 0)
					For Each m0 In m.Children
						Call AddMfItem(m0)
					Next 
					AddMfItem(m)
				End If
			End If
		Next 
		
		System.Windows.Forms.Cursor.Current = Cursors.Default
		frmMain.Redraw(False)
	End Sub
	
	''' <summary>
	''' Linear search of the first nlt LTYPE rows by name, case-insensitive under Option Compare
	''' Text. A name not found returns the enum's default zero value.
	''' </summary>
	Private Function GetLineStyle(ByVal t As String, ByVal lt() As Name2LType, ByVal nlt As Integer) As LineStyleConstants
		Dim il As Integer
		
		For il = 0 To nlt - 1
			
			If lt(il).Name = t Then
				GetLineStyle = lt(il).Style
				Exit For
			End If
			
		Next 
	End Function
	
	''' <summary>
	''' DIMENSION entity. Code 2 names the block holding the dimension's drawn geometry; when that
	''' block is in clayers its children are copied and moved to the point in codes 12/22. Without
	''' the block, type 0 is drawn as small marker squares, connecting lines and its text, and type
	''' 3 as one line. The reader stops at the next code 0 and sets bNoRead.
	''' </summary>
	Private Sub DXFDimension(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		
		Dim sc As Double
		
		Dim dx As Double
		Dim dy As Double
		
		Dim tht As Double
		
		Dim t0 As String
		Dim block0 As String
		Dim txt As String
		Dim ind As Long
		
		Dim il As Integer
		
		Dim x0, y0, x1, y1, dx2, dy2, x3, y3, x4, y4, x5, y5 As Double
		
		Dim dr As MfMake
		Dim tr As Double
		
		' DXFDimension
		'************************************************************
		On Error GoTo 0
		
		' GetScale's result depends only on the header extents, so this is the same scale the
		' other readers use.
		sc = GetScale()
		
		' Default text height in pixels; it is replaced by the measured caption height once the
		' text is sized.
		Dim lz As Double = defth * sc
		
		' This local m0 hides the module's line-joining object, so dimensions never join onto a
		' previous LINE.
		Dim m0 As MfMake
		Dim m As New MfMake
		
		Dim colr As Integer = C_BYLAYER
		Dim dimtyp As Integer
		
		Do
			
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					t0 = "LAYER:" & DXFInputText()
				Case 2
					block0 = "BLOCK:" & DXFInputText()
				Case 6
					ind = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 70
					dimtyp = CInt2(DXFInputValue())
				Case 1
					txt = DXFInputText()
				' Codes 10 to 15 and 20 to 25 are scaled and flipped like every other point; 12
				' and 22 stay in file units because the block copy below adds them before scaling.
				Case 10
					x0 = sc * (DXFInputValue() - xmin)
				Case 20
					y0 = canh - sc * (DXFInputValue() - ymin)
				Case 11
					x1 = sc * (DXFInputValue() - xmin)
				Case 21
					y1 = canh - sc * (DXFInputValue() - ymin)
				Case 12
					dx2 = DXFInputValue()
				Case 22
					dy2 = DXFInputValue()
				Case 13
					x3 = sc * (DXFInputValue() - xmin)
				Case 23
					y3 = canh - sc * (DXFInputValue() - ymin)
				Case 14
					x4 = sc * (DXFInputValue() - xmin)
				Case 24
					y4 = canh - sc * (DXFInputValue() - ymin)
				Case 15
					x5 = sc * (DXFInputValue() - xmin)
				Case 25
					y5 = canh - sc * (DXFInputValue() - ymin)
				Case 50
					tht = DXFInputValue()
				Case 0
					If Len(block0) > 0 Then
						If clayers.Exists(block0) Then
							m0 = clayers(block0)
						End If
					End If
					If Not m0 Is Nothing Then
						''================================================
						Dim aa As Double, bb As Double
						' Children are stored in page units, so each point goes back to file units
						' relative to the block base (aa, bb) and out again at the insertion
						' point. With sc = 2, xmin = 10 and aa = 5, a child at X = 30 gives dx =
						' 30 / 2 + 10 - 5 = 20; with dx2 = 100 the copy lands at 2 * (100 + 20 -
						' 10) = 220.
						With m0
							aa = Val(.XFuncStr)
							bb = Val(.YFuncStr)
							t0 = .CommentStr
							For Each m In .Children
								dr = New MfMake
								m.CopyObject(dr, False, False)
								Dim o As MfMake = dr
								With o
									For il = 0 To .DataCount() - 1
										dx = .DataX(il) / sc + xmin - aa
										dy = (canh - .DataY(il)) / sc + ymin - bb
										.DataX(il) = sc * (dx2 + dx - xmin)
										.DataY(il) = canh - sc * (dy2 + dy - ymin)
									Next 
									.CalcPoints()
								End With
								' Copies go into the block being read, otherwise into the block's
								' own layer from CommentStr; when neither applies they are not
								' kept.
								If bWithinBlock Then
									clayers(BlockName).Children.Add(dr)
									dr.MfParent = clayers(BlockName)
								ElseIf Len(t0) > 0 Then 
									clayers(t0).Children.Add(dr)
									dr.MfParent = clayers(t0)
								End If
							Next 
						End With
					Else
						' A throwaway string object measures the dimension text: tr keeps its
						' width and lz its height, used below to centre the text on (x1, y1).
						If Len(txt) > 0 Then
							m = New MfMake
							With m
								.FigType = FigTypeConstants.FIG_FUNDAMENTAL
								.FundType = "string"
								.WrapMode = MfMake.WrapModeConstants.WRAP_AUTOSIZE
								.SetDiagonal(0, 0, 100, 100)
								If lz > 0 Then .FontSize = Pixel2PointY(lz)
								DXFSetText(m, txt)
								.AutoCaptionSize()
								tr = .SizeX()
								lz = .SizeY()
							End With
						End If
						
						' Only the low four bits of code 70 pick the dimension type; the higher
						' bits are flags.
						Select Case (dimtyp And 15)
							Case 0
								m = New MfMake
								With m
									.FigType = FigTypeConstants.FIG_FUNDAMENTAL
									.FundType = "rect"
									.SetDiagonal(x0 - 1, y0 - 1, x0 + 1, y0 + 1)
									.CalcPoints()
									.FillColor = RGB(0, 0, 0)
									.FillStyle = FillStyleConstants.FSSolid
									' The LineColor set after AddObject overrides any layer colour
									' AddObject assigned.
									AddObject(clayers, t0, colr, m)
									' 基点
									.LineColor = RGB(255, 0, 0)
								End With
								
								m = New MfMake
								With m
									.FigType = FigTypeConstants.FIG_FUNDAMENTAL
									.FundType = "rect"
									.SetDiagonal(x1 - 1, y1 - 1, x1 + 1, y1 + 1)
									.CalcPoints()
									.FillColor = RGB(0, 0, 0)
									.FillStyle = FillStyleConstants.FSSolid
									AddObject(clayers, t0, colr, m)
									' 線終点
									.LineColor = RGB(0, 255, 255)
								End With
								
								m = New MfMake
								With m
									.FigType = FigTypeConstants.FIG_FUNDAMENTAL
									.FundType = "rect"
									.SetDiagonal(dx2 - 1, dy2 - 1, dx2 + 1, dy2 + 1)
									.CalcPoints()
									.FillColor = RGB(255, 255, 0)
									.FillStyle = FillStyleConstants.FSSolid
									AddObject(clayers, t0, colr, m)
									' 文字終端
									.LineColor = RGB(0, 0, 0)
								End With
								
								m = New MfMake
								With m
									.FigType = FigTypeConstants.FIG_FUNDAMENTAL
									.FundType = "rect"
									.SetDiagonal(x3 - 1, y3 - 1, x3 + 1, y3 + 1)
									.CalcPoints()
									.FillColor = RGB(0, 0, 0)
									.FillStyle = FillStyleConstants.FSSolid
									AddObject(clayers, t0, colr, m)
									' 第１終点
									.LineColor = RGB(0, 255, 0)
								End With
								
								m = New MfMake
								With m
									.FigType = FigTypeConstants.FIG_FUNDAMENTAL
									.FundType = "rect"
									.SetDiagonal(x4 - 1, y4 - 1, x4 + 1, y4 + 1)
									.CalcPoints()
									.FillColor = RGB(0, 0, 0)
									.FillStyle = FillStyleConstants.FSSolid
									AddObject(clayers, t0, colr, m)
									' 第２終点
									.LineColor = RGB(255, 0, 255)
								End With
								
								m = New MfMake
								With m
									.FigType = FigTypeConstants.FIG_LINE
									.LineWidth = THIN_LINE
									.AddData(x0, y0)
									.AddData(x4, y4)
									.CalcPoints()
									AddObject(clayers, t0, colr, m)
									
									' 基点～第２終点を結ぶ線
									.LineColor = RGB(255, 0, 0)
								End With
								' ただしmを流用しているためここでの一回目はThin LIne なしで
								With m
									' This block works on the same object as the one before, so
									' its points are appended after (x0, y0) and (x4, y4) and the
									' object goes to AddObject a second time. An angle tht other
									' than 0, 90, 180 or 270 adds no points here.
									.FigType = FigTypeConstants.FIG_LINE
									.LineWidth = THIN_LINE
									If tht = 0 Or tht = 180 Then
										.AddData(x4, y4)
										.AddData(x0, y0)
										.AddData(x3, y0)
										.AddData(x3, y3)
									ElseIf tht = 90 Or tht = 270 Then 
										.AddData(x4, y4)
										.AddData(x0, y0)
										.AddData(x0, y3)
										.AddData(x3, y3)
									End If
									.CalcPoints()
									AddObject(clayers, t0, colr, m)
									.LineWidth = THIN_LINE
									' 基点～第１終点を折れ線で結ぶ
									.LineColor = RGB(0, 0, 255)
								End With
								
								If Len(txt) > 0 Then
									m = New MfMake
									With m
										.FigType = FigTypeConstants.FIG_FUNDAMENTAL
										.FundType = "string"
										.WrapMode = MfMake.WrapModeConstants.WRAP_AUTOSIZE
										.SetDiagonal(x1 - tr / 2, y1 - lz / 2, x1 + tr / 2, y1 + lz / 2)
										If lz > 0 Then .FontSize = Pixel2PointY(lz)
										DXFSetText(m, txt)
										.FontEscapement = tht
										.AutoCaptionSize()
										If bBkgBlack Then .TextColor = RGB(255, 255, 255)
									End With
									' 文字終端 寸法文字テキスト
									AddObject(clayers, t0, colr, m)
								End If
							' Type 3: one line from the point in 15/25 to the point in 10/20, with
							' its own colour number applied directly.
							Case 3
								m = New MfMake
								With m
									.FigType = FigTypeConstants.FIG_LINE
									.LineStyle = LineStyleConstants.Solid
									.LineWidth = Limit(sc, 0, THICK_LINE)
									If bBkgBlack Then
										.LineColor = RGB(255, 255, 255)
									End If
									.AddData(x5, y5)
									.AddData(x0, y0)
									.CalcPoints()
									If colr < C_BYLAYER Then
										.LineColor = DXFColor(colr)
									End If
								End With
								AddObject(clayers, t0, colr, m)
						End Select
					End If
					Exit Do
				Case Else
					DXFInputText()
			End Select
			
		Loop 
		
		' The loop ended on code 0, which is handed back to the main loop.
		bNoRead = True
		
	End Sub
	
	''' <summary>
	''' Files m the way the readers do: into the block being defined, otherwise under an existing
	''' layer, where BYLAYER colour takes the group's GroupLineColor. An empty or unknown layer name
	''' leaves m unattached, so it never reaches the page.
	''' </summary>
	Private Sub AddObject(ByVal clayers As MfPageObj, ByVal LayerName As String, ByVal col As Integer, ByVal m As MfMake)
		If bWithinBlock Then
			clayers(BlockName).Children.Add(m)
			m.MfParent = clayers(BlockName)
		ElseIf Len(LayerName) > 0 Then 
			If clayers.Exists(LayerName) Then
				clayers(LayerName).Children.Add(m)
				m.MfParent = clayers(LayerName)
				If col = C_BYLAYER Then
					m.LineColor = clayers(LayerName).GroupLineColor
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' LINE entity. A line that starts exactly where the module's m0 ends and has the same line
	''' style is appended to m0 instead of becoming a new object, so LINE (0,0)-(10,0) followed by
	''' (10,0)-(10,5) ends as one three-point object. A new line becomes m0 for the next one; the
	''' colour and layer of an appended line are not applied.
	''' </summary>
	Private Sub DXFLine(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		Dim bnew As Boolean
		
		Dim xo, yo, xp, yp As Double
		' DXFLine
		'****************************************************
		
		sc = GetScale()
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_LINE
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			If bBkgBlack Then .LineColor = RGB(255, 255, 255)
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					xo = sc * (DXFInputValue() - xmin)
				Case 20
					yo = canh - sc * (DXFInputValue() - ymin)
				Case 11
					xp = sc * (DXFInputValue() - xmin)
				Case 21
					yp = canh - sc * (DXFInputValue() - ymin)
				Case 0
					If Not m0 Is Nothing Then
						' The end point is compared with = on scaled Doubles, so only exactly
						' equal coordinates join.
						If m0.LineStyle = m.LineStyle AndAlso m0.TermX = xo And m0.TermY = yo Then
							m0.AddData(xp, yp)
							m0.CalcPoints()
							bnew = True
						End If
					End If
					
					' bnew is True when the line has been appended to m0.
					If Not bnew Then
						m.AddData(xo, yo)
						m.AddData(xp, yp)
						
						m.CalcPoints()
						
						If colr >= C_BYLAYER Then
						Else
							m.LineColor = DXFColor(colr)
						End If
						If bWithinBlock Then
							clayers(BlockName).Children.Add(m)
							m.MfParent = clayers(BlockName)
						ElseIf Len(layer) > 0 Then 
							If clayers.Exists(layer) Then
								clayers(layer).Children.Add(m)
								m.MfParent = clayers(layer)
								If colr = C_BYLAYER Then
									m.LineColor = clayers(layer).GroupLineColor
								End If
							End If
						End If
						
						m0 = m
					End If
					
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
		Loop 
	End Sub
	
	''' <summary>
	''' POLYLINE header: creates the module's m0 and files it under its layer or block at once,
	''' before any vertex exists; DXFPolylineVertex fills it and DXFPolylineSeqend completes or
	''' removes it. Bit 1 of code 70 marks it closed.
	''' </summary>
	Private Sub DXFPolyline(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim colr As Integer
		Dim layer As String
		
		
		'*********************************************************************
		sc = GetScale()
		m0 = New MfMake
		With m0
			.FigType = FigTypeConstants.FIG_LINE
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSTransparent
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m0.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m0.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 70
					If (CInt2(DXFInputValue()) And 1) > 0 Then
						m0.Closed = True
					End If
				Case 0
					If colr < C_BYLAYER Then
						m0.LineColor = DXFColor(colr)
					End If
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m0)
						m0.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						If clayers.Exists(layer) Then
							clayers(layer).Children.Add(m0)
							m0.MfParent = clayers(layer)
							If colr = C_BYLAYER Then
								m0.LineColor = clayers(layer).GroupLineColor
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
			
		Loop 
	End Sub
	
	''' <summary>
	''' VERTEX: appends the last 10/20 pair read to m0 when the next code 0 arrives. With no m0
	''' nothing is read, and the vertex's groups are dropped by the main loop.
	''' </summary>
	Private Sub DXFPolylineVertex()
		Dim sc As Double
		Dim x, y As Double
		
		' DXFPolylineVertex
		'********************************************************
		If Not m0 Is Nothing Then
			sc = GetScale()
			
			Do
				gcode = CInt2(DXFInputValue())
				Select Case gcode
					Case 10
						x = sc * (DXFInputValue() - xmin)
					Case 20
						y = canh - sc * (DXFInputValue() - ymin)
					Case 0
						m0.AddData(x, y)
						bNoRead = True
						Exit Sub
					Case Else
						DXFInputText()
				End Select
			Loop 
		End If
	End Sub
	
	''' <summary>
	''' SEQEND: at the next code 0, an m0 with two or more points is closed by repeating its start
	''' when flagged and then computed; with fewer points it is removed from its parent. Clearing m0
	''' keeps a following LINE from joining onto the polyline.
	''' </summary>
	Private Sub DXFPolylineSeqend()
		
		'**************************************************
		If Not m0 Is Nothing Then
			Do
				gcode = CInt2(DXFInputValue())
				Select Case gcode
					' Code -2 carries a handle, whose value line is read and dropped.
					Case -2
						DXFInputText()
					Case 0
						With m0
							If .DataCount >= 2 Then
								If .Closed Then .AddData(.StartX, .StartY)
								.CalcPoints()
							Else
								If .HasParent() Then .MfParent.DeleteChild(m0)
							End If
						End With
						m0 = Nothing
						bNoRead = True
						Exit Sub
					Case Else
						DXFInputText()
				End Select
			Loop 
		End If
	End Sub
	
	''' <summary>
	''' Piecewise quadratic blend over point triples. It steps i by 2 to the first triple with X(i)
	''' &lt;= t &lt;= X(i + 2), falling back to the last triple, n - 3; c is t's clamped fraction of
	''' that span and the result is Y(i)·w² + 2·Y(i+1)·c·w + Y(i+2)·c² with w = 1 - c. For X = 0, 1,
	''' 2, Y = 0, 2, 0 and t = 1: c = 0.5, giving 2 * 2 * 0.25 = 1. Equal end knots return Y(i).
	''' </summary>
	Private Function BSpline2(ByVal X() As Double, ByVal Y() As Double, ByVal n As Integer, ByVal t As Double) As Double
		Dim i As Integer
		Dim w As Double, c As Double
		
		i = 0
		Do
			If (X(i) <= t) And (t <= X(i + 2)) Then
				Exit Do
			End If
			i = i + 2
		Loop While i < n - 1
		If i >= n - 1 Then i = n - 3
		
		If X(i + 2) = X(i) Then
			BSpline2 = Y(i)
		Else
			c = (t - X(i)) / (X(i + 2) - X(i))
			If c <= 0 Then c = 0
			If c >= 1 Then c = 1
			w = 1 - c
			BSpline2 = Y(i) * w * w + 2 * Y(i + 1) * c * w + Y(i + 2) * c * c
		End If
	End Function
	
	''' <summary>
	''' SPLINE entity, sampled into a line of up to 201 points. Code 71 gives the degree, 72 the
	''' knot count and 73 the control point count; each 10/20 pair fills one control point slot and
	''' each 40 one knot. Each sample is the control points' average weighted by knotfunc of order
	''' degree + 1, and bit 1 of code 70 closes the curve.
	''' </summary>
	Private Sub DXFSpline(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		Dim i As Integer
		Dim p As Integer
		Dim knots As Integer
		Dim knt() As Double
		Dim X() As Double
		Dim Y() As Double
		Dim il As Integer
		Dim it As Integer
		Dim ipoint As Integer
		Dim id As Integer
		Dim dx, dy, d, ds As Double
		Dim t As Double
		Dim dv As Double
		
		'***********************************************************************
		
		sc = GetScale()
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_LINE
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSTransparent
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 70
					p = CInt2(DXFInputValue())
				Case 71
					knots = DXFCount(CInt2(DXFInputValue()))
				Case 72
					ipoint = DXFCount(CInt2(DXFInputValue()))
					it = 0
					ReDim knt(ipoint)
				Case 73
					id = DXFCount(CInt2(DXFInputValue()))
					il = 0
					ReDim X(id)
					ReDim Y(id)
				Case 10
					dv = sc * (DXFInputValue() - xmin)
					If Not X Is Nothing AndAlso il <= UBound(X) Then X(il) = dv
				' Code 20 advances il, so the slot index moves on once per 10/20 pair.
				Case 20
					dv = canh - sc * (DXFInputValue() - ymin)
					If Not Y Is Nothing AndAlso il <= UBound(Y) Then Y(il) = dv
					il = il + 1
				Case 40
					dv = DXFInputValue
					If Not knt Is Nothing AndAlso it <= UBound(knt) Then knt(it) = dv
					it = it + 1
				Case 0
					' Without knot values a vector of id + degree + 1 knots is built: three zeros,
					' then 1, 2, … up to ipoint - 5, repeated in the last two places. For 4 points
					' of degree 2: ipoint = 7, knots 0, 0, 0, 1, 2, 2, 2.
					If ipoint = 0 Then
						ipoint = id + knots + 1
						ReDim knt(ipoint)
						For i = 1 To ipoint - 5
							knt(2 + i) = i
						Next 
						If ipoint >= 2 Then
							knt(ipoint - 2) = ipoint - 5
							knt(ipoint - 1) = ipoint - 5
						End If
					End If
					' t runs from 0 to the last knot in 200 equal steps.
					d = knt(ipoint - 1) / 200
					For i = 0 To 200
						t = d * i
						dx = 0
						dy = 0
						ds = 0
						' ds sums the positive basis values; dividing by it keeps each point a
						' weighted average even where knotfunc's inclusive ends or 0.5 weights
						' make the sum differ from 1, and samples with ds = 0 are skipped.
						For il = 0 To id - 1
							dv = knotfunc(knt, il, knots + 1, t)
							If dv > 0 Then
								ds = ds + dv
								dx = dx + dv * X(il)
								dy = dy + dv * Y(il)
							End If
						Next 
						If ds > 0 Then
							m.AddData(dx / ds, dy / ds)
						End If
					Next 
					If (p And 1) = 1 Then
						m.AddData(m.StartX, m.StartY)
						m.Closed = True
					End If
					m.CalcPoints()
					If colr < C_BYLAYER Then
						m.LineColor = DXFColor(colr)
					End If
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						If clayers.Exists(layer) Then
							clayers(layer).Children.Add(m)
							m.MfParent = clayers(layer)
							If colr = C_BYLAYER Then
								m.LineColor = clayers(layer).GroupLineColor
							End If
						End If
					End If
					bNoRead = True
					Exit Do
				Case Else
					DXFInputText()
			End Select
		Loop 
	End Sub
	
	''' <summary>
	''' CIRCLE entity as a parametric curve: X = COS(T), Y = SIN(T) for T from 0 to 2π over the unit
	''' box -1..1, which SetDiagonal stretches onto the centre ± R in page units.
	''' </summary>
	Private Sub DXFCircle(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		
		Dim xo, yo, R As Double
		
		
		'***********************************************************************
		
		sc = GetScale()
		
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_FUNC2
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSTransparent
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					xo = sc * (DXFInputValue() - xmin)
				Case 20
					yo = canh - sc * (DXFInputValue() - ymin)
				Case 40
					R = sc * DXFInputValue()
				Case 0
					m.MinStr = "0"
					m.MaxStr = "2*PI"
					m.LimX1Str = "-1"
					m.LimX2Str = "1"
					m.LimY1Str = "-1"
					m.LimY2Str = "1"
					
					m.AutoRange = False
					
					m.XFuncStr = "X=COS(T)"
					m.YFuncStr = "Y=SIN(T)"
					' The point count is about π·R, passed through Limit with 64 and 1000; R = 50
					' pixels gives about 157.
					m.PointStr = CStr(Limit(CInt2(Math.PI * R), 64, 1000))
					m.Closed = True
					
					m.SetDiagonal(xo - R, yo - R, xo + R, yo + R)
					m.FuncRange()
					m.CalcPoints()
					
					If colr < C_BYLAYER Then
						m.LineColor = DXFColor(colr)
					End If
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						If clayers.Exists(layer) Then
							clayers(layer).Children.Add(m)
							m.MfParent = clayers(layer)
							If colr = C_BYLAYER Then
								m.LineColor = clayers(layer).GroupLineColor
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
			
		Loop 
	End Sub
	
	''' <summary>
	''' SOLID entity: a filled closed outline through the four corners in group order 1-2-3-4 and
	''' back to 1; the fill takes the line's colour.
	''' </summary>
	Private Sub DXFSolid(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		
		Dim x1, y1, x2, y2, x3, y3, x4, y4 As Double
		
		'***********************************************************************
		
		sc = GetScale()
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_LINE
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSSolid
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					x1 = sc * (DXFInputValue() - xmin)
				Case 20
					y1 = canh - sc * (DXFInputValue() - ymin)
				Case 11
					x2 = sc * (DXFInputValue() - xmin)
				Case 21
					y2 = canh - sc * (DXFInputValue() - ymin)
				Case 12
					x3 = sc * (DXFInputValue() - xmin)
				Case 22
					y3 = canh - sc * (DXFInputValue() - ymin)
				Case 13
					x4 = sc * (DXFInputValue() - xmin)
				Case 23
					y4 = canh - sc * (DXFInputValue() - ymin)
				Case 0
					With m
						.AddData(x1, y1)
						.AddData(x2, y2)
						.AddData(x3, y3)
						.AddData(x4, y4)
						.AddData(x1, y1)
						.Closed = True
						.CalcPoints()
						If colr < C_BYLAYER Then
							.LineColor = DXFColor(colr)
							.FillColor = .LineColor
						End If
					End With
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						If clayers.Exists(layer) Then
							clayers(layer).Children.Add(m)
							m.MfParent = clayers(layer)
							If colr = C_BYLAYER Then
								m.LineColor = clayers(layer).GroupLineColor
								m.FillColor = m.LineColor
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
		Loop 
	End Sub
	
	''' <summary>
	''' LWPOLYLINE entity: each code 20 completes a vertex with the latest code 10 value, bit 1 of
	''' code 70 closes the outline, and an outline with fewer than two points is not kept.
	''' </summary>
	Private Sub DXFLWPolyline(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		Dim x, y As Double
		
		'***********************************************************************
		
		sc = GetScale()
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_LINE
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSTransparent
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					x = sc * (DXFInputValue() - xmin)
				Case 20
					y = canh - sc * (DXFInputValue() - ymin)
					m.AddData(x, y)
				Case 70
					If (CInt2(DXFInputValue()) And 1) = 1 Then
						m.Closed = True
					End If
				Case 0
					If m.DataCount() >= 2 Then
						With m
							If .Closed Then .AddData(.StartX, .StartY)
							.CalcPoints()
							If colr < C_BYLAYER Then
								.LineColor = DXFColor(colr)
								.FillColor = .LineColor
							End If
						End With
						If bWithinBlock Then
							clayers(BlockName).Children.Add(m)
							m.MfParent = clayers(BlockName)
						ElseIf Len(layer) > 0 Then 
							If clayers.Exists(layer) Then
								clayers(layer).Children.Add(m)
								m.MfParent = clayers(layer)
								If colr = C_BYLAYER Then
									m.LineColor = clayers(layer).GroupLineColor
								End If
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
		Loop 
	End Sub
	
	''' <summary>
	''' Outline reader whose points come from 10/20 pairs and from 11/12 pairs; bit 2 of code 71
	''' closes it, and fewer than two points are not kept.
	''' </summary>
	Private Sub DXFMline(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		Dim x, y As Double
		Dim tx, ty As Double
		
		
		'***********************************************************************
		
		sc = GetScale()
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_LINE
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSTransparent
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					x = sc * (DXFInputValue() - xmin)
				Case 20
					y = canh - sc * (DXFInputValue() - ymin)
					m.AddData(x, y)
				Case 11
					tx = sc * (DXFInputValue() - xmin)
				Case 12
					ty = canh - sc * (DXFInputValue() - ymin)
					m.AddData(tx, ty)
				Case 71
					If (CInt2(DXFInputValue()) And 2) = 2 Then
						m.Closed = True
					End If
				Case 0
					If m.DataCount() >= 2 Then
						With m
							If .Closed Then .AddData(.StartX, .StartY)
							.CalcPoints()
							If colr < C_BYLAYER Then
								.LineColor = DXFColor(colr)
								.FillColor = .LineColor
							End If
						End With
						If bWithinBlock Then
							clayers(BlockName).Children.Add(m)
							m.MfParent = clayers(BlockName)
						ElseIf Len(layer) > 0 Then 
							If clayers.Exists(layer) Then
								clayers(layer).Children.Add(m)
								m.MfParent = clayers(layer)
								If colr = C_BYLAYER Then
									m.LineColor = clayers(layer).GroupLineColor
								End If
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
			
		Loop 
	End Sub
	
	''' <summary>
	''' Linear search of the DIMSTYLE rows by name; an unknown name gives an empty string, which
	''' DXFLeader treats as no arrow block.
	''' </summary>
	Private Function GetDimLdrBlk(ByVal t As String, ByVal di() As Name2Dimstyle, ByVal ndi As Integer) As String
		Dim id As Integer
		
		For id = 0 To ndi - 1
			If di(id).Name = t Then
				GetDimLdrBlk = di(id).DimLdrBlk
				Exit Function
			End If
		Next 
		GetDimLdrBlk = ""
	End Function
	
	''' <summary>
	''' LEADER entity: a line through the 10/20 vertices. Code 3 names a dimension style whose
	''' leader block handle picks an arrow block; that block's children are copied and placed at the
	''' last vertex read. Codes 71 to 76 are read into n and dropped.
	''' </summary>
	Private Sub DXFLeader(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer, ByVal di() As Name2Dimstyle, ByVal ndi As Integer)
		
		Dim i As Integer
		
		Dim sc As Double
		Dim ldrBlock As String
		
		Dim dx As Double
		Dim dy As Double
		
		Dim xl As Double
		Dim yl As Double
		
		Dim n As Integer
		Dim t0 As String
		Dim block0 As String
		Dim colr As Integer
		
		Dim il As Integer
		
		Dim dr As MfMake
		
		Dim m0 As MfMake
		Dim m As MfMake
		
		' DXFLeader
		'************************************************************
		sc = GetScale()
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_LINE
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			If bBkgBlack Then .LineColor = RGB(255, 255, 255)
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					t0 = "LAYER:" & DXFInputText
				Case 3
					ldrBlock = GetDimLdrBlk(DXFInputText(), di, ndi)
					If Len(ldrBlock) > 0 Then
						block0 = "BLOCK_ID:" & ldrBlock
					End If
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 71
					n = CInt2(DXFInputValue())
				Case 72
					n = CInt2(DXFInputValue())
				Case 74
					n = CInt2(DXFInputValue())
				Case 75
					n = CInt2(DXFInputValue())
				Case 76
					n = CInt2(DXFInputValue())
				Case 10
					xl = sc * (DXFInputValue() - xmin)
				Case 20
					yl = canh - sc * (DXFInputValue() - ymin)
					m.AddData(xl, yl)
				Case 0
					' clayers is searched by position from 1 for the block whose LoopStr holds the
					' matching handle.
					If Len(block0) > 0 Then
						For i = 1 To clayers.Count()
							If clayers(i).LoopStr = block0 Then m0 = clayers(i) : Exit For
						Next 
					End If
					If Not m0 Is Nothing Then
						''================================================
						With m0
							Dim aa As Double = Val(.XFuncStr)
							Dim bb As Double = Val(.YFuncStr)
							' t0 now holds the block's layer, so the leader line below is filed
							' under that layer rather than the leader's own.
							t0 = .CommentStr
							For Each mc As MfMake In .Children
								dr = New MfMake
								mc.CopyObject(dr, False, False)
								Dim o As MfMake = dr
								With o
									For il = 0 To .DataCount() - 1
										' The block child goes back to file units relative to the
										' base (aa, bb) and is placed from (xl, yl). With sc = 2,
										' xmin = 0 and aa = 1, a child at X = 6 gives dx = 6 / 2 +
										' 0 - 1 = 2 and lands at xl + 4.
										dx = .DataX(il) / sc + xmin - aa
										dy = (canh - .DataY(il)) / sc + ymin - bb
										' xl and yl are page coordinates already, so only the offset from the
										' block base point is scaled.
										.DataX(il) = xl + sc * dx
										.DataY(il) = yl - sc * dy
									Next 
									.CalcPoints()
								End With
								If bWithinBlock Then
									clayers(BlockName).Children.Add(dr)
									dr.MfParent = clayers(BlockName)
								Else
									If Len(t0) > 0 Then
										clayers(t0).Children.Add(dr)
										dr.MfParent = clayers(t0)
									End If
									' Copies placed outside a block are drawn red with width 2.
									dr.LineColor = RGB(255, 0, 0)
									dr.LineWidth = 2
								End If
							Next 
						End With
					End If
					
					' A leader with fewer than two vertices draws no line.
					If m.DataCount() >= 2 Then
						With m
							.CalcPoints()
							If colr < C_BYLAYER Then
								.LineColor = DXFColor(colr)
							End If
						End With
						If bWithinBlock Then
							clayers(BlockName).Children.Add(m)
							m.MfParent = clayers(BlockName)
						ElseIf Len(t0) > 0 Then 
							If clayers.Exists(t0) Then
								clayers(t0).Children.Add(m)
								m.MfParent = clayers(t0)
								If colr = C_BYLAYER Then
									m.LineColor = clayers(t0).GroupLineColor
								End If
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
			
		Loop 
	End Sub
	
	''' <summary>
	''' ELLIPSE entity as a parametric curve. The centre comes from 10/20; 11/21 are the major axis
	''' end relative to the centre, so they are scaled but not offset; 40 is the minor-to-major
	''' ratio and 41/42 the start and end parameters in radians. R1, R2 and the axis angle W go into
	''' LoopStr as constants the function strings use.
	''' </summary>
	Private Sub DXFEllipse(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		
		Dim xo, yo, xp, yp, ratio, t1, t2 As Double
		Dim r1, r2, w As Double
		
		' DXFEllipse
		'***********************************************************************
		
		sc = GetScale()
		
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_FUNC2
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSTransparent
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		t1 = 0
		t2 = 360
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					xo = sc * (DXFInputValue() - xmin)
				Case 20
					yo = canh - sc * (DXFInputValue() - ymin)
				Case 11
					xp = sc * DXFInputValue()
				Case 21
					yp = sc * DXFInputValue()
				Case 40
					ratio = DXFInputValue
				Case 41
					t1 = DXFInputValue()
				Case 42
					t2 = DXFInputValue()
				Case 0
					' The end parameter is wrapped by 2π to follow $ANGDIR: with angdir 0 an end
					' below the start gets 2π added.
					If angdir = 0 Then
						If t2 < t1 Then
							t2 = t2 + 2.0# * Math.PI
						End If
					Else
						If t2 > t1 Then
							t2 = t2 - 2.0# * Math.PI
						End If
					End If
					
					' For an axis vector (30, 40): r2 = 50, r1 = 25 with ratio 0.5, and w =
					' Atan2(40, 30), about 0.927 rad.
					r2 = Math.Sqrt(xp * xp + yp * yp)
					r1 = r2 * ratio
					w = System.Math.Atan2(yp, xp)
					
					' アークエレメントと同じ計算を行うとアフィン変換で誤差が生じてしまう
					With m
						.MinStr = CStr(CSng(t1))
						.MaxStr = CStr(CSng(t2))
						.LimX1Str = -r2
						.LimX2Str = r2
						.LimY1Str = -r1
						.LimY2Str = r1
						.AutoRange = False
						' U and V trace the unrotated ellipse and X and Y turn it by W; SW is
						' -SIN(W) because page Y grows downward.
						.XFuncStr = "U=R2*COS(T):V=R1*SIN(T):X=U*CW+V*SW"
						.YFuncStr = "Y=-U*SW+V*CW"
						.PointStr = CStr(Limit(CInt2(Math.PI * r2), 64, 1000))
						.LoopStr = "{R1=" & CSng(r1) & ":R2=" & CSng(r2) & ":W=" & CSng(w) & ":CW=COS(W):SW=-SIN(W)}"
						' Counted as closed only for a full turn starting at 0, with the end
						' within 0.01 of 2π.
						If t1 = 0 And Math.Abs(t2 - 2.0# * Math.PI) < 0.01 Then
							.Closed = True
						End If
						
						.SetDiagonal(xo - r2, yo - r1, xo + r2, yo + r1)
						.FuncRange()
						
						.CalcPoints()
					End With
					
					If colr < C_BYLAYER Then
						m.LineColor = DXFColor(colr)
					End If
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						If clayers.Exists(layer) Then
							clayers(layer).Children.Add(m)
							m.MfParent = clayers(layer)
							If colr = C_BYLAYER Then
								m.LineColor = clayers(layer).GroupLineColor
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
			
		Loop 
	End Sub
	
	''' <summary>
	''' ARC entity as a parametric circle segment. Centre and radius are scaled; 50 and 51 are the
	''' start and end angles in degrees, defaulting to a full 0 to 360 turn, and go into MinStr and
	''' MaxStr as "deg*PI/180".
	''' </summary>
	Private Sub DXFArc(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		
		Dim xo, yo, R As Double
		Dim t1, t2 As Double
		
		'***********************************************************************
		
		sc = GetScale()
		
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_FUNC2
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		t1 = 0
		t2 = 360
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					xo = sc * (DXFInputValue() - xmin)
				Case 20
					yo = canh - sc * (DXFInputValue() - ymin)
				Case 40
					R = sc * DXFInputValue()
				Case 50
					t1 = DXFInputValue()
				Case 51
					t2 = DXFInputValue()
				Case 0
					' With angdir 0 an end below the start is moved up one turn: 350 to 10 becomes
					' 350 to 370, a 20° arc.
					If angdir = 0 Then
						If t2 < t1 Then t2 = t2 + 360
					Else
						If t2 > t1 Then t2 = t2 - 360
					End If
					With m
						.MinStr = CSng(t1) & "*PI/180"
						.MaxStr = CSng(t2) & "*PI/180"
						.LimX1Str = "-1"
						.LimX2Str = "1"
						.LimY1Str = "-1"
						.LimY2Str = "1"
						
						.AutoRange = False
						
						.XFuncStr = "X=COS(T)"
						.YFuncStr = "Y=SIN(T)"
						' The point count is π·R·span/360 passed through Limit with 64 and 1000: R
						' = 100 with a 90° span gives about 78.5.
						.PointStr = CStr(Limit(CInt2(Math.PI * R * Math.Abs(t2 - t1) / 360), 64, 1000))
						
						.SetDiagonal(xo - R, yo - R, xo + R, yo + R)
						.FuncRange()
						.CalcPoints()
					End With
					If colr < C_BYLAYER Then
						m.LineColor = DXFColor(colr)
					End If
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						If clayers.Exists(layer) Then
							clayers(layer).Children.Add(m)
							m.MfParent = clayers(layer)
							If colr = C_BYLAYER Then
								m.LineColor = clayers(layer).GroupLineColor
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
			
		Loop 
	End Sub
	
	''' <summary>
	''' Looks up a text style by name and overwrites only what it defines: rw becomes 90 for a
	''' vertical style, th becomes FixedHeight times the scale when above 0, and wf the width factor
	''' when above 0. An unknown name leaves all three untouched. The caller reads its groups in
	''' file order, so a code 40 or 50 after code 7 overrides these values again.
	''' </summary>
	Private Sub GetTextStyle(ByVal t As String, ByVal st() As Name2Style, ByVal nst As Integer, ByRef th As Double, ByRef rw As Double, ByRef wf As Double)
		Dim ins As Integer
		
		'***********************************************************************
		
		For ins = 0 To nst - 1
			If st(ins).Name = t Then
				If st(ins).Vertical Then
					rw = 90
				End If
				If st(ins).FixedHeight > 0 Then th = st(ins).FixedHeight * GetScale()
				If st(ins).WidthFactor > 0 Then
					wf = st(ins).WidthFactor
					Exit Sub
				End If
				Exit For
			End If
		Next 
	End Sub
	
	''' <summary>
	''' TEXT entity: one auto-sized string object. Height (40), width factor (41), rotation in
	''' degrees (50) and justification (72 horizontal, 73 vertical) are read; the box is placed at
	''' the first alignment point, or at the second (11/21) when either justification is set, then
	''' offset so the justification point lands on it.
	''' </summary>
	Private Sub DXFText(ByVal clayers As MfPageObj, ByVal st() As Name2Style, ByVal nst As Integer)
		Dim sc As Double
		Dim m1 As MfMake
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		Dim x, y, x1, y1 As Double
		Dim sc1 As Double
		Dim th As Double
		Dim t As Double
		Dim ah, av As Integer
		Dim ins As Integer
		
		Dim t0 As String
		Dim wf As Double
		
		Dim mx, my As Double
		
		'***********************************************************************
		
		sc = GetScale()
		
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_FUNDAMENTAL
			.FundType = "string"
			.WrapMode = MfMake.WrapModeConstants.WRAP_AUTOSIZE
			If bBkgBlack Then
				.TextColor = RGB(255, 255, 255)
			End If
		End With
		
		' Default pixel height from $TEXTSIZE; code 40 or a fixed-height style replaces it.
		sc1 = defth * sc
		t = 0
		colr = C_BYLAYER
		wf = 1
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 7
					GetTextStyle(DXFInputText(), st, nst, sc1, t, wf)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					x = sc * (DXFInputValue() - xmin)
				Case 20
					y = canh - sc * (DXFInputValue() - ymin)
				Case 11
					x1 = sc * (DXFInputValue() - xmin)
				Case 21
					y1 = canh - sc * (DXFInputValue() - ymin)
				Case 40
					th = DXFInputValue()
					If th <= 0 Then Exit Select
					sc1 = sc * th
				Case 41
					wf = DXFInputValue()
				Case 50
					t = DXFInputValue()
				Case 72
					ah = CInt2(DXFInputValue())
				Case 73
					av = CInt2(DXFInputValue())
				Case 1
					t0 = DXFInputText()
					DXFSetText(m, t0)
				Case 0
					With m
						If sc1 > 0 Then .FontSize = Pixel2PointY(sc1)
						If bTextScaling AndAlso wf <> 1 Then
							.Caption = "<FWIDTH " & CInt2(100 * wf) & ">" & .Caption
						End If
						.FontEscapement = t
						
						If av > 0 Or ah > 0 Then
							mx = x1
							my = y1
						Else
							mx = x
							my = y
						End If
						.SetDiagonal(mx, my, mx + 100, my + 100)
						.AutoCaptionSize()
						
						' Horizontal values of 3 and above are handled as 1.
						If ah >= 3 Then
							ah = 1
						End If
						
						' TextAlign gets 1 for ah 0, 2 for ah 2 and 0 for ah 1, plus 4 when av is
						' 3 and 8 when av is anything but 2: ah = 2, av = 1 gives 2 Or 8 = 10.
						ins = 0
						If ah = 0 Then
							ins = 1
						ElseIf ah = 2 Then 
							ins = 2
						End If
						If av = 3 Then
							ins = ins Or 4
						ElseIf av <> 2 Then 
							ins = ins Or 8
						End If
						m.TextAlign = ins
					End With
					
					
					' 回転している場合の中央の打ち替え
					Select Case LimitAngle(t)
						' For text turned 270, 90 or 180 degrees as LimitAngle reports, ah and av
						' are swapped or mirrored so the offsets below move the box along its
						' turned sides.
						Case 270
							Select Case ah
								Case 1
									ins = 2
								Case 2
									ins = 1
								Case Else
									ins = 3
							End Select
							Select Case av
								Case 2
									ah = 1
								Case 3
									ah = 2
								Case Else
									ah = 0
							End Select
							av = ins
						Case 90
							Select Case ah
								Case 1
									ins = 2
								Case 2
									ins = 3
								Case Else
									ins = 1
							End Select
							Select Case av
								Case 2
									ah = 1
								Case 3
									ah = 0
								Case Else
									ah = 2
							End Select
							av = ins
						Case 180
							Select Case ah
								Case 1
									ah = 1
								Case 2
									ah = 0
								Case Else
									ah = 2
							End Select
							Select Case av
								Case 2
									av = 2
								Case 3
									ah = 1
								Case Else
									ah = 3
							End Select
					End Select
					
					m.Operated = False
					' Offsets move the box from its corner at the anchor: av 2 shifts up half the
					' height, av 3 not at all, other values the full height; ah 1 shifts left half
					' the width and ah 2 the full width. A box 80 by 20 with ah = 1, av = 2 moves
					' by (-40, -10).
					If av = 2 Then
						If ah = 1 Then
							m.OffsetData(-m.SizeX() / 2, -m.SizeY() / 2)
						ElseIf ah = 2 Then 
							m.OffsetData(-m.SizeX(), -m.SizeY() / 2)
						Else
							m.OffsetData(0, -m.SizeY() / 2)
						End If
					ElseIf av = 3 Then 
						If ah = 1 Then
							m.OffsetData(-m.SizeX() / 2, 0)
						ElseIf ah = 2 Then 
							m.OffsetData(-m.SizeX(), 0)
						End If
					Else
						If ah = 1 Then
							m.OffsetData(-m.SizeX() / 2, -m.SizeY())
						ElseIf ah = 2 Then 
							m.OffsetData(-m.SizeX(), -m.SizeY())
						Else
							m.OffsetData(0, -m.SizeY())
						End If
					End If
					
					If colr < C_BYLAYER Then
						m.TextColor = DXFColor(colr)
					End If
					
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					Else
						' Text with no open block and no existing layer is not kept.
						If Len(layer) > 0 Then
							If clayers.Exists(layer) Then m1 = clayers(layer)
						End If
						If m1 Is Nothing Then
						Else
							m1.Children.Add(m)
							m.MfParent = m1
							If colr = C_BYLAYER Then
								m.TextColor = m1.GroupLineColor
							End If
						End If
					End If
					
					bNoRead = True
					Exit Do
				Case Else
					DXFInputText()
			End Select
		Loop 
		
	End Sub
	
	''' <summary>
	''' MTEXT entity. Chunks from code 3 are joined with the final code 1; 40 is the height, 41 a
	''' wrap width and 43 a box height, each used only above 1 pixel after scaling; rotation comes
	''' from 50 in radians or from the direction vector 11/21, and 71 is the attachment point 1 to
	''' 9. With a wrap width the text is folded and measured, otherwise auto-sized, then offset so
	''' the attachment point lands on 10/20.
	''' </summary>
	Private Sub DXFMText(ByVal clayers As MfPageObj, ByVal st() As Name2Style, ByVal nst As Integer)
		
		Dim sc As Double
		Dim scl As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		Dim x, y, x1, y1 As Double
		Dim sc1 As Double
		Dim t As Double
		Dim r As Double
		Dim ins As Integer
		Dim wds As Double
		
		Dim t0 As String
		
		Dim sx, sy As Double
		Dim stx As Single
		Dim sty As Single
		Dim mx As Double
		' DXFMText
		'********************************************************
		
		sc = GetScale()
		
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_FUNDAMENTAL
			.FundType = "string"
			If bBkgBlack Then
				.TextColor = RGB(255, 255, 255)
			End If
		End With
		
		ins = 1
		t = 0
		sc1 = defth * sc
		r = 1
		mx = 1
		colr = C_BYLAYER
		t0 = vbNullString
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 7
					GetTextStyle(DXFInputText(), st, nst, sc1, t, mx)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					x = sc * (DXFInputValue() - xmin)
				Case 20
					y = canh - sc * (DXFInputValue() - ymin)
				Case 40
					scl = DXFInputValue * sc
					If scl > 1.0# Then
						sc1 = scl
					End If
				Case 41
					scl = sc * DXFInputValue()
					If scl > 1.0# Then
						x1 = scl
					End If
				Case 43
					scl = sc * DXFInputValue()
					If scl > 1.0# Then
						y1 = scl
					End If
				Case 50
					t = DXFInputValue() * (180.0# / Math.PI)
				Case 11
					r = DXFInputValue()
				' Code 11 must come before 21, because r holds its X component when the angle is
				' taken.
				Case 21
					t = System.Math.Atan2(DXFInputValue(), r) * (180.0# / Math.PI)
				Case 3
					t0 = t0 & DXFInputText()
				Case 1
					t0 = t0 & DXFInputText()
					DXFSetText(m, t0)
				Case 71
					ins = CInt2(DXFInputValue())
				Case 72
					wds = DXFInputValue()
				Case 90
				' An MTEXT with no caption is not kept, although all its groups are still read.
				Case 0
					
					'サイズの設定
					'*******************************
					If Len(m.Caption) > 0 Then
						With m
							If bTextScaling AndAlso mx <> 1 Then
								.Caption = "<FWIDTH " & CInt2(100 * mx) & ">" & .Caption
							End If
							If sc1 > 0 Then .FontSize = Pixel2PointY(sc1)
							.FontEscapement = t
							
							' TextSizeWrapped measures the folded text at width x1; the box is
							' then rebuilt with that height unless code 43 gave one.
							If x1 > 0 Then
								.WrapMode = MfMake.WrapModeConstants.WRAP_FOLD
								.SetDiagonal(x, y, x + x1, y + 100)
								.CalcPoints()
								.TextSizeWrapped(stx, sty)
								.ClearData()
								If y1 > 0 Then
									.SetDiagonal(x, y, x + x1, y + y1)
								Else
									.SetDiagonal(x, y, x + x1, y + sty)
								End If
								.CalcPoints()
								sx = x1
							Else
								.WrapMode = MfMake.WrapModeConstants.WRAP_AUTOSIZE
								.SetDiagonal(x, y, x + 100, y + 100)
								.AutoCaptionSize()
								sx = .SizeX
							End If
							sy = .SizeY
						End With
						
						'回転している場合の中央の打ち替え
						'************************************************
						Select Case LimitAngle(t)
							' Attachment points are renumbered for turned text; 180 degrees
							' mirrors them as 10 - ins, so 1 becomes 9 and 5 stays 5.
							Case 270
								Select Case ins
									Case 1
										ins = 3
									Case 2
										ins = 6
									Case 3
										ins = 9
									Case 4
										ins = 2
									Case 5
										ins = 5
									Case 6
										ins = 8
									Case 7
										ins = 1
									Case 8
										ins = 4
									Case 9
										ins = 7
								End Select
							Case 90
								Select Case ins
									Case 1
										ins = 7
									Case 2
										ins = 4
									Case 3
										ins = 1
									Case 4
										ins = 8
									Case 5
										ins = 5
									Case 6
										ins = 2
									Case 7
										ins = 9
									Case 8
										ins = 6
									Case 9
										ins = 3
								End Select
							Case 180
								Select Case ins
									Case 1
										ins = 9
									Case 2
										ins = 8
									Case 3
										ins = 7
									Case 4
										ins = 6
									Case 5
										ins = 5
									Case 6
										ins = 4
									Case 7
										ins = 3
									Case 8
										ins = 2
									Case 9
										ins = 1
								End Select
						End Select
						
						With m
							' Offsets move the box from its corner at the anchor: 2 shifts left
							' half the width and 3 the full width, 4 to 6 do the same and also
							' shift up half the height. Points 0 and 7 shift up by the font height
							' sc1, and 8 and 9 shift by the wrap width x1 horizontally and the
							' full height vertically. Point 1 leaves the box where it is.
							Select Case ins
								Case 2
									.OffsetData(-sx / 2, 0)
									.TextAlign = TextAlignConstants.TA_TOP
								Case 3
									.OffsetData(-sx, 0)
									.TextAlign = CType(6, TextAlignConstants)
								Case 4
									.OffsetData(0, -sy / 2)
									.TextAlign = TextAlignConstants.TA_LEFT
								Case 5
									.OffsetData(-sx / 2, -sy / 2)
									.TextAlign = TextAlignConstants.TA_VCENTER
								Case 6
									.OffsetData(-sx, -sy / 2)
									.TextAlign = TextAlignConstants.TA_RIGHT
								Case 0, 7
									.OffsetData(0, -sc1)
									.TextAlign = CType(9, TextAlignConstants)
								Case 8
									.OffsetData(-x1 / 2, -sy)
									.TextAlign = TextAlignConstants.TA_BOTTOM
								Case 9
									.OffsetData(-x1, -sy)
									.TextAlign = CType(10, TextAlignConstants)
								Case Else
									.TextAlign = CType(5, TextAlignConstants)
							End Select
							If colr < C_BYLAYER Then
								.TextColor = DXFColor(colr)
							End If
						End With
						
						If bWithinBlock Then
							clayers(BlockName).Children.Add(m)
							m.MfParent = clayers(BlockName)
						ElseIf Len(layer) > 0 Then 
							If clayers.Exists(layer) Then
								clayers(layer).Children.Add(m)
								m.MfParent = clayers(layer)
								If colr = C_BYLAYER Then
									m.TextColor = clayers(layer).GroupLineColor
								End If
							End If
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
		Loop 
	End Sub
	
	''' <summary>
	''' POINT entity: a filled 1-by-1 ellipse centred on the point.
	''' </summary>
	Private Sub DXFPoint(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		Dim x, y As Double
		
		'***********************************************************************
		
		sc = GetScale()
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_FUNDAMENTAL
			.FundType = "ellipse"
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSSolid
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					x = sc * (DXFInputValue() - xmin)
				Case 20
					y = canh - sc * (DXFInputValue() - ymin)
				Case 0
					With m
						.SetDiagonal(x - 0.5, y - 0.5, x + 0.5, y + 0.5)
						.CalcPoints()
						If colr < C_BYLAYER Then
							.LineColor = DXFColor(colr)
							.FillColor = .LineColor
						End If
					End With
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						If clayers.Exists(layer) Then
							clayers(layer).Children.Add(m)
							m.MfParent = clayers(layer)
							If colr = C_BYLAYER Then
								m.LineColor = clayers(layer).GroupLineColor
								m.FillColor = m.LineColor
							End If
						End If
					End If
					
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
		Loop 
	End Sub
	
	''' <summary>
	''' TRACE reader shaped like DXFSolid; after filing, the outline's line and fill are set to red
	''' with width 1.
	''' </summary>
	Private Sub DXFTrace(ByVal clayers As MfPageObj, ByVal lt() As Name2LType, ByVal nlt As Integer)
		Dim sc As Double
		Dim m As MfMake
		Dim layer As String
		Dim colr As Integer
		Dim x1, y1, x2, y2, x3, y3, x4, y4 As Double
		
		' DXFTrace
		'***********************************************************************
		
		sc = GetScale()
		m = New MfMake
		With m
			.FigType = FigTypeConstants.FIG_LINE
			.LineStyle = LineStyleConstants.Solid
			.LineWidth = Limit(sc, 0, THICK_LINE)
			.FillStyle = FillStyleConstants.FSSolid
			If bBkgBlack Then
				.LineColor = RGB(255, 255, 255)
				.FillColor = RGB(255, 255, 255)
			End If
		End With
		
		colr = C_BYLAYER
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 8
					layer = "LAYER:" & DXFInputText
				Case 6
					m.LineStyle = GetLineStyle(DXFInputText(), lt, nlt)
				Case 60
					If DXFInputValue() = 1 Then
						m.Invisible = True
					End If
				Case 62
					colr = CInt2(DXFInputValue())
				Case 10
					x1 = sc * (DXFInputValue() - xmin)
				Case 20
					y1 = canh - sc * (DXFInputValue() - ymin)
				Case 11
					x2 = sc * (DXFInputValue() - xmin)
				Case 21
					y2 = canh - sc * (DXFInputValue() - ymin)
				Case 12
					x3 = sc * (DXFInputValue() - xmin)
				Case 22
					y3 = canh - sc * (DXFInputValue() - ymin)
				Case 13
					x4 = sc * (DXFInputValue() - xmin)
				Case 23
					y4 = canh - sc * (DXFInputValue() - ymin)
				Case 0
					System.Diagnostics.Debugger.Break()
					With m
						.AddData(x1, y1)
						.AddData(x2, y2)
						.AddData(x3, y3)
						.AddData(x4, y4)
						.AddData(x1, y1)
						.Closed = True
						.CalcPoints()
						If colr < C_BYLAYER Then
							.LineColor = DXFColor(colr)
							.FillColor = .LineColor
						End If
					End With
					
					If bWithinBlock Then
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						If clayers.Exists(layer) Then
							clayers(layer).Children.Add(m)
							m.MfParent = clayers(layer)
							If colr = C_BYLAYER Then
								m.LineColor = clayers(layer).GroupLineColor
								m.FillColor = m.LineColor
							End If
						End If
					End If
					
					m.LineColor = RGB(255, 0, 0)
					m.FillColor = RGB(255, 0, 0)
					m.LineWidth = 1
					
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
		Loop 
		
	End Sub
	
	''' <summary>
	''' Resolves pending INSERTs whose block now exists. Each pass takes the first such record,
	''' copies the block through ResolveInsert, shifts later records down one and lowers the count;
	''' a pass that finds none ends the work. With three records where only the first and third have
	''' blocks, pass 1 takes the first, pass 2 the old third, and pass 3 finds none.
	''' </summary>
	Private Sub ResolvePending(ByVal clayers As MfPageObj)
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim t As String
		Dim tf As Boolean
		
		' The upper bound is fixed when the loop starts, so at most the original count of passes
		' runs even as nResolve drops.
		For j = 1 To nResolve
			tf = False
			For i = 0 To nResolve - 1
				'Copy Block , Change Name
				t = BlockResolve(i).val(2)
				If (Len(t) > 0) Then
					If clayers.Exists(t) Then
						If BlockResolve(i).val(0) = "INSERT" Then
							ResolveInsert(BlockResolve(i), clayers)
							' The last move reads BlockResolve(nResolve), which exists because
							' DXFInsert keeps a spare slot past the count.
							For k = i To nResolve - 1
								BlockResolve(k) = BlockResolve(k + 1)
							Next 
							tf = True
							Exit For
						End If
					End If
				End If
			Next 
			If Not tf Then Exit Sub
			nResolve = nResolve - 1
		Next 
	End Sub
	
	''' <summary>
	''' Copies a block's children for one INSERT. Each data point goes from page to file units
	''' relative to the block base, is scaled by 41/42, turned by the angle in 50 and moved to the
	''' insertion point plus the column and row spacing (44/45) for an array of 70 columns by 71
	''' rows. FUNC2 children such as circles and arcs are passed through ConvertToLine first.
	''' </summary>
	Private Sub ResolveInsert(ByVal q As tagResolve, ByVal clayers As MfPageObj)
		Dim sc As Double
		Dim m1 As MfMake
		Dim m2 As MfMake
		Dim m As MfMake
		Dim il As Integer
		Dim it As Integer
		Dim ln As Integer
		Dim layer As String
		Dim tx, ty, th, xscale, yscale, co, si As Double
		Dim x, y, x0, y0 As Double
		Dim x2, y2 As Double
		Dim w1 As Integer
		Dim w As Integer
		Dim movx As Double
		Dim movy As Double
		
		sc = GetScale()
		
		xscale = 1.0#
		yscale = 1.0#
		
		
		w = 1
		w1 = 1
		
		tx = Val(q.val(10))
		ty = Val(q.val(20))
		
		' A missing or zero scale keeps 1.
		If Val(q.val(41)) <> 0 Then xscale = Val(q.val(41))
		If Val(q.val(42)) <> 0 Then yscale = Val(q.val(42))
		
		movx = Val(q.val(44))
		movy = Val(q.val(45))
		th = Val(q.val(50))
		
		' Column and row counts of 1 or less give a single copy.
		If (Val(q.val(70)) > 1) Then
			w = CInt2(Val(q.val(70)))
		End If
		If (Val(q.val(71)) > 1) Then
			w1 = CInt2(Val(q.val(71)))
		End If
		
		' Both callers check that the block key exists before calling.
		m1 = clayers(q.val(2))
		
		' si holds -sin, so the turn below gives x·cos θ - y·sin θ and x·sin θ + y·cos θ,
		' counter-clockwise in file coordinates where Y grows upward.
		co = Math.Cos(th)
		si = -Math.Sin(th)
		
		layer = m1.CommentStr
		x0 = Val(m1.XFuncStr)
		y0 = Val(m1.YFuncStr)
		
		For il = 1 To w
			For it = 1 To w1
				
				For Each mc As MfMake In m1.Children
					m = New MfMake
					mc.CopyObject(m, False, False)
					m2 = m
					
					If m2.FigType = FigTypeConstants.FIG_FUNC2 Then
						
						m2.ConvertToLine(False)
						
					End If
					
					For ln = 0 To m2.DataCount() - 1
						
						'Now Y is uppper coordinate system
						x = xscale * (m2.DataX(ln) / sc + xmin - x0)
						y = yscale * ((canh - m2.DataY(ln)) / sc + ymin - y0)
						
						' With sc = 1, xmin = ymin = 0, canh = 500 and base (0, 0), a child point
						' at page (10, 500) is file (10, 0); at 90° it becomes (0, 10), and with
						' insertion (100, 100) it lands at page (100, 390).
						If th <> 0 Then
							x2 = x
							y2 = y
							x = co * x2 + si * y2
							y = -si * x2 + co * y2
						End If
						
						m2.DataX(ln) = sc * (tx + movx * (il - 1) + x - xmin)
						m2.DataY(ln) = canh - sc * (ty + movy * (it - 1) + y - ymin)
						
					Next 
					
					m2.CalcPoints()
					
					' Copies go to the block that was open when the INSERT was read, otherwise to
					' the block open now, otherwise to the block's layer from CommentStr.
					If q.bInBlock Then
						clayers(q.aBlockName).Children.Add(m)
						m.MfParent = clayers(q.aBlockName)
					ElseIf bWithinBlock Then 
						clayers(BlockName).Children.Add(m)
						m.MfParent = clayers(BlockName)
					ElseIf Len(layer) > 0 Then 
						clayers(layer).Children.Add(m)
						m.MfParent = clayers(layer)
					End If
				Next 
			Next 
		Next 
		
	End Sub
	
	''' <summary>
	''' INSERT entity: stores each group's value as text in a record indexed by its code, converting
	''' the angle in 50 to radians. At the next code 0 a known block is copied at once; an unknown
	''' one is queued in BlockResolve, with the enclosing block if any, until ResolvePending; an
	''' INSERT with no block name is ignored.
	''' </summary>
	Private Sub DXFInsert(ByVal clayers As MfPageObj)
		Dim q As tagResolve
		
		q.Initialize()
		
		Do
			gcode = CInt2(DXFInputValue())
			Select Case gcode
				Case 2
					q.val(2) = "BLOCK:" & DXFInputText()
				Case 10
					q.val(10) = CStr(DXFInputValue())
				Case 20
					q.val(20) = CStr(DXFInputValue())
				Case 41
					q.val(41) = CStr(DXFInputValue())
				Case 42
					q.val(42) = CStr(DXFInputValue())
				Case 44
					q.val(44) = CStr(DXFInputValue())
				Case 45
					q.val(45) = CStr(DXFInputValue())
				Case 50
					q.val(50) = CStr(DXFInputValue() * (Math.PI / 180))
				Case 70
					q.val(70) = CStr(DXFInputValue())
				Case 71
					q.val(71) = CStr(DXFInputValue())
				Case 0
					If Len(q.val(2)) > 0 Then
						If clayers.Exists(q.val(2)) Then
							ResolveInsert(q, clayers)
						Else
							If bWithinBlock Then
								q.aBlockName = BlockName
								q.bInBlock = True
							End If
							q.val(0) = "INSERT"
							' The array grows to 2 * (count + 1) before its last slot would be
							' used: at nResolve = 100 with UBound 100 it becomes 0 to 202, leaving
							' at least one slot past the count.
							If nResolve + 1 > UBound(BlockResolve) Then
								ReDim Preserve BlockResolve(2 * (nResolve + 1))
							End If
							BlockResolve(nResolve) = q
							nResolve = nResolve + 1
							
						End If
					End If
					bNoRead = True
					Exit Sub
				Case Else
					DXFInputText()
			End Select
		Loop 
	End Sub
	
	''' <summary>
	''' Turns a count from the file into an array size: a negative count gives 0, and anything above
	''' the file's length in bytes is cut to that length, because a file cannot list more elements
	''' than it has bytes; 1,000,000 in a 20,000-byte file gives 20,000.
	''' </summary>
	Private Function DXFCount(ByVal n As Integer) As Integer
		If n < 0 Then Return 0
		Return CInt(Math.Min(CLng(n), LOF(fid)))
	End Function
	
	''' <summary>
	''' One uniform scale that fits the extents into canw by canh, the smaller of the two ratios:
	''' extents 200 by 100 on a 780 by 580 area give 3.9 and 5.8, so 3.9.
	''' </summary>
	Private Function GetScale() As Double
		Dim sc As Double
		
		If xmin = 1.0E+33 Then
			sc = 1.0# ' No contents
			' The drawing then keeps its own origin: the page area stands in for its extents, so
			' x - xmin leaves x as it is and later calls give the same scale of 1.
			xmin = 0
			ymin = 0
			xmax = canw
			ymax = canh
		Else
			sc = (canw / (xmax - xmin))
			If (canh / (ymax - ymin)) < sc Then sc = (canh / (ymax - ymin))
		End If
		GetScale = sc
	End Function
	
	''' <summary>
	''' Turns a DXF text value into a caption. An outer "{\" … "}" loses its first and last
	''' characters, \U+ with four hex digits becomes that Unicode character, %%d, %%p and %%c become
	''' the degree, plus-minus and diameter signs, the codes \A, \O, \W, \H, \T and \F are cut out
	''' up to their semicolon, and \P becomes the "&lt;BR&gt;" line break tag.
	''' </summary>
	Private Sub DXFSetText(ByVal m As MfMake, ByVal t As String)
		Dim s As String
		Dim pre As String
		Dim x As Integer
		
		' "{\fArial;AB}" becomes "\fArial;AB", which the loops below reduce further.
		If (Left(t, 2) = "{\" And Right(t, 1) = "}") Then
			t = Mid(t, 2, Len(t) - 2)
		End If
		
		''''''''''''''''''''''''''''''''''''''
		' Special text data.
		''''''''''''''''''''''''''''''''''''''
		' Japanese text.
		Do
			' Four hex digits follow "\U+", so the rest of the text resumes seven characters after
			' the backslash.
			x = InStr(t, "\U+")
			If x = 0 Then Exit Do
			t = Left(t, x - 1) & ChrW(CInt2(Val("&H" & Mid(t, x + 3, 4)))) & Mid(t, x + 7)
		Loop 
		
		' DIM in text.
		Do
			x = InStr(t, "%%d")
			If x = 0 Then Exit Do
			t = Left(t, x - 1) & "°" & Mid(t, x + 3)
		Loop 
		' Plusmin in text.
		Do
			x = InStr(t, "%%p")
			If x = 0 Then Exit Do
			t = Left(t, x - 1) & "±" & Mid(t, x + 3)
		Loop 
		' Diameter in text.
		Do
			x = InStr(t, "%%c")
			If x = 0 Then Exit Do
			t = Left(t, x - 1) & "φ" & Mid(t, x + 3)
		Loop 
		' Font tag.
		Do While (t Like "*\A*;*")
			' The Like test and InStr on UCase(t) both ignore case, so "\h" is removed like "\H";
			' "ab\H2.5;cd" becomes "abcd".
			x = InStr(UCase(t), "\A")
			s = Left(t, x - 1)
			t = Mid(t, x + 1)
			x = InStr(t, ";")
			t = s & Mid(t, x + 1)
		Loop 
		' Oveline text.
		Do While (t Like "*\O*;*")
			x = InStr(UCase(t), "\O")
			s = Left(t, x - 1)
			t = Mid(t, x + 1)
			x = InStr(t, ";")
			t = s & Mid(t, x + 1)
		Loop 
		' Underline text.
		Do While (t Like "*\W*;*")
			x = InStr(UCase(t), "\W")
			s = Left(t, x - 1)
			t = Mid(t, x + 1)
			x = InStr(t, ";")
			t = s & Mid(t, x + 1)
		Loop 
		' Height data.
		Do While (t Like "*\H*;*")
			x = InStr(UCase(t), "\H")
			s = Left(t, x - 1)
			t = Mid(t, x + 1)
			x = InStr(t, ";")
			t = s & Mid(t, x + 1)
		Loop 
		' Tracking data.
		Do While (t Like "*\T*;*")
			x = InStr(UCase(t), "\T")
			s = Left(t, x - 1)
			t = Mid(t, x + 1)
			x = InStr(t, ";")
			t = s & Mid(t, x + 1)
		Loop 
		' Join font codes.
		Do While (t Like "*\F*;*")
			' Each \F code is cut out like the others; along the way FontName, FontBold and
			' FontItalic of m may be set from the code and from the text that follows it.
			x = InStr(UCase(t), "\F")
			pre = Left(t, x - 1)
			t = Mid(t, x + 1)
			x = InStr(t, ";")
			s = Mid(Left(t, x - 1), 3)
			t = pre & Mid(t, x + 1)
			' Font name.
			x = InStr(s, "|")
			If (x > 0) Then m.FontName = Left(s, x - 1)
			s = UCase(t) & "|"
			' Bold mode.
			If InStr(s, "B1|") > 0 Then m.FontBold = True
			' Italic mode.
			If InStr(s, "I1|") > 0 Then m.FontItalic = True
		Loop 
		' Create multi line text.
		Do
			' InStr on UCase(t) also catches a lower-case \p.
			x = InStr(UCase(t), "\P")
			If x = 0 Then Exit Do
			t = Left(t, x - 1) & "<BR>" & Mid(t, x + 2)
		Loop 
		
		m.Caption = t
	End Sub
	
End Module
