' Draws simple marker shapes and rewrites tagged text for MfMake. Product and Cross each have two
' forms. One draws with MoveToEx and LineTo on an Integer device-context handle; the other uses
' DrawLine on a Graphics with a Pen. Both forms first order the box corners. The Greek-tag and
' DEF-tag routines take the caller's string ByRef and rewrite it in place. Each rescans from the
' start after every replacement until no match remains. SqrXY and CombineFontStyle are small
' helpers for a length and for font-style flags.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Text

Partial Friend Class MfMake

    '--- Subroutines for drawing multiple lines
    Private Sub Product(hdc As Integer,
                        X1 As Integer,
                        Y1 As Integer,
                        X2 As Integer,
                        Y2 As Integer)

        ' Ordering the corners lets every later step assume X1 <= X2 and Y1 <= Y2.
        If X2 < X1 Then
            LSwap(X1, X2)
        End If
        If Y2 < Y1 Then
            LSwap(Y1, Y2)
        End If

        ' Draws the box's two diagonals as an X. Each diagonal is traced out and back because GDI
        ' LineTo leaves its final point unpainted, so the return stroke paints the other end.
        MoveToEx(hdc, X1, Y1, 0)
        LineTo(hdc, X2, Y2)
        LineTo(hdc, X1, Y1)
        MoveToEx(hdc, X1, Y2, 0)
        LineTo(hdc, X2, Y1)
        LineTo(hdc, X1, Y2)

    End Sub

    ''' <summary>
    ''' Graphics counterpart of the handle-based Product. DrawLine paints both ends, so each
    ''' diagonal is drawn only once.
    ''' </summary>
    Private Sub Product(g As Graphics,
                        gPen As Pen,
                        X1 As Single,
                        Y1 As Single,
                        X2 As Single,
                        Y2 As Single)

        If X2 < X1 Then
            FSwap(X1, X2)
        End If
        If Y2 < Y1 Then
            FSwap(Y1, Y2)
        End If

        g.DrawLine(gPen, X1, Y1, X2, Y2)
        g.DrawLine(gPen, X2, Y1, X1, Y2)

    End Sub

    ''' <summary>
    ''' Draws a plus sign in the box: a vertical line through the horizontal midpoint and a
    ''' horizontal line through the vertical midpoint.
    ''' </summary>
    Private Sub Cross(hdc As Integer,
                      X1 As Integer,
                      Y1 As Integer,
                      X2 As Integer,
                      Y2 As Integer)

        If X2 < X1 Then
            LSwap(X1, X2)
        End If
        If Y2 < Y1 Then
            LSwap(Y1, Y2)
        End If

        ' Int floors the midpoint, so X1 = 3 and X2 = 8 give 5.5 and m = 5.
        Dim m As Integer = Int(0.5 * (X1 + X2))
        Dim n As Integer = Int(0.5 * (Y1 + Y2))
        ' As in Product, each stroke goes out and back so both endpoints get painted.
        MoveToEx(hdc, m, Y1, 0)
        LineTo(hdc, m, Y2)
        LineTo(hdc, m, Y1)
        MoveToEx(hdc, X1, n, 0)
        LineTo(hdc, X2, n)
        LineTo(hdc, X1, n)

    End Sub

    Private Sub Cross(g As Graphics,
                      gPen As Pen,
                      X1 As Single,
                      Y1 As Single,
                      X2 As Single,
                      Y2 As Single)

        If X2 < X1 Then
            FSwap(X1, X2)
        End If
        If Y2 < Y1 Then
            FSwap(Y1, Y2)
        End If

        ' Midpoints stay fractional here: 3 and 8 give 5.5, which can put the lines half a unit
        ' from the handle version.
        Dim m As Single = CSng(0.5 * (X1 + X2))
        Dim n As Single = CSng(0.5 * (Y1 + Y2))
        g.DrawLine(gPen, m, Y1, m, Y2)
        g.DrawLine(gPen, X1, n, X2, n)

    End Sub

    ''' <summary>
    ''' Euclidean length of (X, Y), computed in Double and narrowed to Single; 3 and 4 give 5.
    ''' </summary>
    Private Function SqrXY(X As Single,
                           Y As Single) As Single

        SqrXY = CSng(Math.Sqrt(X * X + Y * Y))

    End Function

    ''' <summary>
    ''' Regular is the empty flag set, so each true argument ORs in one more style and all-false
    ''' returns Regular.
    ''' </summary>
    Private Function CombineFontStyle(bBold As Boolean,
                                      bItalic As Boolean,
                                      bUnderline As Boolean,
                                      bStrikethru As Boolean) As FontStyle

        CombineFontStyle = FontStyle.Regular
        If bBold Then
            CombineFontStyle = CombineFontStyle Or FontStyle.Bold
        End If
        If bItalic Then
            CombineFontStyle = CombineFontStyle Or FontStyle.Italic
        End If
        If bUnderline Then
            CombineFontStyle = CombineFontStyle Or FontStyle.Underline
        End If
        If bStrikethru Then
            CombineFontStyle = CombineFontStyle Or FontStyle.Strikeout
        End If

    End Function

    Private Sub ConvertGreekTag(ByRef s As String,
                                sCompare As String,
                                sReplace As String,
                                Optional bFixCase As Boolean = False,
                                Optional bExact As Boolean = False)

        ' /// Replaces alphabetic Greek tags like <Alpha> with corresponding <Symbol> codes
        Dim sTag As String = "<" & sCompare & ">"
        Dim n As Integer
        Dim sReplacement As String = sReplace
        ' The exact-case pass runs first so tags spelled exactly as sCompare keep sReplace's own
        ' case. The later case-insensitive pass would otherwise catch them too.
        Do
            n = s.IndexOf(sTag, StringComparison.Ordinal)
            If 0 <= n Then
                s = s.Substring(0, n) & "<Symbol>" & sReplacement & "</Font>" & s.Substring(n + sTag.Length)
            Else
                Exit Do
            End If
        Loop

        ' Catches the remaining case variants. Unless bFixCase is set, they get the upper-cased
        ' replacement: with sCompare "alpha" and sReplace "a", "<alpha>" becomes
        ' "<Symbol>a</Font>" and "<ALPHA>" becomes "<Symbol>A</Font>". bExact skips this pass and
        ' leaves other spellings untouched.
        If Not bExact Then
            If Not bFixCase Then
                sReplacement = sReplace.ToUpper()
            End If
            Do
                n = s.IndexOf(sTag, StringComparison.OrdinalIgnoreCase)
                If 0 <= n Then
                    s = s.Substring(0, n) & "<Symbol>" & sReplacement & "</Font>" & s.Substring(n + sTag.Length)
                Else
                    Exit Do
                End If
            Loop
        End If

    End Sub

    Private Sub ConvertUnicodeGreekTag(ByRef s As String,
                                       sTag As String,
                                       iReplace As Integer,
                                       Optional bSkip As Boolean = False)

        ' /// Replaces alphabetic Greek tags like <u.Alpha> with corresponding Greek characters
        Dim n As Integer
        Dim sTagU As String = "<u." & sTag & ">"
        ' /// First encode exact-case matches
        Dim sReplacement As String = ChrW(iReplace + 32)
        ' Exact-case tags get code point iReplace + 32, so iReplace 913 yields character 945.
        ' bSkip turns this pass off so every spelling gets iReplace itself.
        If Not bSkip Then
            Do
                n = s.IndexOf(sTagU, StringComparison.Ordinal)
                If n >= 0 Then
                    s = s.Substring(0, n) & sReplacement & s.Substring(n + sTagU.Length)
                Else
                    Exit Do
                End If
            Loop
        End If

        ' Any remaining case variant of the tag gets ChrW(iReplace) with no offset.
        sReplacement = ChrW(iReplace)
        Do
            n = s.IndexOf(sTagU, StringComparison.OrdinalIgnoreCase)
            If n >= 0 Then
                s = s.Substring(0, n) & sReplacement & s.Substring(n + sTagU.Length)
            Else
                Exit Do
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Each &lt;DEF name default&gt; tag is cut out of s, then every &lt;name&gt; anywhere in s,
    ''' before or after the tag, is replaced case-insensitively with default. For example, "x
    ''' &lt;DEF n 5&gt; y=&lt;n&gt;" becomes "x  y=5". The outer loop handles one DEF tag per pass.
    ''' </summary>
    Private Sub DecodeDefTag(ByRef s As String)

        ' /// Replaces <DEF name default> tags
        ' /// assumes s is a single line; user supplies defaults for names if s has none
        Dim n As Integer
        Const sBegin As String = "<DEF "
        ' /// Loop until all tags are replaced
        Do While s.IndexOf(sBegin, StringComparison.OrdinalIgnoreCase) >= 0

            n = s.IndexOf(sBegin, StringComparison.OrdinalIgnoreCase)
            If n >= 0 Then

                ' /// Find where this tag actually ends
                Dim sb As New StringBuilder()
                ' k counts nested '<', so a tag inside the default, as in "<DEF a <b>>", does not
                ' end the scan. The '>' that brings k to -1 is the DEF tag's own close, and
                ' everything before it goes to sb.
                Dim k As Integer = 0
                Dim i As Integer
                Dim ch As Char = vbNullChar
                For i = n + sBegin.Length To s.Length - 1
                    ch = s(i)
                    If ch = "<"c Then
                        k += 1
                    ElseIf ch = ">"c Then
                        k -= 1
                        ' If no such '>' exists, the loop finishes with i = s.Length, and the
                        ' Math.Min clamp below drops everything from "<DEF " to the end of s.
                        If k = -1 Then Exit For
                    End If
                    sb.Append(ch)
                Next i
                ' /// At this point Chr(ch) = Chr(62) in the last Char position
                ' /// Note: i is the index of the last angle-bracket char ">"
                s = s.Substring(0, n) & s.Substring(Math.Min(i + 1, s.Length))
                ' /// dig out the replacement text

                Dim sText As String = sb.ToString
                If Not String.IsNullOrEmpty(sText) Then
                    ' The inner text splits at its first space into name and default. Empty text
                    ' or text with no space only removes the tag. The default keeps any later
                    ' spaces, so "n a b" replaces <n> with "a b".
                    n = sText.IndexOf(" ", StringComparison.Ordinal)
                    If 0 <= n Then
                        Dim sTag As String = "<" & sText.Substring(0, n) & ">"
                        Dim sDef As String = sText.Substring(n + 1)
                        Do
                            n = s.IndexOf(sTag, StringComparison.OrdinalIgnoreCase)
                            If 0 <= n Then
                                s = s.Substring(0, n) & sDef & s.Substring(n + sTag.Length)
                            Else
                                Exit Do
                            End If
                        Loop
                    End If
                End If
            End If
        Loop

    End Sub

End Class
