' Helpers for the main module: owner-drawn shape picker items, writing a metafile to the
' clipboard, the HTML Help lifecycle, reading line attributes from MfMake figures, marking
' brackets and line ends in text boxes, moving focus between aligned controls, reading and copying
' axis data, and parsing page lists. InitializeHelp stores an HTML Help cookie in dwHtmlHelp.
' ShowHelp opens its own help window only while that cookie is set, and UninitializeHelp hands the
' cookie back. Page lists travel as text such as "1-3,5": AnalyzePage expands them to
' comma-wrapped single pages, IntelligentPageAdd and IntelligentPageDelete edit that expansion,
' and CombinePage compresses it back. Axis data is a '|'-separated string whose fields the GA
' accessors and CopyAxisStyle address by position.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.IO

Partial Module modMain
    ''' <summary>
    ''' Owner-draw handler for a shape combo box. nBaseIndex shifts e.Index so a list can start past
    ''' the "none" entry. Position 0 draws the text "なし" centred in the item bounds, 1 to 16 draw a
    ''' shape bitmap through DrawButtonImage, and any other position draws nothing.
    ''' </summary>
    Public Sub DrawButtonImageForZukei(e As DrawItemEventArgs, c As ComboBox, Optional nBaseIndex As Integer = 0)
        Select Case e.Index + nBaseIndex
            Case 0
                Dim sd As String = "なし", s As SizeF
                s = e.Graphics.MeasureString(sd, e.Font)
                e.Graphics.DrawString(sd, e.Font, SystemBrushes.WindowText,
                                                e.Bounds.X + (e.Bounds.Width - s.Width) / 2,
                                                e.Bounds.Y + (e.Bounds.Height - s.Height) / 2)
            Case 1
                DrawButtonImage(e, My.Resources.ZK_RECT, Color.White)
            Case 2
                DrawButtonImage(e, My.Resources.ZK_CIRCLE, Color.White)
            Case 3
                DrawButtonImage(e, My.Resources.ZK_TRIUP, Color.White)
            Case 4
                DrawButtonImage(e, My.Resources.ZK_TRIDOWN, Color.White)
            Case 5
                DrawButtonImage(e, My.Resources.ZK_TRILEFT, Color.White)
            Case 6
                DrawButtonImage(e, My.Resources.ZK_TRIRIGHT, Color.White)
            Case 7
                DrawButtonImage(e, My.Resources.ZK_RHOMBUS, Color.White)
            Case 8
                DrawButtonImage(e, My.Resources.ZK_X, Color.White)
            Case 9
                DrawButtonImage(e, My.Resources.ZK_PLUS, Color.White)
            Case 10
                DrawButtonImage(e, My.Resources.ZK_DBL_CIRCLE, Color.White)
            Case 11
                DrawButtonImage(e, My.Resources.ZK_CIRCLE_X, Color.White)
            Case 12
                DrawButtonImage(e, My.Resources.ZK_CIRCLE_PLUS, Color.White)
            Case 13
                DrawButtonImage(e, My.Resources.ZK_DBL_RECT, Color.White)
            Case 14
                DrawButtonImage(e, My.Resources.ZK_RECT_X, Color.White)
            Case 15
                DrawButtonImage(e, My.Resources.ZK_RECT_PLUS, Color.White)
            Case 16
                DrawButtonImage(e, My.Resources.ZK_RECT_RHOMBUS, Color.White)
        End Select
    End Sub

    Public Sub SetClipboardMetafile(im As Metafile)
        'クリップボードへ拡張メタファイル形式で書き込み
        OpenClipboard(frmMain.Handle.ToInt32)
        EmptyClipboard()
        ' Puts the metafile's enhanced-metafile handle on the clipboard in the CF_ENHMETAFILE
        ' format. Under Win32 the clipboard owns the handle once the call succeeds.
        SetClipboardData(CF_ENHMETAFILE, im.GetHenhmetafile.ToInt32)
        CloseClipboard()
    End Sub

    Public Sub InitializeHelp()
        'ヘルプシステムの初期化
        On Error Resume Next
        ' A nonzero dwHtmlHelp means initialisation has already run, so repeat calls do nothing.
        If dwHtmlHelp Then Exit Sub
        Dim nDWord As Integer
        ' HH_INITIALIZE writes a cookie into nDWord. That cookie is kept in dwHtmlHelp and passed
        ' back by UninitializeHelp.
        HtmlHelpA_Ret(Nothing, Nothing, HH_INITIALIZE, nDWord)
        dwHtmlHelp = nDWord
    End Sub

    Public Sub UninitializeHelp()
        'ヘルプシステムの後始末
        On Error Resume Next
        If dwHtmlHelp = 0 Then Exit Sub
        HtmlHelpA(0, 0, HH_UNINITIALIZE, dwHtmlHelp)
        ' Clearing the cookie makes CloseHelp and ShowHelp treat help as uninitialised until
        ' InitializeHelp runs again.
        dwHtmlHelp = 0
    End Sub

    Public Sub CloseHelp()
        'ヘルプを閉じる
        On Error Resume Next
        If dwHtmlHelp = 0 Then Exit Sub
        HtmlHelpA(0, 0, HH_CLOSE_ALL, Nothing)
    End Sub

    Public Sub ShowHelp(hWnd As Integer, sTopic As String, Optional sBookMark As String = "")
        On Error Resume Next
        Dim s As String, p As String, n As Long

        ' The file name is relative. It is looked for in the current directory first and then in
        ' the startup folder.
        s = "mfcomp.chm"
        p = Application.StartupPath
        If Right(p, 1) <> "\" Then
            p = p & "\"
        End If
        If dwHtmlHelp = 0 Then
            ' Without an HTML Help cookie, the shell is asked to open the .chm by its relative
            ' name and no topic is selected.
            ShellExecute(hWnd, "open", s, Nothing, Nothing, 5)
        Else
            If File.Exists(s) = False Then
                If File.Exists(p & s) = False Then
                    GMsgBox("ヘルプファイル <RED>" & s & "</COL> が見つかりません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                Else
                    s = p & s
                End If
            End If

            '現在開いているヘルプは閉じる
            CloseHelp()
            Application.DoEvents()

            ' A "#" inside sTopic overrides the sBookMark argument. For example, "edit#fonts"
            ' becomes topic "edit" with bookmark "fonts", giving
            ' "mfcomp.chm::contents/edit.html#fonts" (prefixed with the startup path when the file
            ' was found there).
            n = InStr(sTopic, "#")
            If n > 0 Then
                sBookMark = Mid(sTopic, n + 1)
                sTopic = Left(sTopic, n - 1)
            End If
            If Len(Trim(sTopic)) > 0 Then
                '目次ページの表示
                If Len(Trim(sBookMark)) > 0 Then
                    'ブックマークを指定のとき
                    HtmlHelpA(hWnd, s & "::contents/" & Trim(sTopic) & ".html" & "#" & Trim(sBookMark), 1, Nothing)
                Else
                    HtmlHelpA(hWnd, s & "::contents/" & Trim(sTopic) & ".html", 1, Nothing)
                End If
            Else
                ' An empty topic opens the help file itself with command 0 instead of a contents
                ' page.
                HtmlHelpA(hWnd, s, 0, Nothing)
            End If
            ' Under On Error Resume Next, an error raised anywhere earlier in the routine also
            ' lands here. It triggers the shell fallback with the resolved file name.
            If Err.Number Then
                ShellExecute(hWnd, "open", s, Nothing, Nothing, 5)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the marker attached to a line or curve. It descends through plain groups by their
    ''' first child (Children is 1-based) and returns Nothing for groups with a FundType, empty
    ''' groups and every other figure type.
    ''' </summary>
    Public Function GetLineMarker(m As MfMake) As MfMake
        If m Is Nothing Then Return Nothing

        If m.FigType = FigTypeConstants.FIG_GROUP Then
            If m.FundType <> "" Then Return Nothing
            If m.ChildrenCount = 0 Then Return Nothing
            Return GetLineMarker(m.Children(1))
        ElseIf (m.FigType = FigTypeConstants.FIG_LINE Or m.FigType = FigTypeConstants.FIG_CURVE) AndAlso m.ChildrenCount() = 1 AndAlso m.Children(1).IsLineMarker AndAlso m.Children(1).FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            Dim mfR As New MfMake
            ' The result is a new MfMake filled by CopyObject, not the child object itself.
            m.Children(1).CopyObject(mfR, False, False)
            Return mfR
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same descent as GetLineMarker, but answers with the first line or curve's colour.
    ''' Every case that finds none, including Nothing, falls back to frmMain.MfTemplate.LineColor.
    ''' </summary>
    Public Function GetLineColor(m As MfMake) As Integer
        If Not m Is Nothing Then
            If m.FigType = FigTypeConstants.FIG_GROUP Then
                If m.FundType <> "" Then Return frmMain.MfTemplate.LineColor
                If m.ChildrenCount = 0 Then Return frmMain.MfTemplate.LineColor
                Return GetLineColor(m.Children(1))
            ElseIf m.FigType = FigTypeConstants.FIG_LINE OrElse m.FigType = FigTypeConstants.FIG_CURVE Then
                Return m.LineColor
            End If
        End If
        Return frmMain.MfTemplate.LineColor
    End Function

    ''' <summary>
    ''' Mirrors GetLineColor for the line style, with the template style as the fallback.
    ''' </summary>
    Public Function GetLineStyle(m As MfMake) As LineStyleConstants
        If Not m Is Nothing Then
            If m.FigType = FigTypeConstants.FIG_GROUP Then
                If m.FundType <> "" Then Return frmMain.MfTemplate.LineStyle
                If m.ChildrenCount = 0 Then Return frmMain.MfTemplate.LineStyle
                Return GetLineStyle(m.Children(1))
            ElseIf m.FigType = FigTypeConstants.FIG_LINE OrElse m.FigType = FigTypeConstants.FIG_CURVE Then
                Return m.LineStyle
            End If
        End If
        Return frmMain.MfTemplate.LineStyle
    End Function

    ''' <summary>
    ''' Mirrors GetLineColor for the line width, with the template width as the fallback.
    ''' </summary>
    Public Function GetLineWidth(m As MfMake) As Single
        If Not m Is Nothing Then
            If m.FigType = FigTypeConstants.FIG_GROUP Then
                If m.FundType <> "" Then Return frmMain.MfTemplate.LineWidth
                If m.ChildrenCount = 0 Then Return frmMain.MfTemplate.LineWidth
                Return GetLineWidth(m.Children(1))
            ElseIf m.FigType = FigTypeConstants.FIG_LINE OrElse m.FigType = FigTypeConstants.FIG_CURVE Then
                Return m.LineWidth
            End If
        End If
        Return frmMain.MfTemplate.LineWidth
    End Function

    Public Sub TagUnderline(ByVal TextBox As TextBox)
        'タグの下線
        Dim s As String, c As String, i As Integer, p As Integer, h As Integer
        Dim dc As Integer, t As String
        Dim nn As Integer, g As Graphics, bDate As Boolean, x As Integer, y As Integer, xLen As Integer

        With TextBox
            g = .CreateGraphics
            ' nn is the font's line height, shortened by 3 for multiline boxes. It shifts the y
            ' value from EM_POSFROMCHAR down to where the underline and return marks are drawn.
            nn = CInt2(g.MeasureString("1", .Font).Height)
            If .Multiline = True Then nn = nn - 3
            ' Refreshing first erases marks from the previous call. Marks drawn through
            ' CreateGraphics also vanish on the box's next repaint.
            .Refresh()
            '[]内を取り出す
            s = .Text
            dc = .Handle.ToInt32
            i = .SelectionStart
            c = Left(s, i)
            ' The bracket underline runs only when the text just before the caret ends with "]".
            If Right(c, 1) = "]" Then
                bDate = False
                ' Walks backwards with h as the nesting depth: each "]" adds one and each "["
                ' removes one, and reaching zero ends the walk at the matching "[". For "[a[b]]"
                ' with the caret at the end, h goes 1, 2, 2, 1, 1, 0, so the whole outer pair is
                ' covered.
                For p = Len(c) To 1 Step -1
                    t = Mid(c, p, 1)
                    If t = "]" Then
                        h = h + 1
                    End If
                    If h >= 0 Then
                        ' EM_POSFROMCHAR takes a 0-based index, hence p - 1. It returns x in the
                        ' low word and y in the high word.
                        Dim l = SendMessageA(dc, EM_POSFROMCHAR, p - 1, 0)
                        x = l And &HFFFF
                        y = l \ 65536 + nn
                        xLen = CInt2(g.MeasureString(t, .Font).Width)
                        ' bDate skips drawing for the first character visited, the "]" at the
                        ' caret. Every earlier character up to and including the matching "[" is
                        ' underlined.
                        If bDate Then
                            g.DrawLine(Pens.Red, x, y, x + xLen, y)
                        Else
                            bDate = True
                        End If
                    End If
                    If t = "[" Then
                        h = h - 1
                        If h = 0 Then GoTo TagUnderline_Exit
                    End If
                Next p
            End If

TagUnderline_Exit:
            i = 0
            Do
                ' Marks each CRLF with a small red hook: 5 pixels to the right, then up half a
                ' line. InStr gives a 1-based position, so passing it as the 0-based index
                ' measures the character after the carriage return.
                i = InStr(i + 1, s, vbCrLf)
                If i = 0 Then Exit Do
                Dim l = SendMessageA(dc, EM_POSFROMCHAR, i, 0)
                x = l And &HFFFF
                y = l \ 65536 + nn
                g.DrawLines(Pens.Red, New Point() {New Point(x, y), New Point(x + 5, y), New Point(x + 5, CInt2(y - nn / 2))})
            Loop
        End With
    End Sub

    ''' <summary>
    ''' Imitates a radio check by showing the CHECKMARK image, with lime pixels drawn transparent.
    ''' Removing the image clears the check. The ToolStripItem overload below does the same for
    ''' other strip items.
    ''' </summary>
    Public Sub MenuRadioCheck(m As ToolStripMenuItem, ByVal bChecked As Boolean)
        If bChecked Then
            m.Image = My.Resources.Resources.CHECKMARK
            m.ImageTransparentColor = Color.Lime
        Else
            m.Image = Nothing
        End If
    End Sub

    Public Sub MenuRadioCheck(m As ToolStripItem, ByVal bChecked As Boolean)
        If bChecked Then
            m.Image = My.Resources.Resources.CHECKMARK
            m.ImageTransparentColor = Color.Lime
        Else
            m.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Focuses the closest enabled sibling directly below c, meaning one with exactly the same Left
    ''' and a greater Top. mt = 0 marks "none found yet", which works because only positive gaps are
    ''' considered. On equal gaps the first control in Controls order is kept, and if no candidate
    ''' exists focus does not move.
    ''' </summary>
    Public Sub SelectNextControl(c As Control)
        Dim ct As Control, n As Integer, mt As Integer, ms As Control

        If Not c.Parent Is Nothing Then
            For Each ct In c.Parent.Controls
                If ct IsNot c Then
                    If ct.Left = c.Left And ct.Enabled Then
                        n = ct.Top - c.Top
                        If n > 0 Then
                            If mt = 0 Or n < mt Then
                                mt = n
                                ms = ct
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not ms Is Nothing Then
            ms.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors SelectNextControl, but measures the gap upwards and focuses the nearest enabled
    ''' sibling above c in the same column.
    ''' </summary>
    Public Sub SelectPrevControl(c As Control)
        Dim ct As Control, n As Integer, mt As Integer, ms As Control

        If Not c.Parent Is Nothing Then
            For Each ct In c.Parent.Controls
                If ct IsNot c Then
                    If ct.Left = c.Left And ct.Enabled Then
                        n = c.Top - ct.Top
                        If n > 0 Then
                            If mt = 0 Or n < mt Then
                                mt = n
                                ms = ct
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not ms Is Nothing Then
            ms.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Axis data fields are '|'-separated. Field 1 is the tick, field 3 the sub-tick and field 0
    ''' the tick origin, so the string needs at least two fields here and four for the sub-tick
    ''' accessors.
    ''' </summary>
    Public Function GetGATick(GAData As String) As String
        Return Split(GAData, "|")(1)
    End Function

    ''' <summary>
    ''' Replaces only field 1 and rejoins, leaving every other field as it was.
    ''' </summary>
    Public Sub SetGATick(ByRef GAData As String, GATick As String)
        Dim s() As String
        s = Split(GAData, "|")
        s(1) = GATick
        GAData = Join(s, "|")
    End Sub

    Public Function GetGASubTick(GAData As String) As String
        Return Split(GAData, "|")(3)
    End Function

    Public Sub SetGASubTick(ByRef GAData As String, GASubTick As String)
        Dim s() As String
        s = Split(GAData, "|")
        s(3) = GASubTick
        GAData = Join(s, "|")
    End Sub

    Public Function GetGATickOrg(GAData As String) As String
        Return Split(GAData, "|")(0)
    End Function

    Public Sub SetGATickOrg(ByRef GAData As String, GATickOrg As String)
        Dim s() As String
        s = Split(GAData, "|")
        s(0) = GATickOrg
        GAData = Join(s, "|")
    End Sub

    ''' <summary>
    ''' Copies axis, font, line and grid styling from mSrc to mTarget only when both have the same
    ''' text escapement. Otherwise it returns False and leaves mTarget unchanged.
    ''' </summary>
    Public Function CopyAxisStyle(mTarget As MfMake, mSrc As MfMake) As Boolean
        Dim gaxs As String, gays As String, gaxt As String, gayt As String
        Dim fe As Integer, te As Integer
        Dim x1, x2, x3, x4, x5, x6, x7, x8 As String
        Dim y1, y2, y3, y4, y5, y6, y7, y8 As String

        fe = CInt(mSrc.FontEscapement)
        ' Negative escapements are wrapped into 0–359 so equivalent angles compare equal; for
        ' example, -90 becomes 270.
        While fe < 0
            fe = fe + 360
        End While
        te = CInt(mTarget.FontEscapement)
        While te < 0
            te = te + 360
        End While
        If fe = te Then
            gaxs = mSrc.GAXData
            gays = mSrc.GAYData
            gaxt = mTarget.GAXData
            gayt = mTarget.GAYData
            'X軸の捏造
            x1 = GetParam(gaxt)
            GetParam(gaxs)
            x2 = GetParam(gaxt)
            GetParam(gaxs)
            x3 = GetParam(gaxs)
            GetParam(gaxt)
            x4 = GetParam(gaxt)
            GetParam(gaxs)
            x5 = GetParam(gaxs)
            GetParam(gaxt)
            x6 = GetParam(gaxs)
            GetParam(gaxt)
            x7 = GetParam(gaxs)
            GetParam(gaxt)
            x8 = GetParam(gaxs)
            GetParam(gaxt)
            mTarget.GAXData = x1 & "|" & x2 & "|" & x3 & "|" & x4 & "|" & x5 & "|" & x6 & "|" & x7 & "|" & x8
            'Y軸の捏造
            y1 = GetParam(gayt)
            GetParam(gays)
            y2 = GetParam(gayt)
            GetParam(gays)
            y3 = GetParam(gays)
            GetParam(gayt)
            y4 = GetParam(gayt)
            GetParam(gays)
            y5 = GetParam(gays)
            GetParam(gayt)
            y6 = GetParam(gays)
            GetParam(gayt)
            y7 = GetParam(gays)
            GetParam(gayt)
            y8 = GetParam(gays)
            GetParam(gayt)
            mTarget.GAYData = y1 & "|" & y2 & "|" & y3 & "|" & y4 & "|" & y5 & "|" & y6 & "|" & y7 & "|" & y8

            mTarget.FontName = mSrc.FontName
            mTarget.FontCharSet = mSrc.FontCharSet
            mTarget.FontSize = mSrc.FontSize
            mTarget.FontBold = mSrc.FontBold
            mTarget.FontItalic = mSrc.FontItalic
            mTarget.TextColor = mSrc.TextColor
            mTarget.LineColor = mSrc.LineColor
            mTarget.LineWidth = mSrc.LineWidth
            mTarget.LineStyle = mSrc.LineStyle
            mTarget.LinePitch = mSrc.LinePitch

            mTarget.GAGridWidth = mSrc.GAGridWidth
            mTarget.GAGridColor = mSrc.GAGridColor
            mTarget.GAStyle = mSrc.GAStyle

            Return True
        End If
    End Function

    ''' <summary>
    ''' Compresses the first n entries of u0 into range text. Empty entries and values above
    ''' MfPageMax + 1 are dropped first. Runs of three or more consecutive pages, rising or falling,
    ''' become "a-b", and shorter runs are listed singly: {1,2,3,5} gives "1-3,5", {5,4,3} gives
    ''' "5-3", and {1,2} gives "1,2". Any exception returns the text built so far.
    ''' </summary>
    Public Function CombinePage(u0() As String, ByVal n As Integer) As String
        Dim CP As String, p As Integer, i As Integer, s As Integer, f() As String

        If n = 0 Then Return ""
        CP = ""
        Try
            ReDim f(n - 1)
            For i = 0 To n - 1
                If Len(u0(i)) > 0 Then
                    If Val(u0(i)) <= MfPageMax + 1 Then
                        f(p) = u0(i)
                        p = p + 1
                    End If
                End If
            Next
            n = p
            If n = 0 Then
                Return ""
            End If
            i = 0
            Do
                s = 1
                p = 1
                ' p counts how far the run starting at f(i) extends. s becomes -1 when the second
                ' value is one less than the first, so descending runs are recognised. When the
                ' run breaks, p is moved back to the last matching offset.
                If i + p < n Then
                    Do
                        If p = 1 Then
                            If Val(f(i)) - 1 = Val(f(i + 1)) Then s = -1
                        End If
                        If Val(f(i)) + p * s = Val(f(i + p)) Then
                        Else
                            p = p - 1
                            Exit Do
                        End If
                        If i + p + 1 >= n Then Exit Do
                        p = p + 1
                    Loop
                End If

                If Len(CP) > 0 Then CP = CP & ","

                If p <= 1 Then
                    CP = CP & f(i)
                    i = i + 1
                Else
                    CP = CP & f(i) & "-" & f(i + p)
                    i = i + (p + 1)
                End If

                If i = n Then Exit Do
                ' A single value left at the end is appended directly, because the loop's
                ' look-ahead needs at least two values.
                If i = n - 1 Then
                    If Len(CP) > 0 Then CP = CP & ","
                    CP = CP & f(i)
                    Exit Do
                End If
            Loop
        Catch ex As Exception
        End Try
        Return CP
    End Function

    'n^2オーダーだけどいいよね
    Public Function AnalyzePage(ByVal tx As String) As String
        ' Expands page text into comma-wrapped single pages; for example, "1-3,5" becomes
        ' ",1,2,3,5,". A leading "-" starts at 1, a trailing "-" ends at MfPageMax + 1, and "3-1"
        ' expands downwards as 3,2,1. Each pass rewrites the first remaining range in place.
        Dim FP As String, f As Integer, s1 As String, s2 As String, tSta As Integer, tSto As Integer
        Dim i As Integer, p As Integer, q As Integer
        Try
            tx = Trim(tx)
            If Left(tx, 1) = "-" Then tx = "1" & tx
            If Right(tx, 1) = "-" Then tx = tx & (MfPageMax + 1)
            FP = Replace(tx, " ", "")
            ' "1-1" is reduced to "1" directly. The general loop would give the same single page.
            If FP = "1-1" Then FP = "1"
            If Left(FP, 1) <> "," Then FP = "," & FP
            If Right(FP, 1) <> "," Then FP = FP & ","
            Do
                f = InStr(FP, "-")
                If f = 0 Then Exit Do
                s1 = Left(FP, f - 1)
                p = InStrRev(s1, ",")
                tSta = CInt2(Mid(s1, p + 1))
                s1 = Left(FP, p)
                s2 = Mid(FP, f + 1)
                q = InStr(s2, ",")
                tSto = CInt2(Left(s2, q - 1))
                s2 = Mid(s2, q + 1)
                If tSta <= tSto Then
                    For i = tSta To tSto
                        s1 = s1 & i & ","
                    Next i
                ElseIf tSto < tSta Then
                    For i = tSta To tSto Step -1
                        s1 = s1 & i & ","
                    Next i
                End If
                FP = s1 & s2
            Loop
        Catch ex As Exception
        End Try
        ' Collapses double commas, such as one left by an input that already began or ended with a
        ' comma.
        Return Replace(FP, ",,", ",")
    End Function

    ''' <summary>
    ''' iPage is 0-based and the lists are 1-based. An empty list returns just the page number. A
    ''' page already present is moved to the end instead of added twice: adding 0-based 1 to "1-3"
    ''' gives 1,3,2 and so "1,3,2", while adding 0-based 4 gives "1-3,5".
    ''' </summary>
    Public Function IntelligentPageAdd(sList As String, ByVal iPage As Integer) As String
        Dim slR As String, er() As String, i As Integer, n As Integer, ef As Boolean

        iPage = iPage + 1
        If Len(sList) = 0 Then Return iPage

        slR = AnalyzePage(sList)
        ' Strips the wrapping commas from AnalyzePage's output before splitting.
        slR = Mid(slR, 2, Len(slR) - 2)
        er = Split(slR, ",")
        n = UBound(er) + 1
        For i = 0 To n - 1

            If Val(er(i)) = iPage Then
                ef = True
                If i = n - 1 Then Exit For
                For xx As Integer = i To n - 2
                    er(xx) = er(xx + 1)
                Next
                er(n - 1) = CStr(iPage)
                Exit For
            End If
        Next
        If ef = False Then
            ReDim Preserve er(n)
            er(n) = CStr(iPage)
            n = n + 1
        End If
        Return CombinePage(er, n)
    End Function

    ''' <summary>
    ''' Removes the first occurrence of the 1-based page. Blanking the entry is enough, because
    ''' CombinePage skips empty strings, so deleting 0-based 1 from "1-3" gives "1,3". A page not in
    ''' the list returns sList unchanged.
    ''' </summary>
    Public Function IntelligentPageDelete(sList As String, ByVal iPage As Integer) As String
        Dim slR As String, er() As String, i As Integer, n As Integer

        iPage = iPage + 1
        If Len(sList) <= 0 Then Return sList

        slR = AnalyzePage(sList)
        slR = Mid(slR, 2, Len(slR) - 2)
        er = Split(slR, ",")
        n = UBound(er) + 1
        For i = 0 To n - 1
            If Val(er(i)) = iPage Then
                er(i) = ""
                Return CombinePage(er, n)
            End If
        Next
        Return sList
    End Function

    ''' <summary>
    ''' Resizes both dimensions while keeping the existing values. A Double takes 8 bytes, so the
    ''' old contents are copied byte-wise into w, which has the same shape, and then copied back by
    ''' index. If a new bound is smaller, the copy-back raises an error and the handler re-dims
    ''' again, so the array comes back all zeros.
    ''' </summary>
    Public Sub ReDimDouble(ByRef d As Double(,), ByVal nDim1 As Integer, ByVal nDim2 As Integer)
        'キャッシュを無効にして，Dimしなおす
        On Error GoTo ReDimDouble_Err
        Dim d1 As Integer, d2 As Integer

        ' An unallocated array is simply created at the requested size.
        If IsArray(d) = False Then
            ReDim d(nDim1, nDim2)
            Exit Sub
        End If
        d1 = UBound(d, 1)
        d2 = UBound(d, 2)
        Dim w(d1, d2) As Double, i As Integer, ii As Integer
        RtlMoveMemory(w(0, 0), d(0, 0), (d1 + 1) * (d2 + 1) * 8)
        ReDim d(nDim1, nDim2)
        For i = 0 To d1
            For ii = 0 To d2
                d(i, ii) = w(i, ii)
            Next ii
        Next i
        Exit Sub

ReDimDouble_Err:
        ReDim d(nDim1, nDim2)
    End Sub

    ''' <summary>
    ''' Probes AlphaBlendAPI by blending one 10×10 area of a screen-compatible memory bitmap onto
    ''' another area of the same bitmap. A nonzero result reads as True. The original object is
    ''' selected back in before the bitmap and DC are deleted.
    ''' </summary>
    Public Function AlphaBlendCheck() As Boolean
        'AlphaBlendの使用が可能かのチェック
        Dim dcMem As Integer, bmMem As Integer, boMem As Integer, ret As Integer
        dcMem = CreateCompatibleDC(GetDC(0))
        bmMem = CreateCompatibleBitmap(GetDC(0), C_NMAXSER, C_NMAXSER)
        boMem = SelectObject(dcMem, bmMem)
        ret = AlphaBlendAPI(dcMem, 0, 0, 10, 10, dcMem, 10, 0, 10, 10, &H800000)
        SelectObject(dcMem, boMem)
        DeleteObject(bmMem)
        DeleteDC(dcMem)
        Return ret
    End Function

    ''' <summary>
    ''' Numeric input is true when Val gives a nonzero value. Any other input is true only for
    ''' "TRUE" in any letter case: "1" and "true" are True, while "0" and "yes" are False.
    ''' </summary>
    Public Function CBool2(ByVal s As Object) As Boolean
        'CBoolに改良を加えた
        If IsNumeric(s) Then
            Return CBool(Val(s))
        Else
            Return UCase(CStr(s)) = "TRUE"
        End If
    End Function

    Public Function CCheck2(ByVal b As Boolean) As String
        If b Then Return "1"
        Return "0"
    End Function

    ''' <summary>
    ''' Splits a COLORREF (red in the low byte) into R, G and B fractions from 0 to 1 and evaluates
    ''' the colour expression, which is read back through R1, G1 and B1. Those are scaled by 255 and
    ''' clamped to 0–255. For &amp;H0080FF the inputs are R = 1, G ≈ 0.502 and B = 0.
    ''' </summary>
    Public Function CalcColor(nColor As Long, Optional eq As String = "") As Integer
        'RGB値の変更
        Dim r As Integer, g As Integer, bb As Integer, ra As Integer
        NumSet("R", (nColor And &HFF&) / 255)
        NumSet("G", ((nColor And &HFF00&) \ 256&) / 255)
        NumSet("B", ((nColor And &HFF0000) \ &H10000) / 255)
        If Len(eq) > 0 Then
            Eval(eq)
            ' A given expression is also stored in sLastColorEq and reused by later calls that pass none.
            sLastColorEq = eq
        Else
            Eval(sLastColorEq)
        End If
        r = NumGet("R1") * 255
        g = NumGet("G1") * 255
        bb = NumGet("B1") * 255
        If r < 0 Then r = 0
        If r > 255 Then r = 255
        If g < 0 Then g = 0
        If g > 255 Then g = 255
        If bb < 0 Then bb = 0
        If bb > 255 Then bb = 255
        ra = RGB(r, g, bb)
        Return ra
    End Function

    ''' <summary>
    ''' Returns the signed angle in radians, from -π to π, as Atan2 of X2·Y1 − X1·Y2 over the dot
    ''' product. For (1,0) and (0,1) the result is -π/2. A zero-length second vector returns 0.
    ''' </summary>
    Public Function Angle(X1 As Single, Y1 As Single, X2 As Single, Y2 As Single) As Single
        If X2 * X2 + Y2 * Y2 = 0 Then Exit Function
        Angle = Math.Atan2((X2 * Y1 - X1 * Y2), (X1 * X2 + Y1 * Y2))
    End Function
End Module
