' Registers the process as a DDE server through the Windows DDEML API, offers client helpers for
' connecting, poking and requesting text, and reads and writes the registered "Link" clipboard
' format. DdeInit must run first: it creates the DDEML instance and the string handles, held in
' module fields that the other DDE routines reuse, and DdeQuit releases them. As a server,
' DdeCallback accepts connections only for the registered service and topic. It treats each poked
' text as a command and keeps a status string that the next request returns, so a client pokes a
' command and then requests its reply.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Module DDEModule
	'DDE関連(本来の変数名などは保持している)
	'
	'///////////////////////////////////////
	'///////////// DDE クライアント側と共通のコード
	'///////////////////////////////////////

	
	Private Const XCLASS_BOOL As Integer = &H1000
	Private Const XTYPF_NOBLOCK As Integer = &H2
	''' <summary>
	''' The XTYP values combine a transaction code with its class and flag bits as DDEML reports
	''' them in uType, so DdeCallback can match them directly with Select Case.
	''' </summary>
	Private Const XTYP_CONNECT As Integer = (&H60 Or XCLASS_BOOL Or XTYPF_NOBLOCK)

	Private Declare Function DdeInitializeA Lib "user32" (ByRef pidInst As Integer, ByVal pfnCallback As DdeCallbackDelegate, ByVal afCmd As Integer, ByVal ulRes As Integer) As Short
	Private Declare Function DdeCreateStringHandleA Lib "user32" (ByVal idInst As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal psz As String, ByVal iCodePage As Integer) As Integer
	Private Declare Function DdeConnect Lib "user32" (ByVal idInst As Integer, ByVal hszService As Integer, ByVal hszTopic As Integer, ByVal pCC As Integer) As Integer
	Private Declare Function DdeNameService Lib "user32" (ByVal idInst As Integer, ByVal hsz1 As Integer, ByVal hsz2 As Integer, ByVal afCmd As Integer) As Integer
	Private Declare Function DdeFreeStringHandle Lib "user32" (ByVal idInst As Integer, ByVal hsz As Integer) As Integer
	Private Declare Function DdeQueryStringA Lib "user32" (ByVal idInst As Integer, ByVal hsz As Integer, ByRef psz As Byte, ByVal cchMax As Integer, ByVal iCodePage As Integer) As Integer
	''' <summary>
	''' Second declaration of the same entry point takes the buffer as an Integer. Passing 0 sends a
	''' null buffer, and the call returns only the string length, without the terminating null.
	''' </summary>
	Private Declare Function DdeQueryStringLen Lib "user32" Alias "DdeQueryStringA" (ByVal idInst As Integer, ByVal hsz As Integer, ByVal psz As Integer, ByVal cchMax As Integer, ByVal iCodePage As Integer) As Integer
	Private Declare Function DdeUninitialize Lib "user32" (ByVal idInst As Integer) As Integer
	Private Declare Function DdeGetData Lib "user32" (ByVal hData As Integer, ByRef pData As Byte, ByVal nSize As Integer, ByVal nOffset As Integer) As Integer
	''' <summary>
	''' Same technique for DdeGetData: a null destination makes the call return the size of the data
	''' in bytes.
	''' </summary>
	Private Declare Function DdeGetDataLen Lib "user32" Alias "DdeGetData" (ByVal hData As Integer, ByVal pDest As Integer, ByVal nSize As Integer, ByVal nOffset As Integer) As Integer
	Private Declare Function DdeCreateDataHandle Lib "user32" (ByVal idInst As Integer, ByVal lpSrc As String, ByVal cb As Integer, ByVal cbOff As Integer, ByVal hszItem As Integer, ByVal wFmt As Integer, ByVal afCmd As Integer) As Integer
	Private Declare Function DdeClientTransaction Lib "user32" (ByVal sData As String, ByVal cbData As Integer, ByVal hConv As Integer, ByVal hszItem As Integer, ByVal wFmt As Integer, ByVal wType As Integer, ByVal dwTimeout As Integer, ByRef pdwResult As Integer) As Integer
	Private Declare Function DdeFreeDataHandle Lib "user32" (ByVal hData As Integer) As Integer
	Public Declare Function DdeDisconnect Lib "user32" (ByVal hConv As Integer) As Integer
	
	Private Const CP_WINANSI As Integer = 1004
	Private Const vbCFText As Integer = 1
	
	Private Declare Function OpenClipboard Lib "user32" (ByVal hWnd As Integer) As Integer
	Private Declare Function EmptyClipboard Lib "user32" () As Integer
	Private Declare Function CloseClipboard Lib "user32" () As Integer
	Private Declare Function GetClipboardData Lib "user32" (ByVal uFormat As Integer) As Integer
	Private Declare Function SetClipboardData Lib "user32" (ByVal uFormat As Integer, ByVal hData As Integer) As Integer
	Private Declare Function EnumClipboardFormats Lib "user32" (ByVal nIndex As Integer) As Integer
	
	Private Declare Function GlobalAlloc Lib "kernel32" ( ByVal wFlags As Integer,  ByVal dwBytes As Integer) As Integer
	Private Declare Function GlobalLock Lib "kernel32" ( ByVal hmem As Integer) As Integer
	Private Declare Function GlobalUnlock Lib "kernel32" ( ByVal hmem As Integer) As Integer
	Private Declare Function GlobalSize Lib "kernel32" ( ByVal hmem As Integer) As Integer
	''' <summary>
	''' The two RtlMoveMemory overloads differ in which side is the managed byte array, passed ByRef
	''' as its first element, and which side is a raw address.
	''' </summary>
	Private Declare Sub RtlMoveMemory Lib "kernel32" Alias  "RtlMoveMemory" ( ByRef lpDest As byte,  ByVal lpSrc As Integer,  ByVal nBytes As Integer)
	Private Declare Sub RtlMoveMemory Lib "kernel32" Alias  "RtlMoveMemory" ( ByVal lpDest As Integer,  ByRef lpSrc As byte,  ByVal nBytes As Integer)
	Private Declare Function lstrlenA Lib "kernel32" ( <MarshalAs(UnmanagedType.LPStr)> ByVal s As String) As Integer
	Private Declare Function RegisterClipboardFormatA Lib "user32" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpszName As String) As Integer


	Private Const XCLASS_FLAGS As Integer = &H4000
	Private Const XCLASS_DATA As Integer = &H2000

	Private Const XTYP_EXECUTE As Integer = (&H50 Or XCLASS_FLAGS)
	Private Const XTYP_POKE As Integer = (&H90 Or XCLASS_FLAGS)
	Private Const XTYP_REQUEST As Integer = (&H2000 Or XCLASS_DATA Or &HB0)

	Private Const DDE_FACK As Integer = &H8000
	
	Private Const DNS_REGISTER As Integer = &H1
	Private Const DNS_UNREGISTER As Integer = &H2
	
	Private Const SW_RESTORE As Integer = 9

	''' <summary>
	''' DDEML instance id shared by every routine here; DdeQuit treats zero as nothing to release.
	''' </summary>
	Private idInst As Integer
	Private hszDDEService As Integer
	Private hszDDETopic As Integer
	Private sServiceName As String
	Private sTopicName As String

    ''' <summary>
    ''' Kept in a module field so the delegate stays referenced for as long as DDEML may call back
    ''' through it.
    ''' </summary>
    Private lpDDECallback As DdeCallbackDelegate

	Private Delegate Function DdeCallbackDelegate(ByVal uType As Integer, ByVal uFmt As Integer, ByVal hConv As Integer, ByVal hszTopic As Integer, ByVal hszItem As Integer, ByVal hData As Integer, ByVal dwData1 As Integer, ByVal dwData2 As Integer) As Integer
	
	'サーバ/クライアントの区別は無くなった(サーバのみ)。
	Public Sub DdeInit(ByVal ServiceName As String, ByVal TopicName As String)
        lpDDECallback = AddressOf DdeCallback
		
		' DdeInitializeA returns zero on success. Any error code ends setup early, so the service
		' is not registered and the name fields keep their previous values.
		If DdeInitializeA(idInst, lpDDECallback, 0, 0) Then Return
		hszDDEService = DdeCreateStringHandleA(idInst, ServiceName, CP_WINANSI)
		hszDDETopic = DdeCreateStringHandleA(idInst, TopicName, CP_WINANSI)
		
		' Registering hszDDEService lets clients find this instance by service name. The names are
		' also stored as text because DdeCallback compares strings, not handles.
		DdeNameService(idInst, hszDDEService, 0, DNS_REGISTER)
		sServiceName = ServiceName
		sTopicName = TopicName
	End Sub
	
	Public Sub DdeQuit()
		If idInst = 0 Then Return
		' The service is unregistered before its string handle is freed and before
		' DdeUninitialize, since both steps need the instance. Resetting idInst makes a second
		' call return at once.
		DdeNameService(idInst, hszDDEService, 0, DNS_UNREGISTER)
		
		DdeFreeStringHandle(idInst, hszDDEService)
		DdeFreeStringHandle(idInst, hszDDETopic)
		DdeUninitialize(idInst)
		idInst = 0
	End Sub

	'クライアント関数
	Public Function DdeConnect(ByVal ServiceName As String, ByVal TopicName As String) As Integer
		Dim hszService As Integer
		Dim hszTopic As Integer
		Dim hConv As Integer
		hszService = DdeCreateStringHandleA(idInst, ServiceName,CP_WINANSI)
		hszTopic = DdeCreateStringHandleA(idInst, TopicName,CP_WINANSI)
		' With four Integer arguments this call resolves to the declared API, not to this
		' two-string function of the same name. The temporary string handles are freed as soon as
		' the attempt returns.
		hConv = DdeConnect(idInst, hszService, hszTopic, 0)
		DdeFreeStringHandle(idInst, hszService)
		DdeFreeStringHandle(idInst, hszTopic)
		
		' A zero handle means no server answered; the caller still receives 0 after the message
		' box.
		If hConv = 0 Then
			MsgBox(ServiceName & "|" & TopicName & vbCrLf & "このDDEの開始に対する外部アプリケーションからの応答がありません。", MsgBoxStyle.Exclamation)
		End If
		
		DdeConnect = hConv
	End Function
	
	Public Sub DdePoke(ByVal hConv As Integer, ByVal ItemName As String, ByVal PokeText As String)
		Dim hszItem As Integer
		
		hszItem = DdeCreateStringHandleA(idInst, ItemName,CP_WINANSI)
		' The byte count includes the terminating null, so the server receives a null-terminated
		' ANSI string. The call waits at most 100 ms, and its result is not checked.
		DdeClientTransaction(PokeText, lstrlenA(PokeText) + 1, hConv, hszItem, vbCFText, XTYP_POKE, 100, 0)
		DdeFreeStringHandle(idInst, hszItem)
	End Sub
	
	Public Function DdeRequest(ByVal hConv As Integer, ByVal ItemName As String) As String
		Dim hszItem As Integer
		Dim hData As Integer
		Dim Length As Integer
		Dim dummy As String
		Dim sData() As Byte
		
		hszItem = DdeCreateStringHandleA(idInst, ItemName,CP_WINANSI)
		dummy = ""
		' Synchronous request with no outgoing data. The returned data handle belongs to the
		' caller and is freed below.
		hData = DdeClientTransaction(dummy, 0, hConv, hszItem, vbCFText, XTYP_REQUEST, 100, 0)
		
		If hData = 0 Then
			DdeRequest = ""
			Exit Function
		End If
		
		'DDE　データをデータオブジェクトに変換
		'ByValな文字列では使えないちょっとした小技・・
		Length = DdeGetDataLen(hData, 0, 0, 0)
		ReDim sData(Length - 1)
		DdeGetData(hData, sData(0), Length, 0)
		DdeFreeDataHandle(hData)
		
		' Length - 1 drops the terminating null byte; for example, "OK" arrives as 3 bytes and
		' decodes as 2 characters.
		DdeRequest = System.Text.Encoding.Default.GetString(sData, 0, Length - 1)
	End Function
	
	Private Function DdeString(ByVal hsz As Integer) As String
		Dim Length As Integer
		'DDEのサーバ名/トピック名を文字列変数に変換
		Dim sData() As Byte
		' The length query excludes the terminator, so one byte is added for the buffer. A
		' 5-character name gives a 6-byte buffer and 5 decoded characters.
		Length = DdeQueryStringLen(idInst, hsz, 0, 0, CP_WINANSI) + 1
		ReDim sData(Length - 1)
		DdeQueryStringA(idInst, hsz, sData(0), Length, CP_WINANSI)
		DdeString = System.Text.Encoding.Default.GetString(sData, 0, Length - 1)
	End Function
	
	'コールバック関数(サーバ)
	'Windowsのメッセージの一種・・
	Public Function DdeCallback(ByVal uType As Integer, ByVal uFmt As Integer, ByVal hConv As Integer, ByVal hszTopic As Integer, ByVal hszItem As Integer, ByVal hData As Integer, ByVal dwData1 As Integer, ByVal dwData2 As Integer) As Integer
        ' Errors are not thrown back into the native caller. A SaveClipCollection failure shows
        ' only through Err.Number below.
        On Error Resume Next

		' Static locals persist across callbacks. cmdBuf holds the reply for the next
		' XTYP_REQUEST, and mPage is the index of the next page that PAGEREQ will save.
		Static cmdBuf As String
		Static mPage As Integer
		Dim strTopic As String
		Dim strItem As String
		Dim Length As Integer
		Dim sData() As Byte
		Dim Cmd As String

		Select Case uType
			Case XTYP_CONNECT
				strTopic = DdeString(hszTopic)
				strItem = DdeString(hszItem)
				' For a connect transaction, hszTopic carries the topic and hszItem carries the
				' service name. Returning 1 accepts; leaving the result at 0 refuses any other
				' service or topic.
				If strItem & "|" & strTopic = sServiceName & "|" & sTopicName Then
					DdeCallback = 1
				End If
			Case XTYP_REQUEST
				'要求に対して NULL で終わる文字列を作成
				DdeCallback = DdeCreateDataHandle(idInst, cmdBuf, lstrlenA(cmdBuf) + 1, 0, hszItem, vbCFText, 0)
			Case XTYP_POKE
								
				'DDE　データをデータオブジェクトに変換
				'ByValな文字列では使えないちょっとした小技・・
				Length = DdeGetDataLen(hData, 0, 0, 0)
				ReDim sData(Length - 1)
				DdeGetData(hData, sData(0), Length, 0)
				Cmd = System.Text.Encoding.Default.GetString(sData, 0, Length - 1)
				DdeFreeDataHandle(hData)
				
				'その他のデータ
				If Cmd = "CLIPREQ" Then
					If pubClipPageCount > 0 Then
						mPage = 0
                        cmdBuf = "CLIPPAGE_" & pubClipPageCount
                    Else
                        If ClipCollection Is Nothing Then
                            cmdBuf = "CLIPNODATA"
                        Else
                            If ClipCollection.Count = 0 Then
                                cmdBuf = "CLIPNODATA"
                            Else
                                My.Forms.frmMain.SaveClipCollection()
                                If Err.Number Then cmdBuf = "CLIPERR" Else cmdBuf = "CLIPOK"
                            End If
                        End If
                    End If
                ElseIf Cmd = "PAGEREQ" Then
                    ' Each PAGEREQ saves the page at mPage, advances mPage, and then puts a new
                    ' MfPageObj into ClipCollection.
                    ClipCollection = ClipPageCollection(mPage)
                    mPage = mPage + 1
                    My.Forms.frmMain.SaveClipCollection()
                    ClipCollection = New MfPageObj
                    If Err.Number Then cmdBuf = "CLIPERR" Else cmdBuf = "CLIPOK"
                End If
				
				' Every poke is acknowledged with DDE_FACK, including an unknown command, which
				' leaves cmdBuf unchanged.
				DdeCallback = DDE_FACK
		End Select
	End Function
	
	'クリップボードに直接テキストをセット(DDE LINK 文字列)
	Public Sub ClipboardSetLink(ByVal MainForm As System.Windows.Forms.Form, ByVal Text As String)
		Dim fmtWINASSOC As Integer
		Dim Data() As Byte
		Dim nSize As Integer
		Dim n As Integer
		Dim hData As Integer
		' The registered Link format holds its parts separated by null bytes.
		fmtWINASSOC = RegisterClipboardFormatA("Link")
		
		Data = System.Text.Encoding.Default.GetBytes(Text)
		nSize = UBound(Data) + 1
		' Only the first | becomes a null byte, so "App|Topic!Item" is stored as App, null,
		' Topic!Item.
		For n = 0 To nSize - 1
			If Data(n) = Asc("|") Then
				Data(n) = 0
				Exit For
			End If
		Next n
		
		' Allocates movable, zero-initialized, shareable memory two bytes larger than the text, so
		' the copy ends with two null bytes. After SetClipboardData the clipboard owns the block,
		' so it is not freed here.
		hData = GlobalAlloc(&H2 Or &H40 Or &H2000, nSize + 2)
		RtlMoveMemory(GlobalLock(hData), Data(0), nSize)
		GlobalUnlock(hData)
		OpenClipboard(MainForm.Handle.ToInt32())
		' Emptying the clipboard first makes the link the only format offered.
		EmptyClipboard()
		SetClipboardData(fmtWINASSOC, hData)
		CloseClipboard()
	End Sub
	'クリップボードから取得(DDE LINK の場合)
	Public Function ClipboardGetLink(ByVal MainForm As System.Windows.Forms.Form) As String
		Dim fmtWINASSOC As Integer
		Dim hmem As Integer
		Dim lpmem As Integer
		Dim Length As Integer
		Dim Data() As Byte
		Dim m As Integer
		
		fmtWINASSOC = RegisterClipboardFormatA("Link")
		OpenClipboard(MainForm.Handle.ToInt32())
		hmem = GetClipboardData(fmtWINASSOC)
		
		If hmem = 0 Then
			CloseClipboard()
			ClipboardGetLink = ""
			Exit Function
		End If
		' GlobalSize can exceed the stored text, so padding is trimmed below.
		Length = GlobalSize(hmem)
		If Length = 0 Then
			CloseClipboard()
			ClipboardGetLink = ""
			Exit Function
		End If
		ReDim Data(Length - 1)
        lpmem = GlobalLock(hmem)
        RtlMoveMemory(Data(0), (lpmem), Length)
		
		GlobalUnlock(hmem)
		CloseClipboard()
		' Trailing nulls are dropped, and then the first inner null is turned back into |,
		' reversing ClipboardSetLink. The bytes App, 0, Topic, 0, 0 become "App|Topic".
		Do While Data(Length - 1) = 0
			Length = Length - 1
		Loop
		
		For m = 0 To Length - 1
			If Data(m) = 0 Then
				Data(m) = Asc("|")
				Exit For
			End If
		Next m

		ClipboardGetLink = System.Text.Encoding.Default.GetString(Data, 0, Length)
	End Function
	
	'クリップボード上にEMF形式は存在するか？
	Public Function ClipboardGetFormatEMF(ByVal MainForm As System.Windows.Forms.Form) As Boolean
		' EnumClipboardFormats works only while the clipboard is open, so it is opened for the
		' scan and closed afterwards.
		OpenClipboard(MainForm.Handle)
		
		Dim f As Integer
		Do
			' Enumeration starts from 0 and ends when 0 comes back. Without CF_ENHMETAFILE
			' the result stays False.
			f = EnumClipboardFormats(f)
			If f = 0 Then Exit Do
			If f = CF_ENHMETAFILE Then
                ClipboardGetFormatEMF = True
                Exit Do
            End If
		Loop

		CloseClipboard()
	End Function
End Module
