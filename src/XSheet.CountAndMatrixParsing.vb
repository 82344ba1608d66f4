' Spreadsheet formula functions that count range cells matching a text or numeric criterion, sum
' products of deviations across paired operands, and add matrices, along with the helpers they
' share. Each function receives its raw argument text and splits it at top-level commas with
' FindComma or InStrComma2. It evaluates sub-expressions through CellEval, reads cell text from dt
' indexed by column then row, and returns a result or one of the PARAM_ error strings. Matrix
' operands pass through MVal into a value array and a presence-flag array, and MStr turns such a
' pair back into brace text like {1,2;3,4}. Any range that covers the calling cell is rejected as
' a self-reference before its cells are read.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

Partial Friend Class XSheet
	Inherits System.Windows.Forms.UserControl
	
	' 描画方法
	
	' ユーザー定義関数のエラー表示用文字列
	
	Private Function equCountOf(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, _
                                    ByVal nDepth As Integer) As String
		
		' Counts cells in a range whose text matches a value, for arguments of the form value,
		' range[, mode]; the value and the range may come in either order. Empty cells are never
		' counted, and formula cells are compared by their evaluated text.
		Dim curOpt As Integer
		Dim j, i As Integer
		
		' FindComma gives the 1-based position of the first top-level comma, so Substring(0, pos -
		' 1) is the text before it and Substring(pos) the text after; 0 means only one argument
		' was given.
		curOpt = FindComma(tt)
		If curOpt = 0 Then
			Return PARAM_LACK
		End If
		
		Dim nCount As Integer
		Dim str As String = tt.Substring(0, curOpt - 1).Trim()
		Dim tt2 As String = tt.Substring(curOpt).Trim()
		
        Dim m1 As String
        Dim m2 As String
        Dim v As String
        Dim w As Integer

        ' An optional third argument picks the comparison mode, and a further comma means too many
        ' arguments. When it is absent, w stays 0 and the exact-match branch below applies.
        curOpt = FindComma(tt2)
        If (curOpt > 0) Then
            m1 = tt2.Substring(curOpt).Trim()
            tt2 = tt2.Substring(0, curOpt - 1).Trim()

            curOpt = FindComma(m1)
            If (curOpt > 0) Then
                Return PARAM_TOOMANY
            End If

            If (Not String.IsNullOrEmpty(m1)) Then
                m2 = CellEval("=" & m1, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(m2) Then
                    Return PARAM_INVALID
                End If
                ' Val yields a Double that is rounded when stored in the Integer mode, so an
                ' evaluated 2.5 becomes mode 2 under banker's rounding.
                w = Val(m2)
            End If
        End If

        ' If the first argument is the range, the swap leaves the value in str and the range in
        ' tt2; if both look like ranges, the next check rejects the call.
        If (str Like "R*C*:R*C*") Then
            SSwap(str, tt2)
        End If

        If (str Like "R*C*:R*C*") Then
            Return PARAM_INVALID
        End If

        ' A quoted value is taken literally without its quotes; anything else is evaluated as a
        ' formula and must produce non-empty text.
        If IsDoubleQuoted(str) Then
            v = str.Substring(1, str.Length - 2)
        Else
            v = CellEval("=" & str, nIndexC, nIndexR, nDepth)
            If (String.IsNullOrEmpty(v)) Then
                Return PARAM_LACK
            End If
        End If

        If Not (tt2 Like "R*C*:R*C*") Then
            Return PARAM_INVALID

        Else
            ' spi1 is one past the 0-based colon index, so the two substrings are the corners on
            ' either side of the colon.
            Dim spi1 As Integer = tt2.IndexOf(":", StringComparison.Ordinal) + 1
            Dim r1 As Integer
            Dim c1 As Integer
            Dim r2 As Integer
            Dim c2 As Integer

            ' GetRowColIndex returns True on failure; on success the corners land in c1, r1 and
            ' c2, r2, with the column first.
            If GetRowColIndex(tt2.Substring(0, spi1 - 1).Trim(), nIndexC, nIndexR, c1, r1) _
                OrElse GetRowColIndex(tt2.Substring(spi1).Trim(), nIndexC, nIndexR, c2, r2) Then
                Return PARAM_INVALID
            End If

            ' Each product is zero or negative only when the calling cell's column (or row) lies
            ' on or between the two corners. Example: columns 2 to 5 with the caller in column 3
            ' give (2-3)*(5-3) = -2, so a range that also spans the caller's row is refused.
            If ((c1 - nIndexC) * (c2 - nIndexC) <= 0 AndAlso (r1 - nIndexR) * (r2 - nIndexR) <= 0) Then
                Return PARAM_SELFREF
            End If

            ' Corners are put in order so the loops run upward whatever order they were written
            ' in.
            If r2 < r1 Then
                lswap(r1, r2)
            End If
            If c2 < c1 Then
                lswap(c1, c2)
            End If

            Dim pval As String

            For i = c1 To c2
                For j = r1 To r2
                    If Not String.IsNullOrEmpty(dt(i, j)) Then
                        pval = dt(i, j)
                        If IsStartWithEqual(pval) Then
                            pval = CellEval(pval, i, j, nDepth)
                        End If
                        ' Modes: 1 case-insensitive equality, 2 prefix, 3 case-insensitive prefix,
                        ' 4 substring, 5 case-insensitive substring, 6 Like pattern, 7 IsLike; 0
                        ' or any other value uses the = operator. InStr returning 1 means the
                        ' value sits at the very start.
                        Select Case w
                            Case 1
                                If (StrComp(pval, v, CompareMethod.Text) = 0) Then
                                    nCount = nCount + 1
                                End If
                            Case 2
                                If (InStr(pval, v) = 1) Then
                                    nCount = nCount + 1
                                End If
                            Case 3
                                If (InStr(1, pval, v, CompareMethod.Text) = 1) Then
                                    nCount = nCount + 1
                                End If
                            Case 4
                                If (InStr(pval, v) > 0) Then
                                    nCount = nCount + 1
                                End If
                            Case 5
                                If (InStr(1, pval, v, CompareMethod.Text) > 0) Then
                                    nCount = nCount + 1
                                End If
                            Case 6
                                If pval Like v Then
                                    nCount = nCount + 1
                                End If
                            Case 7
                                If (IsLike(pval, v)) Then
                                    nCount = nCount + 1
                                End If
                            Case Else
                                If pval = v Then
                                    nCount = nCount + 1
                                End If
                        End Select

                    End If
                Next
            Next
            ' The Integer count converts implicitly to the String return type under Option Strict
            ' Off.
            Return nCount

        End If
		
	End Function
	
	
	''' <summary>
	''' Numeric counterpart of equCountOf with the same argument parsing. The value must be numeric,
	''' and each non-empty cell in the range is compared as a number with the criterion dV. A single
	''' non-numeric cell makes the whole call return PARAM_INVALID rather than being skipped.
	''' </summary>
	Private Function equCountIf(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, _
                                    ByVal nDepth As Integer) As String
		
		Dim curOpt As Integer
		Dim j, i As Integer
		
		curOpt = FindComma(tt)
		If curOpt = 0 Then
			Return PARAM_LACK
		End If
		
		Dim str As String = tt.Substring(0, curOpt - 1).Trim()
		Dim tt2 As String = tt.Substring(curOpt).Trim()
		
        Dim m1 As String
		Dim m2 As String
        Dim v As String
        Dim w As Integer
        Dim nCount As Integer

        curOpt = FindComma(tt2)
        If (curOpt > 0) Then
            m1 = tt2.Substring(curOpt).Trim()
            tt2 = tt2.Substring(0, curOpt - 1).Trim()

            curOpt = FindComma(m1)
            If (curOpt > 0) Then
                Return PARAM_TOOMANY
            End If

            If (Not String.IsNullOrEmpty(m1)) Then
                m2 = CellEval("=" & m1, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(m2) Then
                    Return PARAM_INVALID
                End If
                w = Val(m2)
            End If
        End If

        If (str Like "R*C*:R*C*") Then
            SSwap(str, tt2)
        End If

        If (str Like "R*C*:R*C*") Then
            Return PARAM_INVALID
        End If

        If IsDoubleQuoted(str) Then
            v = str.Substring(1, str.Length - 2)
        Else
            v = CellEval("=" & str, nIndexC, nIndexR, nDepth)
            If (String.IsNullOrEmpty(v)) Then
                Return PARAM_LACK
            End If
        End If

        ' The criterion must be numeric even when it was given in quotes, because it is compared
        ' through Eval(...).Real below.
        If Not IsNumeric(v) Then
            Return PARAM_INVALID
        End If

        Dim dV As Double = Eval(v).Real

        If Not (tt2 Like "R*C*:R*C*") Then
            Return PARAM_INVALID

        Else
            Dim spi1 As Integer = tt2.IndexOf(":", StringComparison.Ordinal) + 1
            Dim r1 As Integer
            Dim c1 As Integer
            Dim r2 As Integer
            Dim c2 As Integer

            If GetRowColIndex(tt2.Substring(0, spi1 - 1).Trim(), nIndexC, nIndexR, c1, r1) _
                OrElse GetRowColIndex(tt2.Substring(spi1).Trim(), nIndexC, nIndexR, c2, r2) Then
                Return PARAM_INVALID
            End If

            If ((c1 - nIndexC) * (c2 - nIndexC) <= 0 AndAlso (r1 - nIndexR) * (r2 - nIndexR) <= 0) Then
                Return PARAM_SELFREF
            End If

            If r2 < r1 Then
                lswap(r1, r2)
            End If
            If c2 < c1 Then
                lswap(c1, c2)
            End If

            Dim pval As String
            Dim pv As Double

            For i = c1 To c2
                For j = r1 To r2
                    If Not String.IsNullOrEmpty(dt(i, j)) Then
                        pval = dt(i, j)
                        If IsStartWithEqual(pval) Then
                            ' Formula results are trimmed before the numeric test so that padding
                            ' around a number does not make it fail.
                            pval = Trim(CellEval(pval, i, j, nDepth))
                        End If
                        If Not IsNumeric(pval) Then
                            Return PARAM_INVALID
                        End If
                        pv = Eval(pval).Real

                        ' The criterion is on the left, so mode 2 counts cells below it and mode 3
                        ' cells above it. Example: criterion 10 in mode 2 with cells 5, 12 and 10
                        ' counts only 5, giving 1, while mode 4 would also count 10, giving 2.
                        ' Mode 1 counts unequal cells, and 0 or any unknown mode counts equal
                        ' ones.
                        Select Case w
                            Case 1
                                If dV <> pv Then
                                    nCount = nCount + 1
                                End If
                            Case 2
                                If dV > pv Then
                                    nCount = nCount + 1
                                End If
                            Case 3
                                If dV < pv Then
                                    nCount = nCount + 1
                                End If
                            Case 4
                                If dV >= pv Then
                                    nCount = nCount + 1
                                End If
                            Case 5
                                If dV <= pv Then
                                    nCount = nCount + 1
                                End If
                            Case Else
                                If dV = pv Then
                                    nCount = nCount + 1
                                End If
                        End Select

                    End If
                Next
            Next
            Return nCount
        End If
		
	End Function
	
	
	''' <summary>
	''' Reads repeated pairs made of a centre value followed by a range, matrix or scalar. At each
	''' position it multiplies together the deviations (value minus that pair's centre) from every
	''' pair, then sums these products over all positions. Example: pair 2 with cells 1 and 3 and
	''' pair 4 with cells 5 and 7 give (1-2)(5-4) + (3-2)(7-4) = -1 + 3 = 2.
	''' </summary>
	Private Function equXYSumProd(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
		
		Dim curOpt As Integer
		
		Dim r1 As Integer
		Dim c1 As Integer
		Dim r2 As Integer
		Dim c2 As Integer
        Dim nRange, nCol As Integer
        Dim nRowOffset, nColOffset As Integer

        Dim j, k As Integer

		Dim avg As Double = 0
		
		Dim buf, buf2 As String

        Dim vd As Double
        Dim i As Integer

		Dim ca(,) As Double
		Dim cc(,) As Integer

        ' nPair counts the pairs read so far. a holds the running product at each position and cc
        ' how many pairs contributed to it, both indexed by column offset then row offset.
        Dim nPair As Integer = 0
		Dim a(,) As Double
		Dim xf(,) As Byte

		Do
			
			' Each pass must start with a centre followed by a comma, so a trailing centre with no
			' data argument yields PARAM_LACK.
			curOpt = FindComma(tt)
			
			If (curOpt = 0) Then
				Return PARAM_LACK
			End If
			
			buf = tt.Substring(0, curOpt - 1).Trim()
			tt = tt.Substring(curOpt).Trim()
			
			If (buf Like "R*C*:R*C*") Then
				Return PARAM_INVALID
			End If
			
			buf2 = CellEval("=" & buf, nIndexC, nIndexR, nDepth)
			If (String.IsNullOrEmpty(buf2)) Then
				Return PARAM_LACK
			End If
            ' Evaluated text starting with an asterisk is returned to the caller unchanged instead
            ' of being converted to a number.
            If (buf2(0) = "*"c) Then
                Return buf2
            End If

            avg = CDbl(buf2)
			
			nPair = nPair + 1
			
			' The data argument runs to the next top-level comma, or to the end when none is left;
			' curOpt = 0 here ends the loop after this pair.
			curOpt = FindComma(tt)
			
			If (curOpt <> 0) Then
				buf = tt.Substring(0, curOpt - 1).Trim()
				tt = tt.Substring(curOpt).Trim()
			Else
				buf = tt
			End If
			
			If (buf Like "R*C*:R*C*") Then
				
				nRange = buf.IndexOf(":", StringComparison.Ordinal) + 1
				
				' Here the column output lands in r1/r2 and the row in c1/c2, so i below walks
				' columns and dt(i, j) stays column-first; the self-reference test compares in the
				' same order.
				If (GetRowColIndex(buf.Substring(0, nRange - 1).Trim(), nIndexC, nIndexR, r1, c1) _
                        OrElse GetRowColIndex(buf.Substring(nRange).Trim(), nIndexC, nIndexR, r2, c2)) Then
                    Return PARAM_INVALID
                End If
				
				If ((r1 - nIndexC) * (r2 - nIndexC) <= 0 AndAlso (c1 - nIndexR) * (c2 - nIndexR) <= 0) Then
                    Return PARAM_SELFREF
                End If
				
				If (c2 < c1) Then
					lswap(c1, c2)
				End If
				If (r2 < r1) Then
					lswap(r1, r2)
				End If
				
				' The first pair fixes the shape, and later ranges must span the same number of
				' columns and rows or the call fails.
				If (nPair = 1) Then
					nColOffset = (c2 - c1)
					nRowOffset = (r2 - r1)
                    ReDim a(nRowOffset, nColOffset)
                    ReDim cc(nRowOffset, nColOffset)
                Else
					If ((c2 - c1) <> nColOffset OrElse (r2 - r1) <> nRowOffset) Then
                        Return PARAM_INVALID
                    End If
				End If
				
				For j = c1 To c2
					
					nCol = (j - c1)
					
					For i = r1 To r2
						
						nRange = (i - r1)
						
						' Empty cells, and cells that evaluate to empty text, leave their position
						' untouched, so cc there counts fewer pairs.
						If Not String.IsNullOrEmpty(dt(i, j)) Then
                            buf2 = CellEval(dt(i, j), i, j, nDepth)
                            If (String.IsNullOrEmpty(buf2)) Then
                                GoTo nextrs
                            End If
                            If (buf2(0) = "*"c) Then
                                Return buf2
                            End If

                            ' The first contribution sets the deviation and later ones multiply
                            ' into it.
                            If (cc(nRange, nCol) <> 0) Then
								a(nRange, nCol) *= CDbl(buf2) - avg
								cc(nRange, nCol) += 1
							Else
								a(nRange, nCol) = CDbl(buf2) - avg
								cc(nRange, nCol) = 1
							End If
						End If
nextrs: 
					Next 
				Next 
				
			ElseIf ((buf Like "M*(*)") OrElse IsBraced(buf)) Then
				
				' MVal fills ca row-first, so a and cc are indexed (j, i) here to keep the
				' column-first layout used for ranges; the sizes are compared transposed for the
				' same reason.
				buf2 = MVal(buf, nIndexC, nIndexR, nDepth, ca, xf)
				If Not String.IsNullOrEmpty(buf2) Then
                    Return buf2
                End If

                r1 = UBound(ca, 1)
				c1 = UBound(ca, 2)
				
				If (nPair = 1) Then
					nColOffset = r1
					nRowOffset = c1
                    ReDim a(nRowOffset, nColOffset)
                    ReDim cc(nRowOffset, nColOffset)
                ElseIf ((r1 <> nColOffset) OrElse (c1 <> nRowOffset)) Then
                    Return PARAM_INVALID
                End If
				
				For i = 0 To r1
                    For j = 0 To c1
                        If (xf(i, j) <> 0) Then
                            If (cc(j, i) <> 0) Then
                                a(j, i) *= ca(i, j) - avg
                                cc(j, i) += 1
                            Else
                                a(j, i) = ca(i, j) - avg
                                cc(j, i) = 1
                            End If
                        End If
                    Next
				Next 
				
            Else
                ' A scalar data argument is a single position at (0, 0); in a later pair it
                ' multiplies into that one position.
                buf2 = CellEval("=" & buf, nIndexC, nIndexR, nDepth)
                If (nPair = 1) Then
                    ReDim a(0, 0)
                    ReDim cc(0, 0)
                End If
                If Not String.IsNullOrEmpty(buf2) Then
                    If (buf2(0) = "*"c) Then
                        Return buf2
                    End If

                    If (nPair = 1) Then
                        nColOffset = 0
                        nRowOffset = 0
                        ReDim a(0, 0)
                        ReDim cc(0, 0)
                        a(0, 0) = CDbl(buf2) - avg
                        cc(0, 0) = 1
                    Else
                        a(0, 0) *= CDbl(buf2) - avg
                        cc(0, 0) += 1
                    End If
                End If
            End If

            If (curOpt = 0) Then
                Exit Do
            End If
        Loop

        ' Only positions reached by every pair add to the sum. A position reached by some but not
        ' all pairs fails with PARAM_LACK, and positions no pair reached are ignored.
        For j = 0 To nRowOffset
            For k = 0 To nColOffset
                If (cc(j, k) = nPair) Then
                    vd += a(j, k)
                Else
                    If (cc(j, k) <> 0) Then
                        Return PARAM_LACK
                    End If
                End If
            Next
        Next

		Return vd
		
	End Function
	
	
	''' <summary>
	''' Scans left to right while tracking parenthesis and brace depth, and returns the 1-based
	''' position of the first comma at depth zero in both, or 0 if none exists. Example: for
	''' f(a,b),c it returns 7.
	''' </summary>
	Private Function FindComma(ByRef tt As String) As Integer
		
		Dim ki As String
		Dim i As Integer
		Dim bk As Integer
		Dim br As Integer

		For i = 1 To Len(tt)
			
			ki = tt(i - 1)
			Select Case ki
				Case ","
					If (bk = 0 AndAlso br = 0) Then
                        Return i
                    End If
                Case "("
                    br = br + 1
                Case ")"
                    br = br - 1
                Case "{"
                    bk = bk + 1
                Case "}"
                    bk = bk - 1
            End Select
		Next 

		Return 0
		
	End Function
	
	
	''' <summary>
	''' Each &gt; becomes .gTn. and each &lt; becomes .lTn., so a&lt;=b becomes a.lTn.=b; DecodeEqu
	''' reverses exactly these two replacements.
	''' </summary>
	Private Function EncodeEqu(ByVal s As String) As String
		' 不等号を書き換え
		Dim u As String
		
		u = s.Replace(">", ".gTn.")
		Return u.Replace("<", ".lTn.")
		
	End Function
	
	
	''' <summary>
	''' Text that contains neither token is returned unchanged.
	''' </summary>
	Public Function DecodeEqu(ByVal s As String) As String
		' 不等号を元に戻す
		Dim u As String
		
		u = s.Replace(".gTn.", ">")
		Return u.Replace(".lTn.", "<")
		
	End Function
	
	
	''' <summary>
	''' Adds two or more matrices or scalars given as comma-separated arguments, and returns the sum
	''' as brace text from MStr. The running sum lives in tmpafa with flags in tmpafai, and each
	''' later argument is parsed into tmpafb and tmpafa2i and then folded in.
	''' </summary>
	Private Function equMAdd(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
		
		Dim curOpt As Integer
        Dim nRowOffset, nColOffset As Integer

        Dim nOpe As Double
		Dim buf As String
        Dim buf2 As String

		Dim tmpafa(,) As Double
		Dim tmpafb(,) As Double
		Dim tmpafai(,) As Byte
		Dim tmpafa2i(,) As Byte

        Dim tmpfa_flg As Integer

		Dim m As Integer = 0
		Do 
			' m keeps the previous comma's 1-based position, which is also the 0-based index of
			' the next argument's first character. Example: for A,B the comma is at 2, giving buf
			' A, and then buf B from Substring(2).
			curOpt = InStrComma2(m + 1, tt)
			If (curOpt = 0) Then
				' A single argument with no comma is not enough to add.
				If (tmpfa_flg = 0) Then
                    Return PARAM_LACK
                End If

                buf = tt.Substring(m).Trim()
            Else
                buf = tt.Substring(m, curOpt - m - 1).Trim()
                m = curOpt
            End If

            If (tmpfa_flg = 0) Then
                buf2 = MVal(buf, nIndexC, nIndexR, nDepth, tmpafa, tmpafai)
                If Not String.IsNullOrEmpty(buf2) Then
                    Return buf2
                End If

                nRowOffset = UBound(tmpafa, 1)
                nColOffset = UBound(tmpafa, 2)

            Else
                buf2 = MVal(buf, nIndexC, nIndexR, nDepth, tmpafb, tmpafa2i)
                If Not String.IsNullOrEmpty(buf2) Then
                    Return buf2
                End If

                Dim x2, y2 As Integer

                x2 = UBound(tmpafb, 1)
                y2 = UBound(tmpafb, 2)

                ' Offsets are never negative, so this holds only when the running sum is 1 by 1.
                ' That scalar is then added to every present element of the new argument, and the
                ' result takes the new argument's shape.
                If (nRowOffset + nColOffset = 0) Then
                    If (tmpafai(0, 0) = 0) Then
                        Return PARAM_INVALID
                    End If

                    ' The scalar is saved first because ReDim clears tmpafa and tmpafai.
                    nOpe = tmpafa(0, 0)
                    nRowOffset = x2
                    nColOffset = y2

                    ReDim tmpafa(nRowOffset, nColOffset)
                    ReDim tmpafai(nRowOffset, nColOffset)

                    ' Each parallel iteration writes only its own row i, so no two iterations
                    ' touch the same element.
                    Parallel.For(0, nRowOffset + 1, _
                        Sub(i)
                            For j As Integer = 0 To nColOffset
                                If tmpafa2i(i, j) <> 0 Then
                                    tmpafa(i, j) = tmpafb(i, j) + nOpe
                                    tmpafai(i, j) = 1
                                End If
                            Next
                        End Sub)
                ElseIf (x2 + y2 = 0) Then
                    ' When the new argument is 1 by 1, its value is added to every present element
                    ' of the sum, and an absent scalar is rejected.
                    If (tmpafa2i(0, 0) = 0) Then
                        Return PARAM_INVALID
                    End If
                    nOpe = tmpafb(0, 0)
                    Parallel.For(0, nRowOffset + 1, _
                        Sub(i)
                            For j As Integer = 0 To nColOffset
                                If tmpafai(i, j) <> 0 Then
                                    tmpafa(i, j) += nOpe
                                End If
                            Next
                        End Sub)
                ElseIf (nRowOffset = x2 AndAlso nColOffset = y2) Then
                    ' Equal shapes add element by element. An element present only in the new
                    ' argument is copied in and marked present, and one present only in the sum is
                    ' kept.
                    Parallel.For(0, nRowOffset + 1, _
                        Sub(i)
                            For j As Integer = 0 To nColOffset
                                If tmpafa2i(i, j) <> 0 Then
                                    If tmpafai(i, j) <> 0 Then
                                        tmpafa(i, j) += tmpafb(i, j)
                                    Else
                                        tmpafa(i, j) = tmpafb(i, j)
                                        tmpafai(i, j) = 1
                                    End If
                                End If
                            Next
                        End Sub)
                Else
                    Return PARAM_INVALID
                End If

            End If

            ' tmpfa_flg only tells the first argument apart from later ones.
            tmpfa_flg += 1

            If curOpt <= 0 Then
                Exit Do
            End If
        Loop

        Return MStr(tmpafa, tmpafai)

    End Function

    ''' <summary>
    ''' Parses one matrix operand into ma (values, row then column) and mf (1 where a value exists),
    ''' returning an empty string on success or an error string. It accepts a cell range, a single
    ''' reference, a brace literal, a number, or an expression whose evaluated text is a brace
    ''' literal or a number. Missing entries leave their flag 0, unless bStrict is set, in which
    ''' case they fail the call.
    ''' </summary>
    Public Function MVal(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer, ByRef ma(,) As Double, ByRef mf(,) As Byte, Optional ByVal bStrict As Boolean = False) As String
		
		Dim i, j As Integer
        Dim sA() As String
        Dim s As String
		Dim rr, cr As Integer
		Dim c1, c2, r1, r2 As Integer
		Dim st As String
		Dim ar() As String
		
		' This branch uses 1-based InStr, Left and Mid, so the first cr - 1 characters are the
		' first corner and Mid from cr + 1 is the second.
		If (t Like "R*C*:R*C*") Then
			
			cr = InStr(t, ":")

            If GetRowColIndex(Strings.Left(t, cr - 1), nIndexC, nIndexR, c1, r1) _
                OrElse GetRowColIndex(Mid(t, cr + 1), nIndexC, nIndexR, c2, r2) Then
                Return PARAM_INVALID
            End If

            If ((c1 - nIndexC) * (c2 - nIndexC) <= 0 AndAlso (r1 - nIndexR) * (r2 - nIndexR) <= 0) Then
                Return PARAM_SELFREF
            End If

            If r2 < r1 Then
				lswap(r1, r2)
			End If
			If c2 < c1 Then
				lswap(c1, c2)
			End If
			
			' Corners in columns 2 to 4 and rows 1 to 2 give a 2 by 3 array, where ma(i, j) reads
			' dt(c1 + j, r1 + i), turning the sheet's column-first order into row-first.
			rr = r2 - r1
			cr = c2 - c1
			ReDim ma(rr, cr)
			ReDim mf(rr, cr)
			
            For i = 0 To rr
                For j = 0 To cr
                    st = dt(c1 + j, r1 + i)
                    If Len(st) <> 0 Then
                        st = CellEval(st, c1 + j, r1 + i, nDepth)
                        ' Len(st) converts to Boolean, so any non-empty result counts as a value.
                        If (Len(st)) Then
                            mf(i, j) = 1
                            ma(i, j) = CDbl(st)
                        Else
                            ' error
                            If (bStrict) Then
                                Return PARAM_INVALID
                            End If
                        End If
                    Else
                        If (bStrict) Then
                            Return PARAM_INVALID
                        End If
                    End If
                Next
            Next
        Else
            If (t Like "R*C*") Then
                If (GetRowColIndex(t, nIndexC, nIndexR, c1, r1)) Then
                    Return PARAM_INVALID
                End If
                ' A single reference is a self-reference only when it names exactly the calling
                ' cell.
                If (c1 = nIndexC AndAlso r1 = nIndexR) Then
                    Return PARAM_SELFREF
                End If

                ReDim ma(0, 0)
                ReDim mf(0, 0)

                st = dt(c1, r1)
                If Len(st) <> 0 Then
                    st = CellEval(dt(c1, r1), c1, r1, nDepth)
                    If (Len(st)) Then
                        mf(0, 0) = 1
                        ma(0, 0) = CDbl(st)
                    Else
                        ' error
                        If (bStrict) Then
                            Return PARAM_INVALID
                        End If
                    End If

                Else
                    If (bStrict) Then
                        Return PARAM_INVALID
                    End If
                End If

            Else
                ' Keeps the text from just after the first { up to the character before the
                ' closing one, splits rows on semicolons and columns on commas, and lets the first
                ' row set the column count. Example: {1,2;3,4} yields 1,2;3,4 and a 2 by 2 array.
                If (Microsoft.VisualBasic.Right(t, 1) = "}") Then
                    i = InStr(t, "{")
                    t = Mid(t, i + 1, Len(t) - (i + 1))
                    sA = Strings.Split(t, ";")
                    ar = Strings.Split(sA(0), ",")
                    r1 = UBound(sA)
                    c1 = UBound(ar)
                    ReDim ma(r1, c1)
                    ReDim mf(r1, c1)

                    For i = 0 To r1
                        If i > 0 Then
                            ar = Strings.Split(sA(i), ",")
                        End If
                        For j = 0 To c1
                            If Len(ar(j)) <> 0 Then
                                mf(i, j) = 1
                                ma(i, j) = CDbl(ar(j))
                            Else
                                If (bStrict) Then
                                    Return PARAM_INVALID
                                End If
                            End If
                        Next
                    Next
                Else
                    ' A plain number becomes a 1 by 1 matrix with its flag set.
                    If (IsNumeric(t)) Then
                        ReDim ma(0, 0)
                        ReDim mf(0, 0)
                        mf(0, 0) = 1
                        ma(0, 0) = CDbl(t)
                    Else
                        ' Anything else is evaluated with the .= prefix. A result ending in } is
                        ' parsed like a literal, and a numeric result becomes 1 by 1; anything
                        ' else makes the operand invalid.
                        s = CellEval(".=" & t, nIndexC, nIndexR, nDepth)
                        If (s Like "*}") Then
                            i = InStr(s, "{")
                            s = Mid(s, i + 1, Len(s) - (i + 1))
                            sA = Strings.Split(s, ";")
                            ar = Strings.Split(sA(0), ",")
                            r1 = UBound(sA)
                            c1 = UBound(ar)
                            ReDim ma(r1, c1)
                            ReDim mf(r1, c1)
                            For i = 0 To r1
                                If Not (i = 0) Then
                                    ar = Strings.Split(sA(i), ",")
                                End If
                                For j = 0 To c1
                                    If Not (Len(ar(j)) = 0) Then
                                        mf(i, j) = 1
                                        ma(i, j) = CDbl(ar(j))
                                    Else
                                        ' error
                                        If (bStrict) Then
                                            Return PARAM_INVALID
                                        End If
                                    End If
                                Next
                            Next
                        Else
                            If (IsNumeric(s)) Then
                                ReDim ma(0, 0)
                                ReDim mf(0, 0)
                                mf(0, 0) = 1
                                ma(0, 0) = CDbl(s)
                            Else
                                ' error
                                Return PARAM_INVALID
                            End If
                        End If
                    End If
                End If

            End If
        End If

        Return ""

    End Function
	
	''' <summary>
	''' Writes ma as brace text, with rows separated by semicolons and columns by commas. Flag 1
	''' writes the value, DT_TABSTOP writes NAN, and any other flag writes nothing but keeps the
	''' comma so positions stay aligned. Example: two rows with flags 1,0 and 1,1 and values 1 and
	''' 3,4 give {1,;3,4}.
	''' </summary>
	Public Function MStr(ByRef ma(,) As Double, ByRef mf(,) As Byte) As String
		
		Dim i, j, xr, yr As Integer
		Dim st As String
		Dim s As StringBuilder
        s = New StringBuilder()

        xr = UBound(ma, 1)
        yr = UBound(ma, 2)

        For i = 0 To xr
            If mf(i, 0) = 1 Then
                st = CStr(ma(i, 0))
            ElseIf (mf(i, 0) = DT_TABSTOP) Then
                ' error
                st = "NAN"
            Else
                st = ""
            End If

            If (yr > 0) Then
                For j = 1 To yr
                    If mf(i, j) = 1 Then
                        st += "," & CStr(ma(i, j))
                    ElseIf (mf(i, j) = DT_TABSTOP) Then
                        ' error
                        st += ",NAN"
                    Else
                        st += ","
                    End If
                Next
            End If

            If i = 0 Then
                s.Append(st)
            Else
                s.Append(";" & st)
            End If
        Next i
		Return "{" & s.ToString() & "}"
    End Function
	
	''' <summary>
	''' Same layout as MStr, but it writes every element of ma and ignores presence flags, so
	''' elements never assigned after ReDim appear as 0.
	''' </summary>
	Public Function MStrFull(ByRef ma(,) As Double) As String
		
		Dim i, j, xr, yr As Integer
		Dim s As StringBuilder
        s = New StringBuilder()

        xr = UBound(ma, 1)
        yr = UBound(ma, 2)

        For i = 0 To xr
            If (i > 0) Then
                s.Append(";"c)
            End If
            s.Append(CStr(ma(i, 0)))

            If (yr > 0) Then
                For j = 1 To yr
                    s.Append("," & CStr(ma(i, j)))
                Next
            End If
        Next i
		Return "{" & s.ToString() & "}"
    End Function
	
	''' <summary>
	''' Works like FindComma but starts at the 1-based position istart and still returns a position
	''' counted from the start of tt. Depth is counted only from istart, so istart must lie outside
	''' any parentheses or braces, as it does right after a top-level comma.
	''' </summary>
	Private Function InStrComma2(ByVal istart As Integer, ByRef tt As String) As Integer
		
		Dim i As Integer
		Dim ki As String
		Dim tl As Integer
		Dim bk, br As Integer

        tl = Len(tt)

        For i = istart To tl
            ki = tt(i - 1)
            Select Case ki
                Case ","
                    If bk = 0 AndAlso br = 0 Then
                        Return i
                    End If
                Case "("
                    br = br + 1
                Case ")"
                    br = br - 1
                Case "{"
                    bk = bk + 1
                Case "}"
                    bk = bk - 1
            End Select
        Next

        Return 0
        
    End Function
	
End Class
