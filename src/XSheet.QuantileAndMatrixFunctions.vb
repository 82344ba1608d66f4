' Evaluates a set of spreadsheet functions: statistics over ranges or matrix expressions, and
' matrix algebra. Each function receives its argument text, the calling cell's column and row
' (nIndexC, nIndexR) and nDepth, which it passes to CellEval and MVal. Each returns its result as
' a string. Arguments are split at commas with FindComma or InStrComma2. "R*C*:R*C*" ranges are
' read cell by cell from the dt grid through CellEval. Matrix expressions go through MVal, which
' fills a value array and a per-element presence mask. Matrix results are rendered with MStrFull,
' and any evaluation result starting with an asterisk is returned to the caller unchanged.
Option Strict Off
Option Explicit On

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl
    '===================================================================================
    ' XSheet [Calculation]
    '-----------------------------------------------------------------------------------

    Private Function equIsEmpty(tt As String, nIndexC As Integer, nIndexR As Integer, nDepth As Integer) As String
        Dim f As String, cl As Integer, rw As Integer

        ' Accepts only a single-cell reference. A raw-empty cell gives "1". A cell with content
        ' gives "0" once evaluated, even when that evaluation yields empty text, unless it yields
        ' an asterisk-prefixed string, which is returned.
        If 0 <> FindComma(tt) Then
            Return PARAM_TOOMANY
        ElseIf tt Like "R*C*:R*C*" Then
            Return PARAM_INVALID
        ElseIf tt Like "R*C*" Then
            ' GetRowColIndex returns True when the reference cannot be resolved. The two outputs
            ' are used as dt's first and second index in that order.
            If GetRowColIndex(tt, nIndexC, nIndexR, rw, cl) Then
                Return PARAM_INVALID
            ElseIf String.IsNullOrEmpty(dt(rw, cl)) Then
                Return "1"
            Else
                f = CellEval("=" & tt, nIndexC, nIndexR, nDepth)
                If IsStartWithAsterisk(f) Then
                    Return f
                Else
                    Return "0"
                End If
            End If
        Else
            Return PARAM_INVALID
        End If
    End Function

    ''' <summary>
    ''' Arguments are a range or matrix, a selector ps, and an optional third value. The third value
    ''' reaches GetQuartile as rc after subtracting one, so omitting it is the same as passing 3. ps
    ''' picks the result: -1 minimum, 0 sMin, 1 q1, 2 median, 3 q3, 4 sMax, 5 maximum, and 6 gives
    ''' all seven as one column.
    ''' </summary>
    Private Function equQuartile(tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, nDepth As Integer) As String
        Dim f As Integer, ft As Integer
        Dim u As Integer, v As Integer, w As Integer, t As Integer

        Dim qa() As Single, n As Integer
        Dim q1 As Single, med As Single, q3 As Single, sMin As Single, sMax As Single
        Dim vMin As Single, vMax As Single
        Dim rc As Integer
        Dim wk As String, ps As Integer, st As String
        Dim vn(,) As Double, bl(,) As Byte
        Dim b As Integer

        ' FindComma gives the 1-based position of a comma, or 0 when none is found. Substring(f)
        ' is the text after the comma and Substring(0, f - 1) the text before it.
        f = FindComma(tt)
        If 0 = f Then
            Return PARAM_LACK
        End If
        wk = tt.Substring(f).Trim
        tt = tt.Substring(0, f - 1).Trim

        rc = 2
        f = FindComma(wk)
        If 0 < f Then
            st = wk.Substring(f).Trim
            If 0 <> FindComma(st) Then
                Return PARAM_TOOMANY
            End If
            ' A trailing empty third argument keeps the default rc of 2.
            If Not String.IsNullOrEmpty(st) Then
                st = CellEval("=" + st, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(st) Then
                    Return PARAM_INVALID
                End If
                rc = Val(st) - 1
            End If
            wk = wk.Substring(0, f - 1)
        End If
        st = CellEval("=" + wk, nIndexC, nIndexR, nDepth)
        ' An empty selector counts as missing. Asterisk-prefixed evaluation results are passed
        ' back unchanged.
        If String.IsNullOrEmpty(st) Then
            Return PARAM_LACK
        ElseIf st.Chars(0) = "*"c Then
            Return st
        End If
        ps = CInt2(st)

        wk = tt
        If wk Like "R*C*:R*C*" Then
            b = wk.IndexOf(":", StringComparison.Ordinal) + 1
            If GetRowColIndex(wk.Substring(0, b - 1).Trim, nIndexC, nIndexR, v, u) OrElse
                 GetRowColIndex(wk.Substring(b).Trim, nIndexC, nIndexR, w, t) Then
                Return PARAM_INVALID
            End If
            ' Each product is zero or negative only when the caller's index lies between the two
            ' ends, inclusive. For example, columns 2..5 seen from column 3 give (2-3)*(5-3) = -2.
            ' When this holds for both columns and rows, the calling cell is inside the range.
            If (v - nIndexC) * (w - nIndexC) <= 0 AndAlso (u - nIndexR) * (t - nIndexR) <= 0 Then
                Return PARAM_SELFREF
            End If
            ' Orders the corners so the loops run from the smaller to the larger index, however
            ' the range was written.
            If t < u Then LSwap(u, t)
            If w < v Then LSwap(v, w)
            For f = u To t
                For ft = v To w
                    If Not String.IsNullOrEmpty(dt(ft, f)) Then
                        st = CellEval(dt(ft, f), ft, f, nDepth)
                        If Not String.IsNullOrEmpty(st) Then
                            If st.Chars(0) = "*"c Then
                                Return st
                            End If
                            ' qa grows in blocks: at n = 0, 100, 200, and so on, it is resized to
                            ' n + 99 as its upper bound, which gives room for 100 more values.
                            If n Mod 100 = 0 Then
                                ReDim Preserve qa(n + 99)
                            End If
                            ' The evaluated text converts to Single implicitly under Option Strict
                            ' Off. Cells that are empty or evaluate to empty are skipped, so they
                            ' never count toward n.
                            qa(n) = st
                            n += 1
                        End If
                    End If
                Next ft
            Next f
        ElseIf wk Like "M*(*)" OrElse IsBraced(wk) Then
            ' MVal fills vn with values and bl with a nonzero flag wherever an element holds a
            ' value. Any non-empty return is passed back.
            st = MVal(wk, nIndexC, nIndexR, nDepth, vn, bl, False)
            If Not String.IsNullOrEmpty(st) Then
                Return st
            End If
            u = UBound(vn, 1)
            v = UBound(vn, 2)
            For f = 0 To u
                For ft = 0 To v
                    If bl(f, ft) Then
                        If n Mod 100 = 0 Then
                            ReDim Preserve qa(n + 99)
                        End If
                        qa(n) = vn(f, ft)
                        n += 1
                    End If
                Next ft
            Next f
        End If
        ' Also reached when the first argument is neither a range nor a matrix expression, because
        ' n then stays 0.
        If n < 2 Then
            Return PARAM_INVALID
        End If

        ' GetQuartile sets med, q1, q3, sMin and sMax from the first n entries using rc. sMin and
        ' sMax are then clamped into the actual data range [vMin, vMax] found by the scan below.
        Call GetQuartile(qa, n, med, q1, q3, sMin, sMax, rc)
        vMin = qa(0)
        vMax = qa(0)
        For f = 0 To n - 1
            If qa(f) < vMin Then vMin = qa(f)
            If qa(f) > vMax Then vMax = qa(f)
        Next f
        If sMin < vMin Then sMin = vMin
        If sMax > vMax Then sMax = vMax
        Select Case ps
            Case -1
                Return CStr(vMin)
            Case 0
                Return CStr(sMin)
            Case 1
                Return CStr(q1)
            Case 2
                Return CStr(med)
            Case 3
                Return CStr(q3)
            Case 4
                Return CStr(sMax)
            Case 5
                Return CStr(vMax)
            Case 6
                ' Seven rows in one column, in the same order as ps from -1 to 5.
                Dim q(6, 0) As Double
                q(0, 0) = vMin
                q(1, 0) = sMin
                q(2, 0) = q1
                q(3, 0) = med
                q(4, 0) = q3
                q(5, 0) = sMax
                q(6, 0) = vMax
                Return MStrFull(q)
            Case Else
                Return PARAM_INVALID
        End Select
    End Function

    ''' <summary>
    ''' Arguments are a range or matrix, a percentile ps from 0 to 100 (empty means 0), and an
    ''' optional rc. A nonzero rc interpolates linearly between neighbouring sorted values; zero or
    ''' omitted returns the nearer one.
    ''' </summary>
    Private Function equPercentile(tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, nDepth As Integer) As String
        Dim f As Integer, ft As Integer
        Dim u As Integer, v As Integer, w As Integer, t As Integer

        Dim y As Double, qa() As Double, n As Integer
        Dim rc As Integer
        Dim wk As String
        Dim ps As Integer, st As String
        Dim vn(,) As Double, bl(,) As Byte
        Dim b As Integer

        f = FindComma(tt)
        If 0 = f Then
            Return PARAM_LACK
        End If
        wk = tt.Substring(f).Trim
        tt = tt.Substring(0, f - 1).Trim

        f = FindComma(wk)
        If 0 < f Then
            st = wk.Substring(f).Trim
            If 0 <> FindComma(st) Then
                Return PARAM_TOOMANY
            End If
            If Not String.IsNullOrEmpty(st) Then
                st = CellEval("=" + st, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(st) Then
                    Return PARAM_INVALID
                End If
                rc = CInt(Val(st))
            End If
            wk = wk.Substring(0, f - 1).Trim
        End If
        st = CellEval("=" + wk, nIndexC, nIndexR, nDepth)
        If IsStartWithAsterisk(st) Then
            Return st
        End If
        If Not String.IsNullOrEmpty(st) Then
            ps = CInt2(st)
        End If
        ' Checked after evaluation, so a selector that evaluates to empty still yields the 0th
        ' percentile.
        If ps < 0 OrElse 100 < ps Then
            Return PARAM_INVALID
        End If

        wk = tt
        If wk Like "R*C*:R*C*" Then
            b = wk.IndexOf(":", StringComparison.Ordinal) + 1
            If GetRowColIndex(wk.Substring(0, b - 1).Trim, nIndexC, nIndexR, v, u) OrElse
                 GetRowColIndex(wk.Substring(b).Trim, nIndexC, nIndexR, w, t) Then
                Return PARAM_INVALID
            End If
            If (v - nIndexC) * (w - nIndexC) <= 0 AndAlso (u - nIndexR) * (t - nIndexR) <= 0 Then
                Return PARAM_SELFREF
            End If
            If t < u Then LSwap(u, t)
            If w < v Then LSwap(v, w)
            For f = u To t
                For ft = v To w
                    If Not String.IsNullOrEmpty(dt(ft, f)) Then
                        st = CellEval(dt(ft, f), ft, f, nDepth)
                        If Not String.IsNullOrEmpty(st) Then
                            If st.Chars(0) = "*"c Then
                                Return st
                            End If
                            If n Mod 100 = 0 Then
                                ReDim Preserve qa(n + 99)
                            End If
                            qa(n) = st
                            n += 1
                        End If
                    End If
                Next ft
            Next f
        ElseIf wk Like "M*(*)" OrElse IsBraced(wk) Then
            st = MVal(wk, nIndexC, nIndexR, nDepth, vn, bl, False)
            If Not String.IsNullOrEmpty(st) Then
                Return st
            End If
            u = UBound(vn, 1)
            v = UBound(vn, 2)
            For f = 0 To u
                For ft = 0 To v
                    If bl(f, ft) Then
                        If n Mod 100 = 0 Then
                            ReDim Preserve qa(n + 99)
                        End If
                        qa(n) = vn(f, ft)
                        n += 1
                    End If
                Next ft
            Next f
        End If
        If n < 2 Then
            Return PARAM_INVALID
        End If

        ' The rank arithmetic below reads qa after QSort as being in ascending order over its
        ' first n entries.
        Call QSort(qa, n)
        ' For n = 5 and ps = 30: y = 1.2 and f = 1. With rc set, the result is qa(1)*0.8 +
        ' qa(2)*0.2. Without it, y - f = 0.2 is below 0.5, so qa(1) is returned.
        y = 0.01 * (n - 1) * ps
        f = CInt2(Int(y))
        ' The f < n - 1 guard keeps qa(f + 1) in bounds. For ps = 100, y = f = n - 1, so control
        ' falls to the Else branch, where y - f is 0 and qa(n - 1) is returned.
        If rc AndAlso f < n - 1 Then
            Return CStr(qa(f) * (f + 1 - y) + qa(f + 1) * (y - f))
        Else
            If y - f >= 0.5 Then
                Return CStr(qa(f + 1))
            Else
                Return CStr(qa(f))
            End If
        End If
    End Function

    ''' <summary>
    ''' Each comma-separated argument (range, matrix or single expression) is centred on the mean of
    ''' its own non-empty values. Deviations at the same position are multiplied across arguments,
    ''' and those products are summed. Example: ranges holding 1,2,3 and 2,4,9 have means 2 and 5
    ''' and deviations -1,0,1 and -3,-1,4. The products are 3,0,4, so the result is 7.
    ''' </summary>
    Private Function equSumProdDev(tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, nDepth As Integer) As String
        Dim f As Integer, ft As Integer
        Dim u As Integer, v As Integer, t As Integer
        Dim y As String, cp As Integer
        Dim b As Integer, b1 As Integer, b2 As Integer, b3 As Integer
        Dim cn As Integer
        Dim sum As Double
        Dim wr As String
        Dim comi As Integer
        Dim x(,) As Double, xx(,) As Double
        Dim db(,) As Integer
        Dim vn(,) As Double
        Dim bl(,) As Byte
        Dim aa As Integer
        Dim ss As Double, stmp As Double
        Dim ssn As Integer

        ' comi counts arguments seen so far. db counts, per position, how many of them had a value
        ' there, and x holds the running product of deviations. xx holds the current argument's
        ' raw values.
        comi = 0
        Do
            cp = FindComma(tt)
            If 0 <> cp Then
                wr = tt.Substring(0, cp - 1).Trim
                tt = tt.Substring(cp).Trim
            Else
                wr = tt
            End If
            comi += 1

            If wr Like "R*C*:R*C*" Then
                cn = wr.IndexOf(":", StringComparison.Ordinal) + 1
                If GetRowColIndex(wr.Substring(0, cn - 1).Trim, nIndexC, nIndexR, u, f) OrElse
                     GetRowColIndex(wr.Substring(cn).Trim, nIndexC, nIndexR, v, t) Then
                    Return PARAM_INVALID
                End If
                If (u - nIndexC) * (v - nIndexC) <= 0 AndAlso (f - nIndexR) * (t - nIndexR) <= 0 Then
                    Return PARAM_SELFREF
                End If
                If t < f Then LSwap(f, t)
                If v < u Then LSwap(u, v)
                ' The first argument fixes the shape: b is the row span and b1 the column span,
                ' and the arrays are indexed (column offset, row offset). Every later argument
                ' must have the same spans.
                If comi = 1 Then
                    b = t - f
                    b1 = v - u
                    ReDim x(b1, b)
                    ReDim db(b1, b)
                    ReDim xx(b1, b)
                Else
                    If t - f <> b OrElse v - u <> b1 Then
                        Return PARAM_INVALID
                    End If
                End If

                ss = 0
                ssn = 0
                For ft = f To t
                    b3 = ft - f
                    For aa = u To v
                        b2 = aa - u
                        If Not String.IsNullOrEmpty(dt(aa, ft)) Then
                            y = CellEval(dt(aa, ft), aa, ft, nDepth)
                            If Not String.IsNullOrEmpty(y) Then
                                If y.Chars(0) = "*"c Then
                                    Return y
                                End If
                                stmp = CDbl(y)
                                ss += stmp
                                ssn += 1
                                xx(b2, b3) = stmp
                                db(b2, b3) += 1
                            End If
                        End If
                    Next aa
                Next ft
                ' An empty argument still counts in comi. Any position filled by other arguments
                ' therefore ends below comi and yields PARAM_LACK after the loop.
                If ssn = 0 Then
                    Continue Do
                End If
                ss /= ssn
                ' db already includes the current argument. A count of 1 starts the product with
                ' this deviation, and a higher count multiplies into the existing product.
                For ft = 0 To b
                    For aa = 0 To b1
                        If db(aa, ft) = 1 Then
                            x(aa, ft) = xx(aa, ft) - ss
                        ElseIf db(aa, ft) > 1 Then
                            x(aa, ft) *= xx(aa, ft) - ss
                        End If
                    Next aa
                Next ft

            ElseIf wr Like "M*(*)" OrElse IsBraced(wr) Then
                y = MVal(wr, nIndexC, nIndexR, nDepth, vn, bl, False)
                If Not String.IsNullOrEmpty(y) Then
                    Return y
                End If

                ' The matrix's first dimension is compared with the row span b and its second with
                ' b1. Values are stored transposed into xx(column, row) so they line up with range
                ' arguments.
                f = UBound(vn, 1)
                u = UBound(vn, 2)
                If comi = 1 Then
                    b = f
                    b1 = u
                    ReDim x(b1, b)
                    ReDim db(b1, b)
                    ReDim xx(b1, b)
                Else
                    If f <> b Or u <> b1 Then
                        Return PARAM_INVALID
                    End If
                End If

                ss = 0
                ssn = 0
                For b3 = 0 To f
                    For b2 = 0 To u
                        If bl(b3, b2) Then
                            ss += vn(b3, b2)
                            ssn += 1
                            xx(b2, b3) = vn(b3, b2)
                            db(b2, b3) += 1
                        End If
                    Next b2
                Next b3
                If ssn = 0 Then
                    Continue Do
                End If
                ss /= ssn
                For ft = 0 To b
                    For aa = 0 To b1
                        If db(aa, ft) = 1 Then
                            x(aa, ft) = xx(aa, ft) - ss
                        ElseIf db(aa, ft) > 1 Then
                            x(aa, ft) *= xx(aa, ft) - ss
                        End If
                    Next aa
                Next ft
                Continue Do

            Else
                ' A single value's deviation from its own mean is zero, so x(0,0) becomes 0 while
                ' db(0,0) still records the argument.
                y = CellEval("=" & wr, nIndexC, nIndexR, nDepth)
                If Not String.IsNullOrEmpty(y) Then
                    If y.Chars(0) = "*"c Then
                        Return y
                    End If
                    If comi = 1 Then
                        b = 0
                        b1 = 0
                        ReDim x(0, 0)
                        ReDim db(0, 0)
                        x(0, 0) = 0
                        db(0, 0) = 1
                    Else
                        x(0, 0) = 0
                        db(0, 0) += 1
                    End If
                    Continue Do
                ElseIf comi = 1 Then
                    b = 0
                    b1 = 0
                    ReDim x(0, 0)
                    ReDim db(0, 0)
                    ReDim xx(0, 0)
                End If
            End If

        Loop While cp <> 0
        ' Only positions filled by every argument add to the sum. A position filled by some but
        ' not all returns PARAM_LACK, and positions filled by none are ignored.
        For ft = 0 To b1
            For aa = 0 To b
                If db(ft, aa) = comi Then
                    sum += x(ft, aa)
                ElseIf db(ft, aa) Then
                    Return PARAM_LACK
                End If
            Next aa
        Next ft
        Return CStr(sum)
    End Function

    ''' <summary>
    ''' Counts blanks across all comma-separated arguments. A range cell counts when its raw text is
    ''' empty or when it evaluates to empty text; any other argument counts when it evaluates to
    ''' empty. Example: three cells holding nothing, a formula yielding empty text, and a number
    ''' give 2.
    ''' </summary>
    Private Function equBlankCount(tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, nDepth As Integer) As String
        Dim f As Integer, ft As Integer
        Dim u As Integer, v As Integer, w As Integer, t As Integer
        Dim n As Integer
        Dim y As String
        Dim b As Integer, cp As Integer
        Dim wr As String

        Do
            cp = FindComma(tt)
            If 0 <> cp Then
                wr = tt.Substring(0, cp - 1).Trim
                tt = tt.Substring(cp).Trim
            Else
                wr = tt
            End If

            If wr Like "R*C*:R*C*" Then
                b = wr.IndexOf(":", StringComparison.Ordinal) + 1
                If GetRowColIndex(wr.Substring(0, b - 1).Trim, nIndexC, nIndexR, v, u) OrElse
                     GetRowColIndex(wr.Substring(b).Trim, nIndexC, nIndexR, w, t) Then
                    Return PARAM_INVALID
                End If
                If (v - nIndexC) * (w - nIndexC) <= 0 AndAlso (u - nIndexR) * (t - nIndexR) <= 0 Then
                    Return PARAM_SELFREF
                End If
                If t < u Then LSwap(u, t)
                If w < v Then LSwap(v, w)
                For f = v To w
                    For ft = u To t
                        If String.IsNullOrEmpty(dt(f, ft)) Then
                            n += 1
                        Else
                            ' Loop indices are 0-based while R/C numbers are 1-based, hence the +
                            ' 1. The reference is built with absolute numbers and evaluated with
                            ' -1 as its position arguments.
                            y = CellEval("=R" & (ft + 1) & "C" & (f + 1), -1, -1, nDepth)
                            If String.IsNullOrEmpty(y) Then
                                n += 1
                            ElseIf IsStartWithAsterisk(y) Then
                                Return y
                            End If
                        End If
                    Next ft
                Next f

            Else
                y = CellEval("=" & wr, nIndexC, nIndexR, nDepth)
                If String.IsNullOrEmpty(y) Then
                    n += 1
                ElseIf IsStartWithAsterisk(y) Then
                    Return y
                End If
            End If
        Loop While cp <> 0

        Return CStr(n)
    End Function

    Private Function equMInv(t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, nDepth As Integer) As String
        Dim f As Integer, ft As Integer
        Dim w As String
        Dim y(,) As Double, bl(,) As Byte

        ' A comma found from position 1 means more than one argument was given.
        If 0 < InStrComma2(1, t) Then
            Return PARAM_TOOMANY
        End If

        w = MVal(t, nIndexC, nIndexR, nDepth, y, bl, True)
        If Not String.IsNullOrEmpty(w) Then
            Return w
        End If

        f = UBound(y, 1)
        ft = UBound(y, 2)
        ' Only square matrices can be inverted.
        If f <> ft Then
            Return PARAM_INVALID
        End If

        ' MatInv works on y directly, and y is rendered afterwards. A True return is reported as
        ' DIV_BYZERO.
        If MatInv(y) Then
            Return DIV_BYZERO
        End If
        Return MStrFull(y)
    End Function

    ''' <summary>
    ''' Multiplies exactly two matrix arguments. sx counts arguments and px marks where the next one
    ''' starts. Example: a 2×3 by a 3×4 gives u = 1, av = 2, UBound(b, 1) = 2 and bv = 3, producing
    ''' a 2×4 result.
    ''' </summary>
    Private Function equMMul(tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, nDepth As Integer) As String
        Dim u As Integer
        Dim a(,) As Double, av As Integer
        Dim b(,) As Double, bv As Integer
        Dim ans(,) As Double
        Dim sx As Integer, px As Integer, cn As Integer
        Dim wk As String
        Dim bn(,) As Byte
        Dim er As String

        Do
            ' cn is the 1-based position of the next comma after px, or 0 for the last argument.
            ' Substring(px, cn - px - 1) therefore stops just before the comma.
            cn = InStrComma2(px + 1, tt)
            If 0 = cn Then
                ' No comma before the first argument means only one operand was given.
                If 0 = sx Then
                    Return PARAM_LACK
                End If
                wk = tt.Substring(px).Trim
            Else
                wk = tt.Substring(px, cn - px - 1).Trim
                px = cn
            End If
            If 0 = sx Then
                er = MVal(wk, nIndexC, nIndexR, nDepth, a, bn, True)
                If Not String.IsNullOrEmpty(er) Then
                    Return er
                End If

                u = UBound(a, 1)
                av = UBound(a, 2)
            ElseIf 1 = sx Then
                er = MVal(wk, nIndexC, nIndexR, nDepth, b, bn, True)
                If Not String.IsNullOrEmpty(er) Then
                    Return er
                End If
                ' The first operand's column count must equal the second operand's row count.
                If av <> UBound(b, 1) Then
                    Return PARAM_INVALID
                End If
                bv = UBound(b, 2)

                ReDim ans(u, bv)

                ' Rows are computed in parallel. Each iteration writes only row r of ans and only
                ' reads a and b, so no two iterations write the same element.
                Parallel.For(0, u + 1,
                 Sub(r As Integer)
                     For c As Integer = 0 To bv
                         Dim vw As Double = 0
                         For v As Integer = 0 To av
                             vw += a(r, v) * b(v, c)
                         Next v
                         ans(r, c) = vw
                     Next c
                 End Sub
                )
            Else
                ' A third argument is refused here, on the loop pass after the second comma.
                Return PARAM_TOOMANY
            End If
            sx += 1
        Loop While cn > 0

        Return MStrFull(ans)
    End Function

    Private Function equMDiag(t As String, nIndexC As Integer, nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim y(,) As Double, bl(,) As Byte
        Dim u As Integer, v As Integer
        Dim z(,) As Double
        Dim w As Integer
        Dim wr As String

        If 0 < InStrComma2(1, t) Then
            Return PARAM_TOOMANY
        End If

        wr = MVal(t, nIndexC, nIndexR, nDepth, y, bl, True)
        If Not String.IsNullOrEmpty(wr) Then
            Return wr
        End If
        u = UBound(y, 1)
        v = UBound(y, 2)

        ' The branch order matters: a 1×1 input takes this first branch and comes back as the same
        ' 1×1 matrix.
        If 0 = v Then   ' MDiag(vector)
            ReDim z(u, u)
            For w = 0 To u Step 1
                z(w, w) = y(w, 0)
            Next w
        ElseIf 0 = u Then   ' MDiag(vector')
            ReDim z(v, v)
            For w = 0 To v Step 1
                z(w, w) = y(0, w)
            Next w
        ElseIf u = v Then   ' MDiag(matrix)
            ReDim z(u, 0)
            For w = 0 To u Step 1
                z(w, 0) = y(w, w)
            Next w
        Else                ' ill
            Return PARAM_INVALID
        End If
        Return MStrFull(z)
    End Function

    Private Function equMDeterm(t As String, nIndexC As Integer, nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim y(,) As Double, bl(,) As Byte
        Dim u As Integer, v As Integer
        Dim er As String

        If 0 < InStrComma2(1, t) Then
            Return PARAM_TOOMANY
        End If

        er = MVal(t, nIndexC, nIndexR, nDepth, y, bl, True)
        If Not String.IsNullOrEmpty(er) Then
            Return er
        End If
        u = UBound(y, 1)
        v = UBound(y, 2)
        If u <> v Then
            Return PARAM_INVALID
        End If

        ' Sizes 1 to 3 use closed forms; the 3×3 case is the rule of Sarrus.
        If v = 0 Then
            Return CStr(y(0, 0))
        ElseIf v = 1 Then
            Return CStr(y(0, 0) * y(1, 1) - y(0, 1) * y(1, 0))
        End If

        Dim z As Double
        Dim l As Integer, j As Integer, n As Integer, m As Integer
        ' s records the sign changes caused by row exchanges.
        Dim s As Double = 1
        If v = 2 Then
            z = y(0, 0) * y(1, 1) * y(2, 2)
            z += y(1, 0) * y(2, 1) * y(0, 2)
            z += y(2, 0) * y(0, 1) * y(1, 2)
            z -= y(2, 0) * y(1, 1) * y(0, 2)
            z -= y(1, 0) * y(0, 1) * y(2, 2)
            z -= y(0, 0) * y(2, 1) * y(1, 2)
            Return CStr(z)
        End If

        ' GAUSS
        For l = 0 To v
            ' Forward elimination below each pivot y(l, l). A zero pivot is exchanged with a lower
            ' row, flipping the sign; if no such row exists the determinant is zero.
            If y(l, l) = 0 Then
                For n = l + 1 To v
                    If y(n, l) <> 0 Then
                        For m = 0 To v
                            z = y(l, m)
                            y(l, m) = y(n, m)
                            y(n, m) = z
                        Next m
                        s = -s
                        Exit For
                    End If
                Next n
                If y(l, l) = 0 Then
                    Return "0"
                End If
            End If
            ' Only rows below the pivot are reduced. This leaves an upper triangular matrix whose
            ' diagonal product, times s, is the determinant.
            For n = 0 To v
                If l < n Then
                    z = y(n, l) / y(l, l)
                    For m = 0 To v
                        y(n, m) -= y(l, m) * z
                    Next m
                End If
            Next n
        Next l
        ' Example: for [[0,1,0],[1,0,0],[0,0,2]] extended to 4×4 with a 1 at the last diagonal
        ' entry, one swap gives s = -1 and the diagonal 1,1,2,1, so the result is -2.
        z = s * y(0, 0)
        For j = 1 To v
            z *= y(j, j)
        Next j
        Return CStr(z)
    End Function

End Class
