' Gathers helpers used across the program: angle arithmetic, monitor geometry, locating and
' filling another process's window through Win32 calls, small text encoders, GDI+ region builders,
' and parsing a table object's caption markup into an XSheet grid. SendNotePad and EnumChildProc
' share the module field hWndNotepadEdit: the enumeration callback writes the handle it finds, and
' SendNotePad reads it once the enumeration has finished. GetTableData splits the caption into
' rows and cells and relies on InStrLCRText to find where each cell ends. CopyTableStyle and the
' CommentStr/LoopStr decoding work on pipe- or "\brk\"-separated strings kept on MfMake objects.
Imports MetafileComposer.MfMake

Partial Module modMain



    ''' <summary>
    ''' Returns PhaseX minus PhaseY, wrapped into (-π, π]. The numerator is sin(x−y) and mx is
    ''' cos(x−y), so Atan2 yields the shortest signed angle. For example, X = 3.0 and Y = −3.0 give
    ''' 6.0, which comes back as about −0.283.
    ''' </summary>
    Public Function AngDiff(ByVal PhaseX As Single, ByVal PhaseY As Single) As Single
        Dim dX As Double = Math.Cos(CDbl(PhaseX))
        Dim dY As Double = Math.Sin(CDbl(PhaseX))
        Dim bX As Double = Math.Cos(CDbl(PhaseY))
        Dim bY As Double = Math.Sin(CDbl(PhaseY))
        Dim mx As Double = (dX * bX) + (dY * bY)
        Return CSng(Math.Atan2((dY * bX) - (dX * bY), mx))
    End Function

    ''' <summary>
    ''' Applies at most one shift of C_PI2, so an input further than one extra turn outside the
    ''' range is returned still out of range.
    ''' </summary>
    Public Function AngWrap(ByVal x As Single) As Single
        If x < -C_PI Then
            Return CSng(x + C_PI2)
        Else
            If x > C_PI Then Return CSng(x - C_PI2)
        End If
        Return x
    End Function

    Public Function GetMonitorCount() As Integer
        Return Screen.AllScreens.Count()
    End Function
    ''' <summary>
    ''' Writes the bounds of screen nIndex into rcSize through SetRect, starting at element 0.
    ''' Returns 1 when that screen is the primary one. Otherwise it returns the default 0, and an
    ''' index past the last screen also leaves rcSize untouched.
    ''' </summary>
    Public Function GetMonitorSize(ByVal nIndex As Integer, ByVal rcSize() As Integer) As Integer
        If nIndex < Screen.AllScreens.Length Then
            With Screen.AllScreens(nIndex).Bounds
                SetRect(rcSize(0), .Left, .Top, .Right, .Bottom)
            End With
            If Screen.AllScreens(nIndex).Primary Then
                Return 1
            End If
        End If
    End Function
    ''' <summary>
    ''' Same result as the array overload, but hands back the bounds as a Rectangle.
    ''' </summary>
    Public Function GetMonitorSize(ByVal nIndex As Integer, ByRef rcSize As Rectangle) As Integer
        If nIndex < Screen.AllScreens.Length Then

            rcSize = Screen.AllScreens(nIndex).Bounds
            If Screen.AllScreens(nIndex).Primary Then
                Return 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Grows the rectangle passed in, as left, top, right, bottom, to also cover every screen; it
    ''' never shrinks it. The caller must seed it: seeded with zeros, the result always includes the
    ''' origin, while a first screen's bounds give the pure union.
    ''' </summary>
    Public Sub GetMonitorExtent(ByVal rcExtent() As Integer)
        Dim nMonitor As Integer
        For nMonitor = 0 To Screen.AllScreens.Length - 1
            With Screen.AllScreens(nMonitor).Bounds
                If .Left < rcExtent(0) Then rcExtent(0) = .Left
                If .Top < rcExtent(1) Then rcExtent(1) = .Top
                If .Right > rcExtent(2) Then rcExtent(2) = .Right
                If .Bottom > rcExtent(3) Then rcExtent(3) = .Bottom
            End With
        Next
    End Sub

    Public Sub SetToolTips(ByVal fm As Form, ByVal tp As ToolTip)
    End Sub

    Public Sub SendNotePad(ByVal hWnd As Integer, ByVal sWindowCaption As String, ByVal sText As String, ByVal nPosX As Integer, ByVal nPosY As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)
        ' Cleared first so a handle left over from an earlier call cannot be used when this window
        ' has no Edit child.
        hWndNotepadEdit = 0
        ' EnumChildProc stores the first child whose class is EDIT into hWndNotepadEdit and stops
        ' the enumeration there.
        EnumChildWindows(hWnd, AddressOf EnumChildProc, 0)
        If hWndNotepadEdit Then
            SendMessageString(hWnd, WM_SETTEXT, 0, sWindowCaption)
            SendMessageString(hWndNotepadEdit, WM_SETTEXT, 0, sText)
            ' The flags value 0 means the window is both moved and resized to the given rectangle.
            SetWindowPos(hWnd, 0, nPosX, nPosY, nWidth, nHeight, 0)
        End If
    End Sub

    ''' <summary>
    ''' Callback for EnumChildWindows. Returning 0 ends the enumeration, so only the first Edit
    ''' child found is kept. The 20-character buffer truncates longer class names, and the
    ''' comparison ignores case.
    ''' </summary>
    Public Function EnumChildProc(ByVal hWnd As Integer, ByVal lpParam As Integer) As Integer
        Dim s As New System.Text.StringBuilder(20)
        GetClassNameA(hWnd, s, 20)
        If s.ToString.ToUpper = "EDIT" Then
            hWndNotepadEdit = hWnd
            Return 0
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Walks the desktop's top-level windows in z-order and returns the first visible one owned by
    ''' process pidFind, or 0 when none matches.
    ''' </summary>
    Public Function GetWindowHandle(ByVal pidFind As Integer) As Integer
        Dim hWndNotepad As Integer
        Dim hWndChild As Integer
        Dim pidNotepad As Integer

        hWndNotepad = GetWindow(GetDesktopWindow(), GW_CHILD)
        Do While hWndNotepad
            If IsWindowVisible(hWndNotepad) Then
                GetWindowThreadProcessId(hWndNotepad, pidNotepad)
                If pidNotepad = pidFind Then
                    hWndChild = hWndNotepad
                    Exit Do
                End If
            End If
            hWndNotepad = GetWindow(hWndNotepad, GW_HWNDNEXT)
        Loop
        Return hWndChild

    End Function
    ''' <summary>
    ''' Escapes angle brackets so literal text cannot be read as markup; "a&lt;b" becomes
    ''' "a&lt;LT&gt;b". Each character is looked at once, so the brackets in the inserted tags are
    ''' not escaped again.
    ''' </summary>
    Public Function DeTag(ByVal s As String) As String
        Dim i As Integer
        Dim bf As New System.Text.StringBuilder(Len(s))
        Dim q As String
        For i = 1 To Len(s)
            q = Mid(s, i, 1)
            If q = "<" Then
                bf.Append("<LT>")
            ElseIf q = ">" Then
                bf.Append("<GT>")
            Else
                bf.Append(q)
            End If
        Next i
        Return bf.ToString
    End Function

    Public Function IAbs(ByVal n As Integer) As Integer
        If n < 0 Then
            Return -n
        End If
        Return n
    End Function

    Public Function BoolStr(ByVal b As Boolean) As String
        If b Then
            Return "#TRUE#"
        Else
            Return "#FALSE#"
        End If
    End Function

    ''' <summary>
    ''' Splits a full path into the dialog's file name and starting folder. If the path cannot be
    ''' parsed, only the name is cleared and InitialDirectory keeps its earlier value.
    ''' </summary>
    Public Sub SetSaveName(ByVal d As SaveFileDialog, ByVal f As String)
        Dim fi As System.IO.FileInfo
        If Len(f) = 0 Then
            d.FileName = ""
        Else
            Try
                fi = New System.IO.FileInfo(f)
                d.FileName = fi.Name
                d.InitialDirectory = fi.DirectoryName
            Catch ex As Exception
                d.FileName = ""
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Setting either guide coordinate through these properties also turns the guide on.
    ''' SetGuidePos writes the same fields without changing pubGuideShow.
    ''' </summary>
    Public Property pubGuideX() As Single
        Get
            Return pGuideX
        End Get
        Set(ByVal value As Single)
            pGuideX = value
            pubGuideShow = True
        End Set
    End Property

    Public Property pubGuideY() As Single
        Get
            Return pGuideY
        End Get
        Set(ByVal value As Single)
            pGuideY = value
            pubGuideShow = True
        End Set
    End Property

    Public Sub SetGuidePos(ByVal X As Single, ByVal Y As Single)
        pGuideX = X
        pGuideY = Y
    End Sub

    ''' <summary>
    ''' Builds a closed polygon region whose fill rule follows nPolyFillMode: PFM_ALTERNATE maps to
    ''' Alternate, and every other value maps to Winding. It returns Nothing if building the region
    ''' fails, and the caller owns and must dispose the region it gets back.
    ''' </summary>
    Public Function CreatePolygonRegion(ByVal gPointF() As PointF,
            ByVal nPolyFillMode As PolyFillConstants) As Region
        Dim pPath As Drawing2D.GraphicsPath = Nothing
        Dim pRegion As Region = Nothing

        Try
            ' create a graphics path object
            If (nPolyFillMode = PolyFillConstants.PFM_ALTERNATE) Then
                pPath = New Drawing2D.GraphicsPath(Drawing2D.FillMode.Alternate)
            Else
                pPath = New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
            End If

            ' add a polygon to that path
            pPath.AddLines(gPointF)
            ' make sure the polygon is closed by closing the figure
            pPath.CloseFigure()
            ' Create a region based on the path
            pRegion = New Region(pPath)

        Catch ex As Exception
        End Try

        pPath.Dispose()

        Return pRegion
    End Function
    ''' <summary>
    ''' The four values are the ellipse's bounding rectangle. It returns Nothing on failure; the
    ''' path is disposed by Using, while the region passes to the caller.
    ''' </summary>
    Public Function CreateEllipticRegion(ByVal X1 As Single, ByVal Y1 As Single, ByVal xWidth As Single, ByVal yHeight As Single) As Region
        Dim pRegion As Region = Nothing
        Try
            Using Path As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
                Path.AddEllipse(X1, Y1, xWidth, yHeight)
                pRegion = New Region(Path)
            End Using
        Catch ex As Exception
        End Try
        Return pRegion
    End Function

    ''' <summary>
    ''' Creates the parent's child collection on first use, then links both directions so the
    ''' child's MfParent always matches the collection it sits in.
    ''' </summary>
    Public Sub Family(ByVal mParent As MfMake, ByVal mChild As MfMake)

        If mParent.Children Is Nothing Then
            mParent.Children = New MfPageObj
        End If
        mParent.Children.Add(mChild, Nothing, Nothing, Nothing)
        mChild.MfParent = mParent
    End Sub

    Public Function IsPrinterDC(ByVal hDC As Integer) As Boolean
        ' In the Win32 GDI, capability index 2 is TECHNOLOGY and the value 2 is DT_RASPRINTER.
        Return GetDeviceCaps(hDC, 2) = 2
    End Function

    ''' <summary>
    ''' Splits t into CRLF-separated lines and puts the result on the clipboard. Each line is
    ''' reduced to the text after its last "=", or kept whole if it has no "=". Case 0 joins the
    ''' pieces with CRLF, case 1 joins them with tabs, and case 2 puts the left and right sides of
    ''' each line on one tab-separated line. For "a = 1" CRLF "b = 2" the results are "1" CRLF "2",
    ''' "1" tab "2", and "a" tab "1" CRLF "b" tab "2". Errors are ignored by On Error Resume Next.
    ''' </summary>
    Public Sub DoMenuExCopy(ByVal nIndex As Integer, ByVal t As String)
        On Error Resume Next
        Dim nPos As Integer
        Dim nEquPos As Integer
        Dim Line As String
        Dim SrcLine As String
        Dim DestText As String
        Select Case nIndex
            Case 0 'STRIP indent
                Do
                    nPos = InStr(t, vbCrLf)
                    If nPos > 0 Then
                        Line = Left$(t, nPos - 1)
                        t = Mid$(t, nPos + 2)
                    Else
                        Line = t
                        t = ""
                    End If
                    nEquPos = InStrRev(Line, "=")
                    If nEquPos > 0 Then
                        SrcLine = AddCrLf(DestText) & LTrim(Mid$(Line, nEquPos + 1))
                    Else
                        SrcLine = AddCrLf(DestText) & Line
                    End If
                    DestText = SrcLine
                Loop While Len(t) > 0

                Windows.Forms.Clipboard.Clear()
                Windows.Forms.Clipboard.SetText(DestText)
            Case 1 'EQU's only - Tab separated
                Do
                    nPos = InStr(t, vbCrLf)
                    If nPos > 0 Then
                        Line = Left$(t, nPos - 1)
                        t = Mid$(t, nPos + 2)
                    Else
                        Line = t
                        t = ""
                    End If
                    nEquPos = InStrRev(Line, "=")
                    If nEquPos > 0 Then
                        SrcLine = AddTab(DestText) & LTrim(Mid$(Line, nEquPos + 1))
                    Else
                        SrcLine = AddTab(DestText) & Line
                    End If
                    DestText = SrcLine
                Loop While Len(t) > 0
                Windows.Forms.Clipboard.Clear()
                Windows.Forms.Clipboard.SetText(DestText)
            Case 2 'Both - Tab separated
                Do
                    nPos = InStr(t, vbCrLf)
                    If nPos > 0 Then
                        Line = Left$(t, nPos - 1)
                        t = Mid$(t, nPos + 2)
                    Else
                        Line = t
                        t = ""
                    End If
                    nEquPos = InStrRev(Line, "=")
                    If nEquPos > 0 Then
                        SrcLine = AddCrLf(DestText) & RTrim(Left$(Line, nEquPos - 1)) & Chr(9) & LTrim(Mid$(Line, nEquPos + 1))
                    Else
                        SrcLine = AddCrLf(DestText) & Line
                    End If
                    DestText = SrcLine
                Loop While Len(t) > 0
                Windows.Forms.Clipboard.Clear()
                Windows.Forms.Clipboard.SetText(DestText)
        End Select
    End Sub

    ''' <summary>
    ''' A separator is added only once DestText holds something, so leading lines that yield empty
    ''' text leave no trace in the output.
    ''' </summary>
    Private Function AddCrLf(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return ""
        End If
        Return s & vbCrLf
    End Function

    Private Function AddTab(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return ""
        End If
        Return s & Chr(9)
    End Function

    ''' <summary>
    ''' Fills xs from the table markup in ma.Caption and returns the row and column counts through
    ''' nRows and nCols. An empty caption gives 0 and 0, and xs is only touched when at least one
    ''' column is found.
    ''' </summary>
    Public Sub GetTableData(ByRef ma As MfMake, ByRef nRows As Integer, ByRef nCols As Integer, ByRef xs As XSheet)
        Dim RowList As New List(Of String)
        Dim sRow As String
        Dim sCol As String
        Dim sFmt As String
        Dim bTest As Boolean
        Dim nPos As Integer
        Dim i, j As Integer
        Dim t As String = Trim(ma.Caption)
        If String.IsNullOrEmpty(t) Then
            nRows = 0
            nCols = 0
            Exit Sub
        End If
        ' nPos is the 1-based position of "<TABLE>", so Substring(nPos + 6) starts just after its
        ' seven characters. For "ab<TABLE>x", nPos is 3 and the text left is "x".
        nPos = 1 + t.IndexOf("<TABLE>", StringComparison.Ordinal)
        If nPos <> 0 Then
            t = t.Substring(nPos + 6)
        End If
        t = t.Replace("<LPOS ", "<LSTR ")
        t = t.Replace("<CPOS ", "<CSTR ")
        t = t.Replace("<RPOS ", "<RSTR ")

        i = 1
        nPos = 1
        Dim iFrom As Integer
        ' Rows are found in one of three ways, tried in order. First, "<TMID" pieces are each kept
        ' up to the last "]" that is followed by "<". If none exist, a row ends at a "<BH"
        ' followed by "+" or ">", and the next row starts after that tag's ">". Failing both, rows
        ' are split at plain "<BR>".
        Dim sTmid() As String = Split(t, "<TMID")
        If UBound(sTmid) > 0 Then
            For nPos = 1 To UBound(sTmid)
                sRow = sTmid(nPos)
                RowList.Add("<TMID" & sRow.Substring(0, 1 + sRow.LastIndexOf("]<")))
            Next
        End If
        sTmid = Nothing
        If RowList.Count = 0 Then
            iFrom = 1
            nPos = 0
            Do
                nPos = InStr(nPos + 1, t, "<BH")
                If nPos = 0 Then Exit Do
                If Mid(t, nPos + 3, 1) Like "[+>]" Then
                    RowList.Add(Mid(t, iFrom, nPos - iFrom))
                    iFrom = InStr(nPos, t, ">") + 1
                End If
            Loop

            If RowList.Count = 0 Then
                iFrom = 1
                nPos = 0
                Do
                    nPos = InStr(nPos + 1, t, "<BR>")
                    If nPos = 0 Then Exit Do
                    RowList.Add(Mid(t, iFrom, nPos - iFrom))
                    iFrom = nPos + 4
                Loop
            End If
        End If
        nRows = RowList.Count
        If nRows Then
            sRow = RowList(0)
            nPos = 0
            j = 0
            While True
                ' Counts the columns in the first row only: each "STR " whose two preceding
                ' characters are "<L", "<C" or "<R" is one column. For "<LSTR ", "STR " sits at
                ' index 2, so nPos is 3 and Substring(0, 2) is "<L". nPos of 2 or less means there
                ' is no match, or a match too close to the start to have that prefix.
                nPos = 1 + sRow.IndexOf("STR ", nPos, StringComparison.Ordinal)
                If nPos <= 2 Then Exit While
                sCol = sRow.Substring(nPos - 3, 2)
                If sCol <> "<L" AndAlso sCol <> "<C" AndAlso sCol <> "<R" Then Continue While
                j += 1
            End While
            nCols = j
            If nCols <> 0 AndAlso xs IsNot Nothing Then
                xs.MfSource = ma
                xs.TableMode = True
                ' A table of one cell or less still gets a 5-row, 3-column grid.
                If nRows <= 1 And nCols <= 1 Then
                    xs.Clear(5, 3, False)
                Else
                    xs.Clear(nRows, nCols, False)
                    '<TMID100,500,600,1000><LSTR ><TCUR ><FORMAT 0.00><EQU (i+j)/2><COL 16711680></COL></FORMAT></TCUR></LSTR><CSTR ><B>This</B> Is </CSTR><RSTR ><I>Cool</I></RSTR>
                    For i = 0 To nRows - 1
                        sRow = RowList(i)
                        j = 0
                        If sRow.StartsWith("<TMID>", StringComparison.Ordinal) Then
                            sRow = sRow.Substring(6)
                        ElseIf sRow.StartsWith("<TMID ", StringComparison.Ordinal) Then
                            nPos = sRow.IndexOf(">", StringComparison.Ordinal) + 1
                            sRow = sRow.Substring(nPos)
                        End If
                        Do
                            If sRow.StartsWith("<LSTR ", StringComparison.Ordinal) Then
                                nPos = sRow.IndexOf(">", StringComparison.Ordinal) + 1
                                sRow = sRow.Substring(nPos)
                                ' The cell text runs up to the next alignment tag. InStrLCRText
                                ' returns that tag's 1-based position, and the Substring keeps
                                ' what lies between, dropping one character at each end. Without a
                                ' further tag, the rest of the row, minus its first and last
                                ' characters, becomes the cell.
                                nPos = InStrLCRText(sRow)
                                If nPos Then
                                    sCol = sRow.Substring(1, nPos - 3)
                                    sRow = sRow.Substring(nPos - 1)
                                Else
                                    sCol = sRow.Substring(1, sRow.Length - 2)
                                    sRow = ""
                                End If
                                If sCol.StartsWith("<TCUR ", StringComparison.Ordinal) Then
                                    nPos = sCol.IndexOf(">", StringComparison.Ordinal) + 1
                                    sCol = sCol.Substring(nPos)
                                End If
                                ' Alignment codes stored here are 0 for left, 1 for right and 2
                                ' for centre.
                                xs.CellAlign(i, j) = 0

                            ElseIf sRow.StartsWith("<RSTR ", StringComparison.Ordinal) Then
                                nPos = sRow.IndexOf(">", StringComparison.Ordinal) + 1
                                sRow = sRow.Substring(nPos)
                                nPos = InStrLCRText(sRow)
                                If nPos Then
                                    sCol = sRow.Substring(1, nPos - 3)
                                    sRow = sRow.Substring(nPos - 1)
                                Else
                                    sCol = sRow.Substring(1, sRow.Length - 2)
                                    sRow = ""
                                End If
                                ' For a right-aligned cell, everything from the last "<TCUR "
                                ' onward is dropped from the cell text.
                                nPos = 1 + sCol.LastIndexOf("<TCUR ")
                                If nPos Then sCol = sCol.Substring(0, nPos - 1)
                                xs.CellAlign(i, j) = 1

                            ElseIf sRow.StartsWith("<CSTR ", StringComparison.Ordinal) Then
                                nPos = sRow.IndexOf(">", StringComparison.Ordinal) + 1
                                sRow = sRow.Substring(nPos)
                                nPos = InStrLCRText(sRow)
                                If nPos Then
                                    sCol = sRow.Substring(1, nPos - 3)
                                    sRow = sRow.Substring(nPos - 1)
                                Else
                                    sCol = sRow.Substring(1, sRow.Length - 2)
                                    ' Leaves a lone quote character, which matches no cell tag, so
                                    ' the next pass through the loop exits the row.
                                    sRow = Chr(34)
                                End If
                                xs.CellAlign(i, j) = 2
                            Else
                                Exit Do
                            End If
                            ' Peels wrapping bold, italic and colour tags in any order and repeats
                            ' while any was removed. Checking only happens when
                            ' IsStartWithLessThan accepts the text. For "<COL 16711680>x</COL>",
                            ' nPos is 14, the colour receives the text inside the opening tag's
                            ' brackets, and Substring(14, 21 − 6 − 14) leaves "x".
                            Do
                                bTest = False
                                If IsStartWithLessThan(sCol) Then
                                    If sCol.StartsWith("<B>", StringComparison.Ordinal) AndAlso sCol.EndsWith("</B>", StringComparison.Ordinal) Then
                                        xs.CellBold(i, j) = True
                                        sCol = sCol.Substring(3, sCol.Length - 7)
                                        bTest = True
                                    End If
                                    If sCol.StartsWith("<I>", StringComparison.Ordinal) AndAlso sCol.EndsWith("</I>", StringComparison.Ordinal) Then
                                        xs.CellItalic(i, j) = True
                                        sCol = sCol.Substring(3, sCol.Length - 7)
                                        bTest = True
                                    End If
                                    If sCol.EndsWith("</COL>", StringComparison.Ordinal) Then
                                        nPos = sCol.IndexOf(">", StringComparison.Ordinal) + 1
                                        If nPos Then
                                            xs.CellColor(i, j) = sCol.Substring(1, nPos - 2)
                                            sCol = sCol.Substring(nPos, sCol.Length - 6 - nPos)
                                            bTest = True
                                        End If
                                    End If
                                End If
                            Loop While bTest
                            If sCol.StartsWith("<FORMAT ", StringComparison.Ordinal) Then
                                nPos = sCol.IndexOf(">", StringComparison.Ordinal) + 1
                                If nPos Then
                                    ' With "<FORMAT 0.00>" the ">" is at index 12, so nPos is 13
                                    ' and Substring(8, 4) yields "0.00". When an equation follows,
                                    ' the text is left whole so the "<EQU " search below still
                                    ' finds it.
                                    sFmt = sCol.Substring(8, nPos - 9)
                                    xs.CellFmt(i, j) = sFmt
                                    If sCol.IndexOf("<EQU ", StringComparison.Ordinal) < 0 Then
                                        sCol = sCol.Substring(nPos + 1, sCol.Length - 2 - nPos)
                                    End If
                                End If
                            End If
                            ' The equation text starts right after "<EQU " and loses its last
                            ' character; xs.DecodeEqu turns it into the value stored in the cell.
                            nPos = sCol.IndexOf("<EQU ", StringComparison.Ordinal) + 1
                            If nPos Then
                                sCol = xs.DecodeEqu(sCol.Substring(nPos + 4, sCol.Length - 5 - nPos))
                            End If
                            xs(i, j) = sCol
                            j += 1
                        Loop
                    Next
                    'Copy style from source
                    Dim sx() As String
                    ' Each "\brk\" piece fills the text-style slot with the same index, taking
                    ' four successive GetParamLng reads (imin, jmin, imax, jmax) and then the
                    ' decoded style text. Empty pieces keep their slot untouched, and nStyle ends
                    ' one past the last non-empty index.
                    If Len(ma.CommentStr) Then
                        sx = Split(ma.CommentStr, "\brk\")
                        For nPos = 0 To UBound(sx)
                            sRow = sx(nPos)
                            If Not String.IsNullOrEmpty(sRow) Then
                                xs.cStyle(nPos).imin = GetParamLng(sRow)
                                xs.cStyle(nPos).jmin = GetParamLng(sRow)
                                xs.cStyle(nPos).imax = GetParamLng(sRow)
                                xs.cStyle(nPos).jmax = GetParamLng(sRow)
                                xs.cStyle(nPos).s = DbqDecode(sRow)
                                xs.nStyle = nPos
                            End If
                        Next
                        xs.nStyle += 1
                    End If
                    ' Background styles are read the same way as text styles, except that each
                    ' slot's colour comes from ColorByName.
                    If Len(ma.LoopStr) Then
                        sx = Split(ma.LoopStr, "\brk\")
                        For nPos = 0 To UBound(sx)
                            sRow = sx(nPos)
                            If Not String.IsNullOrEmpty(sRow) Then
                                xs.cBkStyle(nPos).imin = GetParamLng(sRow)
                                xs.cBkStyle(nPos).jmin = GetParamLng(sRow)
                                xs.cBkStyle(nPos).imax = GetParamLng(sRow)
                                xs.cBkStyle(nPos).jmax = GetParamLng(sRow)
                                xs.cBkStyle(nPos).c = ColorByName(sRow)
                                xs.nBkStyle = nPos
                            End If
                        Next
                        xs.nBkStyle += 1
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Outside double quotes, spaces are removed and letters uppercased; inside quotes, text is
    ''' kept as is. The quote itself flips the state after it is appended, so a "b c" d becomes A"b
    ''' c"D.
    ''' </summary>
    Public Function RemoveSpaceUcase(ByVal t As String) As String
        Dim i As Integer
        Dim inQ As Boolean
        If t Is Nothing OrElse t.Length = 0 Then Return ""
        Dim bf As New System.Text.StringBuilder(t.Length)
        Dim q As Char
        For i = 0 To t.Length - 1
            q = t(i)
            If (q = " "c) Then
                If inQ Then bf.Append(q)
            Else
                If inQ Then
                    bf.Append(q)
                Else
                    bf.Append(Char.ToUpperInvariant(q))
                End If
            End If
            If q = Chr(34) Then
                inQ = Not inQ
            End If
        Next i
        Return bf.ToString
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the earliest "&lt;LSTR ", "&lt;CSTR " or "&lt;RSTR " tag, or
    ''' 0 when there is none. For "xx&lt;CSTR &gt;" it returns 3.
    ''' </summary>
    Public Function InStrLCRText(ByVal u As String) As Integer
        If String.IsNullOrEmpty(u) Then Return 0
        Dim L As Integer = u.IndexOf("<LSTR ", StringComparison.Ordinal)
        Dim C As Integer = u.IndexOf("<CSTR ", StringComparison.Ordinal)
        Dim R As Integer = u.IndexOf("<RSTR ", StringComparison.Ordinal)
        Dim nPos As Integer = u.Length
        If L >= 0 AndAlso L < nPos Then nPos = L
        If C >= 0 AndAlso C < nPos Then nPos = C
        If R >= 0 AndAlso R < nPos Then nPos = R
        If nPos < u.Length Then Return nPos + 1
        Return 0
    End Function

    ''' <summary>
    ''' Copies pipe-separated fields 2 to 38 from the source only when both strings have at least 39
    ''' fields. Field 43 is copied when both have at least 44. All other destination fields,
    ''' including 0 and 1, are kept.
    ''' </summary>
    Public Sub CopyTableStyle(ByVal mDest As MfMake, ByVal mSrc As MfMake)
        Dim sDest() As String = Split(mDest.XFuncStr, "|")
        Dim sSrc() As String = Split(mSrc.XFuncStr, "|")
        If UBound(sDest) >= 38 AndAlso UBound(sSrc) >= 38 Then
            For i As Integer = 2 To 38
                sDest(i) = sSrc(i)
            Next
        End If
        If UBound(sDest) >= 43 AndAlso UBound(sSrc) >= 43 Then
            sDest(43) = sSrc(43)
        End If
        mDest.XFuncStr = Join(sDest, "|")
    End Sub
End Module
