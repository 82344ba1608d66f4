' Combines matrix arguments of sheet formulas, draws highlight rectangles for cell references, and
' finds delimiters in text while treating double-quoted parts separately. Each matrix function
' splits its argument text on commas and evaluates each piece with MVal into a value array plus a
' flag array. It folds the pieces left to right into one running result and formats that result
' with MStr. CellHilight and RangeHilight turn column/row indexes into pixel rectangles through
' Hilight's geometry. That geometry depends on the shared visible-area fields nColLeft, nRowTop,
' nIndexWidth, nCellWidth and nCellHeight, and the rectangles are drawn on graSheet.
Option Explicit On

Imports System.Runtime.InteropServices       'Functionの呼び出しで必要
Imports System.Text                          'StringBuilderクラスを使用する
Imports System.Threading.Tasks               'Action()クラスを使う為
Imports System.Math

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Its value &amp;H80 is also written into result flags by equMElDiv, as a flag value other
    ''' than the 1 used for computed cells.
    ''' </summary>
    Private Const DT_TABSTOP As Integer = &H80 'Drawtextのフォーマット指定子

    '可視領域の先頭セル位置と外形サイズ


    Private Function equMElDiv(tt As String, _
                        nIndexC As Integer, nIndexR As Integer, _
                        nDepth As Integer) As String
        ' Divides the first matrix argument by each later one in turn, cell by cell. A 1x1 operand
        ' on either side acts as a scalar. The running result is kept in a/af, where af(i,j) is
        ' nonzero when cell (i,j) holds a value.
        Dim i As Integer, j As Integer
        Dim m As Integer, n As Integer
        Dim JPos As Integer, g As Integer
        Dim nCnt As Integer
        Dim se As String, errs As String

        Dim a As Double(,)
        Dim b As Double(,)
        Dim af As Byte(,)
        Dim bf As Byte(,)

        nCnt = 0
        JPos = 0
        Do
            ' g is used as the 1-based position of the next separating comma. The piece runs from
            ' JPos up to just before it, and JPos = g then points past it. For "A,B", g = 2 gives
            ' se = "A" and then "B".
            g = InStrComma2(JPos + 1, tt)
            If (g = 0) Then '引数の最終値
                If nCnt = 0 Then
                    ' A call with only one argument, with no comma found, is rejected, so at least
                    ' two operands are required.
                    Return PARAM_LACK
                Else
                    se = tt.Substring(JPos).Trim()
                End If
            Else
                se = tt.Substring(JPos, g - JPos - 1).Trim()
                JPos = g
            End If

            If (nCnt = 0) Then
                ' The first piece seeds the running result; m and n are its row and column upper
                ' bounds.
                errs = MVal(se, nIndexC, nIndexR, nDepth, a, af, False)
                If String.IsNullOrEmpty(errs) = False Then Return errs
                m = UBound(a, 1)
                n = UBound(a, 2)

            Else
                '2つめ以降の要素
                errs = MVal(se, nIndexC, nIndexR, nDepth, b, bf, False)
                If String.IsNullOrEmpty(errs) = False Then Return errs
                Dim k As Integer = UBound(b, 1)
                Dim l As Integer = UBound(b, 2)

                ' When the upper bounds sum to zero, as for a 1x1 result, the scalar r8 is divided
                ' by every flagged cell of b. The result takes b's shape, so 6 / {2,3} gives
                ' {3,2}.
                If m + n = 0 Then
                    If af(0, 0) = 0 Then Return PARAM_INVALID
                    '前回の結果が１ｘ１　で格納した結果が
                    '一つもないなのか、引数が
                    Dim r8 As Double = a(0, 0)
                    m = k
                    n = l
                    a = New Double(m, n) {}
                    af = New Byte(m, n) {}
                    For i = 0 To m
                        For j = 0 To n
                            ' Cells unflagged in b stay at value 0 with flag 0. Any flagged zero
                            ' in b aborts the whole call with DIV_BYZERO.
                            If bf(i, j) <> 0 Then
                                If b(i, j) = 0 Then Return DIV_BYZERO
                                a(i, j) = r8 / b(i, j)
                                af(i, j) = 1
                            End If
                        Next

                    Next

                ElseIf k + l = 0 Then
                    ' A 1x1 divisor divides every cell of a, whatever its flag; a zero scalar
                    ' aborts with DIV_BYZERO.
                    If bf(0, 0) = 0 Then Return PARAM_INVALID
                    Dim r8 As Double = b(0, 0)
                    If r8 = 0 Then Return DIV_BYZERO
                    For i = 0 To m
                        For j = 0 To n
                            a(i, j) /= r8
                        Next
                    Next

                ElseIf (m = k) AndAlso (n = l) Then
                    For i = 0 To m
                        For j = 0 To n
                            ' Both flags are set only when the sum is 2. For 6/3 the cell becomes
                            ' 2. For 6/0, or a cell set on only one side, the flag becomes
                            ' DT_TABSTOP and the value is left as it was.
                            If af(i, j) + bf(i, j) = 2 Then
                                If b(i, j) = 0 Then
                                    af(i, j) = DT_TABSTOP
                                Else
                                    a(i, j) /= b(i, j)
                                End If
                            ElseIf af(i, j) + bf(i, j) > 0 Then
                                af(i, j) = DT_TABSTOP
                            End If
                        Next
                    Next

                Else
                    ' Two non-scalar operands of different shapes are refused.
                    Return PARAM_INVALID
                End If
            End If
            nCnt += 1

        Loop While g > 0

        ' After the last piece, which ends with g = 0, the folded result is formatted.
        Return MStr(a, af)
    End Function

    ''' <summary>
    ''' Uses the same comma splitting and scalar/same-shape case selection as equMElDiv, but hands
    ''' each row's work to Parallel.For over an action of mtxMulClass. The running result lives in
    ''' r.ac1/r.aaf1 rather than in locals.
    ''' </summary>
    Private Function equMElMul(tt As String, _
                        nIndexC As Integer, nIndexR As Integer, _
                        nDepth As Integer) As String
        Dim m As Integer
        Dim JPos As Integer, g As Integer
        Dim nCnt As Integer
        Dim se As String, errs As String

        ' Parallel.For passes its actions only a row index, so operands, the scalar r1 and the
        ' column bound n1 are passed through r's fields. They must be set before each Parallel.For
        ' call.
        Dim r As mtxMulClass = New mtxMulClass 'クロージャで変換したParallel.Forの繰り返し処理を定義する為に必要
        nCnt = 0
        JPos = 0
        Do
            g = InStrComma2(JPos + 1, tt)
            If (g = 0) Then '引数の最終値
                If nCnt = 0 Then
                    Return PARAM_LACK
                Else
                    se = tt.Substring(JPos).Trim()
                End If
            Else
                se = tt.Substring(JPos, g - JPos - 1).Trim()
                JPos = g
            End If

            If (nCnt = 0) Then
                errs = MVal(se, nIndexC, nIndexR, nDepth, r.ac1, r.aaf1, False)
                If String.IsNullOrEmpty(errs) = False Then Return errs
                m = UBound(r.ac1, 1)
                r.n1 = UBound(r.ac1, 2)

            Else
                '2つめ以降の要素
                errs = MVal(se, nIndexC, nIndexR, nDepth, r.ac2, r.aaf2, False)
                If String.IsNullOrEmpty(errs) = False Then Return errs
                Dim k As Integer = UBound(r.ac2, 1)
                Dim l As Integer = UBound(r.ac2, 2)

                ' When the running result is 1x1, its scalar is kept in r.r1. Then r.ac1/r.aaf1
                ' are reallocated to the second operand's shape before act1 runs, so the old value
                ' survives only in r.r1.
                If m + r.n1 = 0 Then
                    If r.aaf1(0, 0) = 0 Then Return PARAM_INVALID
                    '前回の結果が１ｘ１　で格納した結果が
                    '一つもないなのか、引数が
                    r.r1 = r.ac1(0, 0)
                    m = k
                    r.n1 = l
                    r.ac1 = New Double(m, r.n1) {}
                    r.aaf1 = New Byte(m, r.n1) {}

                    ' The upper bound m + 1 is exclusive, so rows 0 through m are visited.
                    ' Parallel.For returns only after every row has run, so the next piece sees a
                    ' finished result.
                    Parallel.For(0, m + 1, AddressOf r.act1)

                ElseIf k + l = 0 Then
                    If r.aaf2(0, 0) = 0 Then Return PARAM_INVALID
                    ' The second operand's single value is placed in r.r1 for act2, while r.ac1
                    ' keeps its shape.
                    r.r1 = r.ac2(0, 0)

                    Parallel.For(0, m + 1, AddressOf r.act2)

                ElseIf (m = k) AndAlso (r.n1 = l) Then

                    Parallel.For(0, m + 1, AddressOf r.act3)

                Else
                    Return PARAM_INVALID
                End If
            End If
            nCnt += 1

        Loop While g > 0

        Return MStr(r.ac1, r.aaf1)
    End Function


    ''' <summary>
    ''' Same parsing, case selection and field handling as equMElMul, with mtxSubClass providing the
    ''' row actions.
    ''' </summary>
    Private Function equMSub(tt As String, _
                        nIndexC As Integer, nIndexR As Integer, _
                        nDepth As Integer) As String
        Dim m As Integer
        Dim JPos As Integer, g As Integer
        Dim nCnt As Integer
        Dim se As String, errs As String

        Dim r As mtxSubClass = New mtxSubClass 'クロージャで変換したParallel.Forの繰り返し処理を定義する為に必要
        nCnt = 0
        JPos = 0
        Do
            g = InStrComma2(JPos + 1, tt)
            If (g = 0) Then '引数の最終値
                If nCnt = 0 Then
                    Return PARAM_LACK
                Else
                    se = tt.Substring(JPos).Trim()
                End If
            Else
                se = tt.Substring(JPos, g - JPos - 1).Trim()
                JPos = g
            End If

            If (nCnt = 0) Then
                errs = MVal(se, nIndexC, nIndexR, nDepth, r.ac1, r.aaf1, False)
                If String.IsNullOrEmpty(errs) = False Then Return errs
                m = UBound(r.ac1, 1)
                r.n1 = UBound(r.ac1, 2)

            Else
                '2つめ以降の要素
                errs = MVal(se, nIndexC, nIndexR, nDepth, r.ac2, r.aaf2, False)
                If String.IsNullOrEmpty(errs) = False Then Return errs
                Dim k As Integer = UBound(r.ac2, 1)
                Dim l As Integer = UBound(r.ac2, 2)

                If m + r.n1 = 0 Then
                    If r.aaf1(0, 0) = 0 Then Return PARAM_INVALID
                    '前回の結果が１ｘ１　で格納した結果が
                    '一つもないなのか、引数が
                    r.r1 = r.ac1(0, 0)
                    m = k
                    r.n1 = l
                    r.ac1 = New Double(m, r.n1) {}
                    r.aaf1 = New Byte(m, r.n1) {}

                    Parallel.For(0, m + 1, AddressOf r.act1)

                ElseIf k + l = 0 Then
                    If r.aaf2(0, 0) = 0 Then Return PARAM_INVALID
                    r.r1 = r.ac2(0, 0)

                    Parallel.For(0, m + 1, AddressOf r.act2)

                ElseIf (m = k) AndAlso (r.n1 = l) Then

                    Parallel.For(0, m + 1, AddressOf r.act3)

                Else
                    Return PARAM_INVALID
                End If
            End If
            nCnt += 1

        Loop While g > 0

        Return MStr(r.ac1, r.aaf1)

    End Function

    ''' <summary>
    ''' Takes exactly one matrix argument and builds r.ac2/r.aaf2 with rows and columns swapped.
    ''' actp then runs once per source row.
    ''' </summary>
    Private Function equMTrp(t As String, _
                        nIndexC As Integer, nIndexR As Integer, _
                        nDepth As Integer) As String
        Dim r As mtxTrpClass = New mtxTrpClass 'クロージャで変換したParallel.Forの繰り返し処理を定義する為に必要
        ' Any comma outside what InStrComma2 skips means more than one argument.
        If InStrComma2(1, t) > 0 Then Return PARAM_TOOMANY
        Dim m As Integer
        Dim errs As String = MVal(t, nIndexC, nIndexR, nDepth, r.ac1, r.aaf1, False)
        If String.IsNullOrEmpty(errs) = False Then Return errs
        m = UBound(r.ac1, 1)
        r.n1 = UBound(r.ac1, 2)
        ' For a source with upper bounds (1, 2), a 2x3 matrix, the target gets upper bounds (2,
        ' 1), a 3x2 matrix.
        r.ac2 = New Double(r.n1, m) {}
        r.aaf2 = New Byte(r.n1, m) {}

        Parallel.For(0, m + 1, AddressOf r.actp)

        Return MStr(r.ac2, r.aaf2)
    End Function


    'インデックス範囲を強調表示する
    Private Sub Hilight(c1 As Integer, r1 As Integer, c2 As Integer, r2 As Integer)
        ' Draws a red dashed rectangle around cells c1..c2, r1..r2. The corners are first ordered
        ' so that c1 ≤ c2 and r1 ≤ r2.
        Dim RectHilt As Integer() = New Integer(3) {}
        If c2 < c1 Then lswap(c1, c2)
        If r2 < r1 Then lswap(r1, r2)
        ' A range lying wholly left of or above the visible area is skipped. A range partly
        ' outside is clipped to nColLeft/nRowTop so the rectangle starts at the visible edge.
        If c1 < nColLeft Then
            If c2 < nColLeft Then Exit Sub 'シートの可視範囲外
            c1 = nColLeft
        End If
        If r1 < nRowTop Then
            If r2 < nRowTop Then Exit Sub 'シートの可視範囲外
            r1 = nRowTop
        End If

        ' Top adds 1 row and bottom adds 2 to the offset, skipping the header row and including
        ' the last row. With nColLeft=5, nRowTop=10, nIndexWidth=40, nCellWidth=64,
        ' nCellHeight=20, cell (6,10) gives left 104, top 20, right 168, bottom 40.
        RectHilt(0) = nIndexWidth + (c1 - nColLeft) * nCellWidth '左
        RectHilt(1) = (r1 - nRowTop + 1) * nCellHeight           '上
        RectHilt(2) = nIndexWidth + (c2 - nColLeft + 1) * nCellWidth  '右
        RectHilt(3) = (r2 - nRowTop + 2) * nCellHeight           '下

        'ペン生成
        Using pen As Pen = New Pen(Color.Red)
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            graSheet.DrawRectangle(pen, System.Drawing.Rectangle.FromLTRB(RectHilt(0), RectHilt(1), RectHilt(2), RectHilt(3)))

        End Using

    End Sub


    'range内のすべてのインデックス範囲の文字列を選択色にする。
    Private Sub RangeHilight()
        ' With nothing in pubRange there is nothing to draw. Otherwise one magenta pen is reused
        ' for every rectangle.
        If pubRange.Count = 0 Then Exit Sub
        Dim rectFld As Integer() = New Integer(3) {}
        Dim c1 As Integer, r1 As Integer, c2 As Integer, r2 As Integer
        Using pen As Pen = New Pen(Color.Magenta)
            For Each s As String In pubRange
                Dim tt As String() = Split(s, "|")
                ' Each entry is split on "|". Fields 1 to 4 hold c1, r1, c2, r2, and field 0 is
                ' not read here. CInt throws if one of them is not numeric.
                c1 = CInt(tt(1)) : r1 = CInt(tt(2))  '左down
                c2 = CInt(tt(3)) : r2 = CInt(tt(4))  '右up
                If c2 < c1 Then lswap(c1, c2)
                If r2 < r1 Then lswap(r1, r2)
                If c1 < nColLeft Then
                    If c2 < nColLeft Then
                        Continue For  'シートの可視範囲外
                    End If
                    c1 = nColLeft
                End If
                If r1 < nRowTop Then
                    If r2 < nRowTop Then
                        Continue For  'シートの可視範囲外
                    End If
                    r1 = nRowTop
                End If

                rectFld(0) = nIndexWidth + (c1 - nColLeft) * nCellWidth '左
                rectFld(1) = (r1 - nRowTop + 1) * nCellHeight           '上
                rectFld(2) = nIndexWidth + (c2 - nColLeft + 1) * nCellWidth  '右
                rectFld(3) = (r2 - nRowTop + 2) * nCellHeight           '下

                graSheet.DrawRectangle(pen, System.Drawing.Rectangle.FromLTRB(rectFld(0), rectFld(1), rectFld(2), rectFld(3)))

            Next

        End Using
    End Sub


    '現在シート内の総てのインデックス範囲の文字列を選択色にする。(単一セル含む)
    Private Sub CellHilight(m As String, nIndexC As Integer, nIndexR As Integer)

        Dim m2 As String
        Dim c1 As Integer, r1 As Integer, i As Integer, k As Integer
        Dim c3 As Integer, r3 As Integer

        ' Scans formula text m for R1C1-style references. Each is resolved relative to
        ' nIndexC/nIndexR with GetRowColIndex and outlined with Hilight, either as a single cell
        ' or as an R..:R.. range.
        i = 0

        While True
            i = InStr(i + 1, m, "R")
            If i = 0 Then Exit While
            ' The "R" must start the text or follow a terminator character. This stops letters
            ' inside a name, such as the R in "ERR", from being read as a reference.
            If i > 1 AndAlso InStr(CHAR_TERM, Mid(m, i - 1, 1)) = 0 Then Continue While
            m2 = Mid(m, i + 1, 1)

            ' Only "R[" or "R" followed by a digit can start a reference.
            If (m2 <> "[") AndAlso (m2 Like "#" = False) Then Continue While
            m2 = Mid(m, i)
            '以降　m2 = R[0]C1　　替わりに　m2 = R1096576C3 等も有り
            k = InStr(m2, "C")   '　k = 4
            ' With no "C" after this R, no reference can be formed and scanning moves on.
            If k = 0 Then Continue While
            ' For "R2C[-1]", C is at 3 and "[" follows, so k becomes 7+1=8 and Left gives
            ' "R2C[-1]". For "R[0]C1+1", k steps past the digits to 7 and Left gives "R[0]C1". An
            ' unclosed "[" makes InStr return 0, so k = 1 and the reference is skipped.
            If Mid(m2, k + 1, 1) = "[" Then
                k = InStr(k + 2, m2, "]") + 1
                If k = 1 Then Continue While
            Else
                k += 1
                While Mid(m2, k, 1) Like "#"
                    k += 1
                End While
            End If
            GetRowColIndex(Strings.Left(m2, k - 1), nIndexC, nIndexR, c1, r1)
            ' Advancing i past the reference stops its inner characters from being scanned again.
            i += (k - 1)

            ' ":R" right after the first reference marks a range. Its second corner is parsed from
            ' the text after the colon.
            If Mid(m2, k, 2) = ":R" Then

                m2 = Mid(m2, k + 1)
                k = InStr(m2, "C")
                ' If the second corner is malformed, neither the range nor its first cell is
                ' drawn.
                If k = 0 Then Continue While

                If Mid(m2, k + 1, 1) = "[" Then
                    k = InStr(k + 2, m2, "]") + 1
                    If k = 1 Then Continue While
                Else
                    k += 1
                    While Mid(m2, k, 1) Like "#"
                        k += 1
                    End While
                End If
                GetRowColIndex(Strings.Left(m2, k - 1), nIndexC, nIndexR, c3, r3)
                Hilight(c1, r1, c3, r3)
                i += (k - 1)
            Else
                Hilight(c1, r1, c1, r1)
            End If

        End While

    End Sub


    '文字列中のキーワードの先頭インデックスを検出する。インデックスは１開始
    Private Function GetInStr(s1 As String, s2 As String, ByRef k As Integer, ByRef j As Integer) As Integer
        ' Returns the 1-based start of the first ordinal match of s2, or 0. A match only counts
        ' when it is not at position 1 and its preceding character is in CHAR_TERM. Only the first
        ' occurrence is tested. On success, k is set just past the keyword and j to
        ' FindClosePar(k, s1). For s1 = "=SUM(A)" and s2 = "SUM", i = 2 and k = 5.
        If String.IsNullOrEmpty(s1) Then Return 0
        Dim i As Integer
        Dim n As Integer = s2.Length
        i = 1 + s1.IndexOf(s2, StringComparison.Ordinal)

        '検出していれば
        If i > 1 Then

            '引数が前後を適切な演算子だったときのみ
            If CHAR_TERM.IndexOf(s1.Substring(i - 2, 1), StringComparison.Ordinal) >= 0 Then

                k = i + n
                j = FindClosePar(k, s1)
                Return i
            End If
        End If
        Return 0
    End Function


    ''' <summary>
    ''' Converts characters outside double quotes to narrow width and copies quoted text unchanged.
    ''' j toggles 0/1 at each quote, and k marks where the pending segment starts, at the quote
    ''' itself. For full-width ａ"ｂ"ｃ, the result is a"ｂ"c.
    ''' </summary>
    Private Function SafeNarrow(s As String) As String
        Dim n As Integer = Len(s)
        If n = 0 Then Return ""
        Dim k As Integer = 0
        Dim i As Integer
        Dim j As Integer
        Dim w As String
        For i = 0 To n - 1
            If s(i) = """"c Then
                j = 1 - j
                If j <> 0 Then
                    w &= StrConv(s.Substring(k, i - k), VbStrConv.Narrow)
                Else
                    w &= s.Substring(k, i - k)
                End If
                k = i
            End If
        Next
        ' After the loop i equals n. The tail from the last quote is narrowed, which includes the
        ' rest of an unclosed quoted part.
        If i > k Then
            Return w & StrConv(s.Substring(k, i - k), VbStrConv.Narrow)
        Else
            Return w
        End If

    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first ";" outside double quotes, or 0 for none or empty
    ''' input. For "a;b";c, the result is 6.
    ''' </summary>
    Private Function FindSemicolonDQ(s As String) As Integer
        If String.IsNullOrEmpty(s) Then Return 0
        Dim j As Integer = 0
        For i As Integer = 0 To s.Length - 1
            If s(i) = ";"c Then
                If j = 0 Then Return i + 1
            ElseIf s(i) = """"c Then
                j = 1 - j
            End If
        Next
        Return 0
    End Function


    'ダブルクォーテーションを考慮してカンマを検出。先頭は１
    Private Function FindCommaDQ(s As String) As Integer
        ' Comma counterpart of FindSemicolonDQ, with the same 0/1 quote toggle and 1-based result.
        If String.IsNullOrEmpty(s) Then Return 0
        Dim j As Integer = 0
        For i As Integer = 0 To s.Length - 1
            If s(i) = ","c Then
                If j = 0 Then Return i + 1
            ElseIf s(i) = """"c Then
                j = 1 - j
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns "" for Nothing or empty input. Otherwise the text is trimmed, and its first and last
    ''' characters are dropped when IsDoubleQuoted accepts it.
    ''' </summary>
    Private Function RemoveDoubleQuote(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        s = s.Trim
        If IsDoubleQuoted(s) Then
            Return s.Substring(1, s.Length - 2)
        Else
            Return s
        End If
    End Function

End Class
