Option Strict On
Option Explicit On

Partial Module modMain

    ''' <summary>
    ''' Cell-text predicates of the worksheet formulas. They look at the text exactly as stored:
    ''' leading blanks are not skipped, so callers that allow blanks trim first. Nothing and ""
    ''' give False.
    ''' </summary>
    ''' <remarks>
    ''' "*" starts every error or marker text a formula can give ("*引数不足*", "*ERR1*", ...).
    ''' </remarks>
    Public Function IsStartWithAsterisk(ByVal s As String) As Boolean
        Return s IsNot Nothing AndAlso s.StartsWith("*", StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' "=" starts a formula cell; the callers take the formula from the second character on.
    ''' </summary>
    Public Function IsStartWithEqual(ByVal s As String) As Boolean
        Return s IsNot Nothing AndAlso s.StartsWith("=", StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' "&lt;" starts a tagged cell text such as "&lt;B&gt;x&lt;/B&gt;" or "&lt;FORMAT ...&gt;".
    ''' </summary>
    Public Function IsStartWithLessThan(ByVal s As String) As Boolean
        Return s IsNot Nothing AndAlso s.StartsWith("<", StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' True when the whole text is one array literal "{...}": the brace at the start closes at
    ''' the last character. Braces inside double quotes are not counted, so "{1}+{2}" is False
    ''' and "{{1,2}}" is True. Callers strip the first and last character.
    ''' </summary>
    Public Function IsBraced(ByVal s As String) As Boolean
        If s Is Nothing OrElse s.Length < 2 Then Return False
        If s(0) <> "{"c OrElse s(s.Length - 1) <> "}"c Then Return False
        Dim depth As Integer = 0
        Dim inQ As Boolean = False
        For i As Integer = 0 To s.Length - 1
            Select Case s(i)
                Case """"c
                    inQ = Not inQ
                Case "{"c
                    If Not inQ Then depth += 1
                Case "}"c
                    If Not inQ Then
                        depth -= 1
                        ' The opening brace closed before the end: two literals side by side.
                        If depth = 0 AndAlso i < s.Length - 1 Then Return False
                    End If
            End Select
        Next
        Return depth = 0
    End Function

    ''' <summary>
    ''' True when the whole text is one double-quoted string: it starts and ends with a quote,
    ''' and any quote between them is doubled (""), so "a" &amp; "b" is False. Callers take the
    ''' text between the outer quotes.
    ''' </summary>
    Public Function IsDoubleQuoted(ByVal s As String) As Boolean
        If s Is Nothing OrElse s.Length < 2 Then Return False
        If s(0) <> """"c OrElse s(s.Length - 1) <> """"c Then Return False
        Dim i As Integer = 1
        Do While i < s.Length - 1
            If s(i) = """"c Then
                If i + 1 < s.Length - 1 AndAlso s(i + 1) = """"c Then
                    i += 2
                    Continue Do
                End If
                Return False
            End If
            i += 1
        Loop
        Return True
    End Function

    ''' <summary>
    ''' True when the whole text is one tag "&lt;name&gt;": it starts with "&lt;" and its first
    ''' "&gt;" is the last character, so "&lt;A&gt;x&lt;B&gt;" is False.
    ''' </summary>
    Public Function IsAngleBracketed(ByVal s As String) As Boolean
        If s Is Nothing OrElse s.Length < 2 Then Return False
        If s(0) <> "<"c Then Return False
        Return s.IndexOf(">"c) = s.Length - 1
    End Function

    ''' <summary>
    ''' One table row of the text markup that RestoreTableSub writes and GetTableData/TableRow
    ''' read back: "&lt;TMID r&gt;" (vertical centring for a row of r line heights), then one
    ''' "&lt;LSTR x+0*w&gt;[text]", "&lt;RSTR x+0*w&gt;[text]" or "&lt;CSTR x+0*w&gt;[text]" per
    ''' column (align 0, 1, 2 of the sheet), then the row break "&lt;BH&gt;" of the same height,
    ''' so every row ends in "]&lt;". x is the anchor in table units (left edge plus margin, right
    ''' edge minus margin, or centre), w the clip width; a cell holding &lt;NOCLIP&gt; gets no
    ''' clip width. Bold, italic and colour wrap the cell text as &lt;B&gt;..&lt;/B&gt;,
    ''' &lt;I&gt;..&lt;/I&gt; and &lt;colour&gt;..&lt;/COL&gt;, which the readers peel off again.
    ''' Only reads its arguments, so rows may be built in parallel.
    ''' </summary>
    Friend Function TableRowMarkup(ByVal xs As XSheet, ByVal row As Integer, ByVal cellText(,) As String, ByVal colWidth() As Single, ByVal nCols As Integer, ByVal cellMargin As Integer, ByVal rowRatio As Single) As String
        Dim sb As New System.Text.StringBuilder(64 * (nCols + 1))
        If rowRatio = 1 Then
            sb.Append("<TMID>")
        Else
            sb.Append("<TMID ").Append(TableNum(rowRatio)).Append(">")
        End If
        Dim x0 As Single = 0
        For col As Integer = 0 To nCols - 1
            Dim w As Single = colWidth(col)
            Dim s As String = cellText(row, col)
            If s Is Nothing Then s = ""
            Dim sClip As String = ""
            If s.IndexOf("<NOCLIP>", StringComparison.OrdinalIgnoreCase) < 0 Then
                Dim wClip As Single = w - 2 * cellMargin
                If wClip > 0 Then sClip = "+0*" & TableNum(wClip)
            End If
            If s.Length > 0 Then
                If xs.CellItalic(row, col) Then s = "<I>" & s & "</I>"
                If xs.CellBold(row, col) Then s = "<B>" & s & "</B>"
                Dim sColor As String = xs.CellColor(row, col)
                If Not String.IsNullOrEmpty(sColor) Then s = "<" & sColor & ">" & s & "</COL>"
            End If
            Select Case xs.CellAlign(row, col)
                Case 1
                    sb.Append("<RSTR ").Append(TableNum(x0 + w - cellMargin))
                Case 2
                    sb.Append("<CSTR ").Append(TableNum(x0 + w / 2))
                Case Else
                    sb.Append("<LSTR ").Append(TableNum(x0 + cellMargin))
            End Select
            sb.Append(sClip).Append(">[").Append(s).Append("]")
            x0 += w
        Next
        If rowRatio = 1 Then
            sb.Append("<BH>")
        Else
            sb.Append("<BH+").Append(TableNum(rowRatio)).Append(">")
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A position for the table tags: up to two decimals with "." as the point whatever the
    ''' culture, as the tag reader evaluates it as an expression.
    ''' </summary>
    Private Function TableNum(ByVal v As Single) As String
        Return Math.Round(v, 2).ToString("0.##", System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Module

Partial Module modSGolay

    ''' <summary>
    ''' Savitzky-Golay coefficients for a polynomial of degree nOrder fitted by least squares over
    ''' a window of 2*(nPoints\2)+1 points (an even nPoints widens the window by one, as
    ''' SGFiltered does). The result is 1-based like the matrix helpers of this module: row d+1
    ''' holds the weights of the d-th derivative at the window centre (d = 0..nOrder, d = 0 is the
    ''' smoothing filter), column nfh+1+k the weight of the sample at offset k = -nfh..nfh. The
    ''' rows are scaled by d!, so SGFiltered gives the derivative itself per sample step.
    ''' </summary>
    Public Function SGCoefficient(ByVal nOrder As Integer, ByVal nPoints As Integer) As Double(,)
        Dim nfh As Integer = nPoints \ 2
        Dim np As Integer = 2 * nfh + 1
        If nOrder < 0 OrElse nOrder >= np Then
            Throw New ArgumentOutOfRangeException("nOrder", "多項式の次数は0以上、処理点数未満にしてください。")
        End If
        Dim nc As Integer = nOrder + 1
        ' Design matrix: A(i, p+1) = k^p with k = i - nfh - 1.
        Dim A(np, nc) As Double
        For i As Integer = 1 To np
            Dim k As Double = i - nfh - 1
            For p As Integer = 1 To nc
                A(i, p) = k ^ (p - 1)
            Next
        Next
        Dim AT(,) As Double = MatTrp(A)
        ' (AᵀA)⁻¹Aᵀ: row p+1 gives the p-th polynomial coefficient as a weighted sum of samples.
        Dim C(,) As Double = MatMul(MatInv(MatMul(AT, A)), AT)
        Dim fact As Double = 1
        For d As Integer = 0 To nOrder
            If d > 0 Then fact *= d
            For j As Integer = 1 To np
                C(d + 1, j) *= fact
            Next
        Next
        Return C
    End Function

End Module
