''' <summary>
''' Splits one markup-encoded table row, held in Row, into cell texts and per-cell formatting. Cells
''' counts the cell tags in Row and passes that count to PrepareCells. PrepareCells fills parallel
''' arrays for text, alignment, bold, italic, color and clipping, indexed by column. The indexed
''' properties only read those arrays, so they are valid only after PrepareCells or Cells has run.
''' Cell values set by hand are lost on the next parse.
''' </summary>
Public Class TableRow
    Public Row As String
    Private s_Cell() As String
    Private s_Align() As Integer
    Private s_Bold() As Boolean
    Private s_Italic() As Boolean
    Private s_Color() As Integer
    Private s_DoClip() As Boolean
    Default Public ReadOnly Property HasContent(ByVal iCol As Integer) As Boolean
        Get
            ' A column the parser never filled holds Nothing, which VB string comparison treats as
            ' equal to "", so it also reports no content.
            Return (s_Cell(iCol) <> "")
        End Get
    End Property

    Public Property Cell(ByVal iCol As Integer) As String
        Get
            Return (s_Cell(iCol))
        End Get
        Set(ByVal Value As String)
            s_Cell(iCol) = Value
        End Set
    End Property

    ''' <summary>
    ''' Parses Row into as many columns as it has cell tags (LSTR, CSTR or RSTR, counted as
    ''' GetTableData counts them) and returns a copy of the cell texts; Align, Bold, Italic,
    ''' Color and DoClip are valid afterwards.
    ''' </summary>
    Public Function Cells() As String()
        Dim n As Integer = 0
        Dim p As Integer = 0
        If Row IsNot Nothing Then
            Do
                ' Every "<LSTR ", "<CSTR " or "<RSTR " anywhere in Row is counted, and the search
                ' resumes just past each match.
                p = Row.IndexOf("STR ", p, StringComparison.Ordinal)
                If p < 0 Then Exit Do
                If p >= 2 Then
                    Dim t As String = Row.Substring(p - 2, 2)
                    If t = "<L" OrElse t = "<C" OrElse t = "<R" Then n += 1
                End If
                p += 4
            Loop
        End If
        PrepareCells(n)
        ' The returned array is a copy, so edits to it do not change the stored cells.
        Return CType(s_Cell.Clone(), String())
    End Function
    Public ReadOnly Property Align(ByVal iCol As Integer) As Integer
        Get
            Return (s_Align(iCol))
        End Get
    End Property

    Public ReadOnly Property Bold(ByVal iCol As Integer) As Boolean
        Get
            Return (s_Bold(iCol))
        End Get
    End Property
    Public ReadOnly Property Italic(ByVal iCol As Integer) As Boolean
        Get
            Return (s_Italic(iCol))
        End Get
    End Property
    Public ReadOnly Property Color(ByVal iCol As Integer) As Integer
        Get
            Return (s_Color(iCol))
        End Get
    End Property
    Public ReadOnly Property DoClip(ByVal iCol As Integer) As Boolean
        Get
            Return (s_DoClip(iCol))
        End Get
    End Property
    Public Sub PrepareCells(ByVal nMaxColumn As Integer)
        Dim S As String
        Dim i As Integer
        Dim J As String
        Dim k As Integer
        Dim m As Integer
        Dim C As String
        Dim iCol As Integer

        ' Each call reallocates all six arrays and discards earlier results. Columns left unparsed
        ' keep their defaults: Nothing text, alignment 0, and no bold, italic, color or clipping.
        ReDim s_Cell(nMaxColumn - 1)
        ReDim s_Align(nMaxColumn - 1)
        ReDim s_Bold(nMaxColumn - 1)
        ReDim s_Italic(nMaxColumn - 1)
        ReDim s_Color(nMaxColumn - 1)
        ReDim s_DoClip(nMaxColumn - 1)
        S = Row
        ' A leading TMID tag, bare or with attributes, is dropped before the cell tags are read.
        If S.StartsWith("<TMID>", StringComparison.Ordinal) Then
            S = S.Substring(6)
        ElseIf S.StartsWith("<TMID ", StringComparison.Ordinal) Then
            i = S.IndexOf(">", StringComparison.Ordinal) + 1
            S = S.Substring(i)
        End If
        Do While iCol < nMaxColumn
            If S.StartsWith("<LSTR ", StringComparison.Ordinal) Then
                k = S.IndexOf(">", StringComparison.Ordinal) + 1
                S = S.Substring(k)
                ' After the cell tag itself is skipped, InStrLCRText gives k, the position where
                ' the remainder continues. J takes the text after the first character up to, but
                ' not including, the character just before position k, and S resumes at k. If no
                ' position is found, J loses its first and last characters and S empties, which
                ' ends the row.
                k = InStrLCRText(S)
                If k > 0 Then
                    J = S.Substring(1, k - 3)
                    S = S.Substring(k - 1)
                Else
                    J = S.Substring(1, S.Length - 2)
                    S = ""
                End If
                ' Left-aligned cells strip one leading TCUR tag, while right-aligned cells below
                ' cut everything from the last TCUR tag onward.
                If J.StartsWith("<TCUR ", StringComparison.Ordinal) Then
                    k = J.IndexOf(">", StringComparison.Ordinal) + 1
                    J = J.Substring(k)
                End If
                s_Align(iCol) = 1
            ElseIf S.StartsWith("<RSTR ", StringComparison.Ordinal) Then
                k = S.IndexOf(">", StringComparison.Ordinal) + 1
                S = S.Substring(k)
                k = InStrLCRText(S)
                If k > 0 Then
                    J = S.Substring(1, k - 3)
                    S = S.Substring(k - 1)
                Else
                    J = S.Substring(1, S.Length - 2)
                    S = ""
                End If
                k = J.LastIndexOf("<TCUR ") + 1
                If k > 0 Then
                    J = J.Substring(0, k - 1)
                End If
                s_Align(iCol) = 2
            ElseIf S.StartsWith("<CSTR ", StringComparison.Ordinal) Then
                k = S.IndexOf(">", StringComparison.Ordinal) + 1
                S = S.Substring(k)
                k = InStrLCRText(S)
                If k > 0 Then
                    J = S.Substring(1, k - 3)
                    S = S.Substring(k - 1)
                Else
                    J = S.Substring(1, S.Length - 2)
                    S = ""
                End If
                s_Align(iCol) = 0
            Else
                ' Any other text ends parsing and leaves the remaining columns at their defaults.
                Exit Do
            End If

            If Not String.IsNullOrEmpty(J) Then
                Dim Changed As Boolean
                s_Bold(iCol) = False
                s_Italic(iCol) = False
                s_Color(iCol) = 0
                ' Peels wrapping layers in any order until none applies, so "<B><I>x</I></B>"
                ' gives "x" with both flags set. For "<B>x</B>" the length is 8, so Substring(3,
                ' 1) keeps "x".
                Do
                    Changed = False
                    If IsStartWithLessThan(J) Then
                        If J.StartsWith("<B>", StringComparison.Ordinal) Then
                            If J.EndsWith("</B>", StringComparison.Ordinal) Then
                                s_Bold(iCol) = True
                                J = J.Substring(3, J.Length - 7)
                                Changed = True
                            End If
                        End If
                        If J.StartsWith("<I>", StringComparison.Ordinal) Then
                            If J.EndsWith("</I>", StringComparison.Ordinal) Then
                                s_Italic(iCol) = True
                                J = J.Substring(3, J.Length - 7)
                                Changed = True
                            End If
                        End If
                        ' The color name is the text inside the first tag. For "<RED>5</COL>", m
                        ' is 5, ColorByName receives "RED", and Substring(5, 12 - 6 - 5) keeps
                        ' "5".
                        If J.EndsWith("</COL>", StringComparison.Ordinal) Then
                            m = J.IndexOf(">", StringComparison.Ordinal) + 1
                            If m > 0 Then
                                s_Color(iCol) = ColorByName(J.Substring(1, m - 2))
                                J = J.Substring(m, J.Length - 6 - m)
                                Changed = True
                            End If
                        End If
                    End If
                Loop While Changed
                ' A cell is clipped unless a noclip marker appears, in either spelling and any
                ' case, and the first occurrence of each is removed. Cells that were empty before
                ' style parsing never reach here and keep DoClip False.
                s_DoClip(iCol) = True
                If Not String.IsNullOrEmpty(J) Then
                    C = "<noclip>"
                    m = J.IndexOf(C, StringComparison.OrdinalIgnoreCase)
                    If m >= 0 Then
                        s_DoClip(iCol) = False
                        J = J.Remove(m, C.Length)
                    End If
                    C = ".lTn.noclip.gTn."
                    m = J.IndexOf(C, StringComparison.OrdinalIgnoreCase)
                    If m >= 0 Then
                        s_DoClip(iCol) = False
                        J = J.Remove(m, C.Length)
                    End If
                    ' Everything from the first "<EQU " tag onward is dropped from the cell text.
                    m = J.IndexOf("<EQU ", StringComparison.Ordinal) + 1
                    If m > 0 Then
                        J = J.Substring(0, m - 1)
                    End If
                    ' When the pubTableFormatSingle flag is set, numeric text is normalised
                    ' through Single, so "1.50" becomes "1.5".
                    If pubTableFormatSingle Then
                        If IsNumeric(J) Then
                            J = CStr(CSng(J))
                        End If
                    End If
                End If
                s_Cell(iCol) = J
            End If
            iCol += 1
        Loop
    End Sub
End Class
