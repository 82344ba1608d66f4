' Transfers clipboard object collections through temporary files and DDE. SaveClipCollection
' writes ClipCollection to a Shift-JIS text file holding settings, objects, a link section and a
' group section, and writes the pictures those objects use to a binary file. CheckLinkData reads
' link text from the clipboard. When that text names another source, it asks the source over DDE
' for its clip data and loads the data as one collection or as a series of pages.
' CanPasteFromClipboard is a lighter check of the same link text. ModifyObjname produces a
' numbered object name that is not yet in use.
Option Explicit On

Imports System.IO

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set outside this code; the DDE wait loops in CheckLinkData stop polling as soon as it is
    ''' True.
    ''' </summary>
    Private bFormUnloading As Boolean

    ''' <summary>
    ''' Returns 0 on success, the Integer default that is never assigned on that path, or otherwise
    ''' the runtime error number.
    ''' </summary>
    Public Function SaveClipCollection() As Integer
        Dim mf As MfMake
        Dim id As Integer, i As Integer, j As Integer, idc As Integer
        Dim mpict As MfPicture
        On Error GoTo hell
hikki:
        ' Both files are removed first because MF_TEMPD is opened with CreateNew, which fails if
        ' the file already exists.
        If File.Exists(MF_TEMPX) Then File.Delete(MF_TEMPX)
        If File.Exists(MF_TEMPD) Then File.Delete(MF_TEMPD)

        Dim stw As New StreamWriter(MF_TEMPX, False, EncodingShiftJIS())
        Dim fsw As New FileStream(MF_TEMPD, FileMode.CreateNew, FileAccess.Write)
        Dim bw As New BinaryWriter(fsw)

        stw.WriteLine($"""{"BACKCOLOR"}"",{ClipCollection.BackColor}")
        stw.WriteLine($"""{"BACKCOLOR2"}"",{ClipCollection.BackColor2}")
        stw.WriteLine($"""{"GRADATION"}"",{ClipCollection.Gradation}")
        stw.WriteLine($"""{"CANVASWIDTH"}"",{ClipCollection.PageCanvasWidth}")
        stw.WriteLine($"""{"CANVASHEIGHT"}"",{ClipCollection.PageCanvasHeight}")

        ' IDs are renumbered 1..Count before the RELATION and GROUP sections, because those
        ' sections refer to objects by these IDs.
        For id = 1 To ClipCollection.Count
            mf = ClipCollection.Item(id)
            mf.ID = id
            mf.SaveObject(stw, bw, True)
        Next

        ' Writes one "prev,next" line per object in collection order, with 0 meaning no neighbour;
        ' e.g. the middle object of a three-object chain writes "1,3".
        stw.WriteLine($"""{"RELATION"}""")
        For id = 1 To ClipCollection.Count()
            mf = ClipCollection(id)
            With mf
                If .MfPrev Is Nothing Then
                    idc = 0
                Else
                    idc = .MfPrev.ID
                End If
                If .MfNext Is Nothing Then
                    i = 0
                Else
                    i = .MfNext.ID
                End If
                stw.WriteLine($"{idc},{i}")
            End With
        Next

        ' Each object writes "parent,childCount" followed by one line per child ID; idc holds the
        ' parent ID until that line is written and is then reused as the child index.
        stw.WriteLine($"""{"GROUP"}""")
        For id = 1 To ClipCollection.Count()
            mf = ClipCollection.Item(id)
            With mf
                If .NoParent Then
                    idc = 0
                Else
                    idc = .MfParent.ID
                End If
                With .Children
                    stw.WriteLine($"{idc},{.Count()}")
                    For idc = 1 To .Count()
                        stw.WriteLine($"{.Item(idc).ID}")
                    Next
                End With
            End With
        Next

        stw.Close()
        stw.Dispose()

        ' All pictures are first marked unused and then marked used by name from each object, so
        ' only referenced pictures reach the binary file.
        If MfPicCollection.Count > 0 Then
            For Each mpict In MfPicCollection
                mpict.Used = False
            Next
            For Each mf In ClipCollection
                If Not mf.PictureName = vbNullString Then
                    MfPicCollection.Item(mf.PictureName).Used = True
                    j = j + 1
                End If
            Next
            If j > 0 Then
                For Each mpict In MfPicCollection
                    If mpict.Used Then mpict.SaveObject(bw)
                Next
            End If
        End If

        ' When no picture bytes were written, the empty binary file is deleted, so a missing
        ' MF_TEMPD means no pictures.
        If bw.BaseStream.Length > 0 Then
            bw.Close()
            bw.Dispose()
        Else
            bw.Close()
            bw.Dispose()
            Kill(MF_TEMPD)
        End If
        Exit Function
hell:
        ' Returns the error number and disposes whichever writers exist; Reset closes any files
        ' opened with the VB file functions.
        SaveClipCollection = Err.Number
        If stw IsNot Nothing Then stw.Dispose()
        If bw IsNot Nothing Then bw.Dispose()
        If fsw IsNot Nothing Then fsw.Dispose()
        Reset()

    End Function

    ''' <summary>
    ''' If reading the link raises an error, the handler falls through with sLinkInfo still empty,
    ''' giving False; otherwise the result is True only when the text begins with the marker prefix.
    ''' </summary>
    Private Function CanPasteFromClipboard() As Boolean
        Dim sLinkInfo As String
        sLinkInfo = ""
        On Error GoTo over2
        sLinkInfo = ClipboardGetLink(Me)
over2:
        CanPasteFromClipboard = (sLinkInfo Like "ﾒﾀﾌｧｲﾙ ｺﾝﾎﾟｰｻﾞ*")
    End Function

	Public Function CheckLinkData() As Boolean
		Dim sLinkInfo As String
		Dim slash As Integer
		Dim lnum As Integer
        Dim sMsg As String, sCaption As String, sErrMsg As String
        Dim i As Integer
		Dim hWnd As Integer
		Dim ttime As Double
		Dim sTmp As String
		
        On Error GoTo failed
check1:
        sLinkInfo = ClipboardGetLink(Me)
        sErrMsg = "もう一つのメタファイルコンポーザからの貼り付けに失敗しました。"
        If Len(sLinkInfo) = 0 Then
            CheckLinkData = False
            Exit Function
        End If

        ' This check accepts the marker anywhere in the text, unlike CanPasteFromClipboard, which
        ' needs it at the start.
        If InStr(sLinkInfo, "ﾒﾀﾌｧｲﾙ ｺﾝﾎﾟｰｻﾞ") = 0 Then
            CheckLinkData = False
            Exit Function
        End If

        ' Link text equal to LinkInfo skips DDE and succeeds at once; otherwise the text is split
        ' at its first "|" into DDE application and topic.
        If sLinkInfo <> LinkInfo Then
            Dim issl As Integer
            issl = InStr(sLinkInfo, "|")
            hWnd = DdeConnect(Strings.Left(sLinkInfo, issl - 1), _
                    Mid(sLinkInfo, issl + 1))
            If hWnd = 0 Then
                sMsg = sErrMsg & gNewLine _
                        & "もう一つのメタファイルコンポーザがリンク情報を" & gNewLine _
                        & "正しく通知していません" & gNewLine _
                        & "再度貼り付けしてみてください"
                GMsgBox(sMsg, MsgBoxStyle.Exclamation, "", Nothing, 0)
                CheckLinkData = False
                Exit Function
            End If
            ' Pokes a command into txtLinkSrc, then polls that item until the reply is non-empty,
            ' 5 seconds pass, or the form is unloading; an empty reply ends in the final Else
            ' branch.
            DdePoke(hWnd, "txtLinkSrc", "CLIPREQ")
            sTmp = ""
            ttime = Microsoft.VisualBasic.DateAndTime.Timer
            Do
                sTmp = DdeRequest(hWnd, "txtLinkSrc")
            Loop Until Len(sTmp) Or Math.Abs(Microsoft.VisualBasic.DateAndTime.Timer - ttime) >= 5 _
            Or bFormUnloading
            DdeDisconnect(hWnd)
            If sTmp = "CLIPOK" Then
                If pubClipPageCount > 0 Then EraseClipPageCollection()
                OpenClipCollection()
            ElseIf InStr(sTmp, "CLIPPAGE_") > 0 Then
                If pubClipPageCount > 0 Then EraseClipPageCollection()
                pubClipPageCount = CInt2(Val(Mid(sTmp, 10)))
                If pubClipPageCount = 0 Then Exit Function
                ReDim ClipPageCollection(pubClipPageCount - 1)
                ' Each page uses its own connection and PAGEREQ; the loaded ClipCollection is
                ' stored in the array and replaced with a fresh MfPageObj so the next load starts
                ' empty.
                For lnum = 0 To pubClipPageCount - 1
                    issl = InStr(sLinkInfo, "|")
                    hWnd = DdeConnect(Strings.Left(sLinkInfo, issl - 1), _
                            Mid(sLinkInfo, issl + 1))
                    DdePoke(hWnd, "txtLinkSrc", "PAGEREQ")
                    sTmp = ""
                    ttime = Microsoft.VisualBasic.DateAndTime.Timer
                    Do
                        sTmp = DdeRequest(hWnd, "txtLinkSrc")
                    Loop Until Len(sTmp) Or Math.Abs(Microsoft.VisualBasic.DateAndTime.Timer - ttime) >= 5 _
                    Or bFormUnloading
                    DdeDisconnect(hWnd)
                    If sTmp = "CLIPOK" Then
                        OpenClipCollection()
                        ClipPageCollection(lnum) = ClipCollection
                        ClipCollection = New MfPageObj
                    Else
                        ' A page that does not answer CLIPOK discards every page gathered so far.
                        EraseClipPageCollection()
                        sMsg = sErrMsg & gNewLine _
                                & "もう一つのメタファイルコンポーザがOKサインを出していません"
                        GMsgBox(sMsg, MsgBoxStyle.Exclamation, "", Nothing, 0)
                        CheckLinkData = False
                        Exit Function
                    End If
                Next
            Else
                If pubClipPageCount > 0 Then EraseClipPageCollection()
                sMsg = sErrMsg & gNewLine _
                         & "もう一つのメタファイルコンポーザがOKサインを出していません"
                GMsgBox(sMsg, MsgBoxStyle.Exclamation, "", Nothing, 0)
                CheckLinkData = False
                Exit Function
            End If
        End If
over2:
        CopyFromNowhere = True
        CheckLinkData = True
        Exit Function
' Any runtime error, including a failed DDE call or load, reports False.
failed:
        CheckLinkData = False
    End Function

    ''' <summary>
    ''' Keeps the text up to and including the first "#" (or appends "#") and tries suffixes 1, 2,
    ''' ... until a candidate differs from the original name and, ignoring case, from every object
    ''' on the current page and in mpo when given. The result is upper-case; e.g. "Box#2" with
    ''' "BOX#1" taken yields "BOX#3".
    ''' </summary>
    Private Function ModifyObjname(t As String, mpo As MfPageObj) As String
        Dim it As Integer
        Dim fCount As Integer
        Dim xCount As Integer
        Dim tt As String
        Dim mt As String
        Dim ut As String
        Dim mf As MfMake
        Dim obj As MfMake

        xCount = 0
        ut = UCase(t)
        it = InStr(t, "#")
        If it = 0 Then
            t = t & "#"
        Else
            t = Strings.Left(t, it)
        End If

        Do
            xCount = xCount + 1
            tt = UCase(t & xCount)
            ' The original name is never returned, even when no other object uses it.
            If tt = ut Then Continue Do
            fCount = 0
            For Each mf In MfCollection(MfPage)
                mt = UCase(mf.ObjectName)
                If mt = tt Then
                    fCount = 1
                    Exit For
                End If
            Next
            If fCount = 0 And mpo Is Nothing Then Exit Do
            If fCount = 0 Then
                For Each obj In mpo
                    mt = UCase(obj.ObjectName)
                    If mt = tt Then
                        fCount = 1
                        Exit For
                    End If
                Next
            End If
            If fCount = 0 Then Exit Do
        Loop
        ModifyObjname = tt
    End Function

End Class
