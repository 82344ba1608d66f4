' Holds the sheet's clipboard editing: cutting (copy, then delete), pasting clipboard text into
' the grid, and rewriting references inside formula strings when rows or columns are inserted or
' removed. Paste reads the clipboard text, picks a field delimiter from its first line and sizes
' the block from that line. It then compares the block with the current selection to choose a fill
' mode: fill with one value, paste the whole block, repeat one row, or repeat one column.
' Depending on bTextMode it writes strings into dt, or single-precision numbers into dv, and sets
' de for each written cell. After writing, it moves the selection onto the pasted area. The four
' Adjust routines share one scan: after each delm they rewrite either a bracketed relative offset
' or a 1-based absolute index.
Partial Friend Class XSheet
	Inherits System.Windows.Forms.UserControl
	
    ''' <summary>
    ''' Rewrites references for an insertion of jnum positions at jpos, made from a formula owned by
    ''' position j. "[r]" targets j+r and gets jnum added when that target is at or after jpos, so
    ''' with j=1 and jpos=2, ".[3]" with jnum=2 becomes ".[5]". A bare number is a 1-based index, so
    ''' ".4" (index 3) becomes ".6".
    ''' </summary>
    Private Sub InsertAdjust1(ByRef dt As String, ByVal j As Integer, ByVal jpos As Integer, ByVal jnum As Integer, ByVal delm As String)

		Dim p As Integer
		Dim q As Integer
		Dim r As Integer
		Dim s As String

        p = 0 'ピリオドの位置
		Do 
			p = InStr(p + 1, dt, delm)
			If p = 0 Then Exit Do
			' Only the first character after the delimiter decides the form; anything other than
			' "[" or a digit is left untouched.
			s = Mid(dt, p + 1, 1) '角カッコか?
			If s = "[" Then
				r = Val(Mid(dt, p + 2))
				If j + r >= jpos Then
					q = InStr(p + 1, dt, "]")
					' Keeps text up to and including "[", then the new offset, then everything
					' from "]" on. After the rewrite the scan resumes one character past the same
					' delimiter.
					dt = Strings.Left(dt, p + 1) & CStr(r + jnum) & Mid(dt, q)
				End If
			Else
				If s Like "#" Then
					' Converts the 1-based index to 0-based, so it compares with jpos in the same
					' terms as the relative case.
					r = Val(Mid(dt, p + 1)) - 1
					If r >= jpos Then
						q = p + 1
						' Skips the whole run of digits so that all of the old number is replaced,
						' not only its first digit.
						Do While Mid(dt, q, 1) Like "#"
							q = q + 1
						Loop 
						dt = Strings.Left(dt, p) & CStr(r + 1 + jnum) & Mid(dt, q)
					End If
				End If
			End If
		Loop
	End Sub
	
	
    ''' <summary>
    ''' Same scan as InsertAdjust1, except that relative offsets whose target lies before jpos are
    ''' reduced by jnum. That matches an owner position that itself moved forward by jnum while its
    ''' target stayed put. Absolute indexes are shifted exactly as in InsertAdjust1.
    ''' </summary>
    Private Sub InsertAdjust2(ByRef dt As String, ByVal j As Integer, ByVal jpos As Integer, ByVal jnum As Integer, ByVal delm As String)
		
		Dim p As Integer
		Dim q As Integer
		Dim r As Integer
		Dim s As String
		
        p = 0 'ピリオドの位置
		Do 
			p = InStr(p + 1, dt, delm)
			If p = 0 Then Exit Do
			s = Mid(dt, p + 1, 1) '角カッコか?
			If s = "[" Then
				r = Val(Mid(dt, p + 2))
				If j + r < jpos Then
					q = InStr(p + 1, dt, "]")
					dt = Strings.Left(dt, p + 1) & CStr(r - jnum) & Mid(dt, q)
				End If
			Else
				If s Like "#" Then
					r = Val(Mid(dt, p + 1)) - 1
					If r >= jpos Then
						q = p + 1
						Do While Mid(dt, q, 1) Like "#"
							q = q + 1
						Loop 
						dt = Strings.Left(dt, p) & CStr(r + 1 + jnum) & Mid(dt, q)
					End If
				End If
			End If
		Loop
    End Sub

    ''' <summary>
    ''' Rewrites references for removal of positions jmin..jmax. Targets past jmax move back by t. A
    ''' target inside the removed range turns the whole string into PARAM_CANNOTREF, and targets
    ''' before jmin are left alone.
    ''' </summary>
    Private Sub RemoveAdjust1(ByRef dt As String, ByVal j As Integer, ByVal jmin As Integer, ByVal jmax As Integer, ByVal delm As String)
		
		Dim p As Integer
		Dim q As Integer
		Dim r As Integer
		Dim s As String
		Dim t As Integer
		
        ' Number of removed positions; for jmin=2 and jmax=3 it is 2, so ".6" (index 5) becomes
        ' ".4".
        t = jmax - jmin + 1
        p = 0 'ピリオドの位置
		Do 
			p = InStr(p + 1, dt, delm)
			' Running out of delimiters is the normal exit and keeps the rewritten string. Only
			' the Exit Do below reaches the PARAM_CANNOTREF at the end.
			If p = 0 Then Exit Sub
			s = Mid(dt, p + 1, 1) '角カッコか?
			If s = "[" Then
				r = Val(Mid(dt, p + 2))
				If j + r > jmax Then
					q = InStr(p + 1, dt, "]")
					dt = Strings.Left(dt, p + 1) & CStr(r - t) & Mid(dt, q)
				Else
					' The target is inside the removed range, for example j=1 with ".[2]" and
					' jmin=2..jmax=3; the reference cannot survive, so the string is replaced
					' outright.
					If j + r >= jmin Then
						dt = PARAM_CANNOTREF
						Exit Sub
					End If
				End If
			Else
				If s Like "#" Then
					r = Val(Mid(dt, p + 1)) - 1
					If r > jmax Then
						q = p + 1
						Do While Mid(dt, q, 1) Like "#"
							q = q + 1
						Loop 
						dt = Strings.Left(dt, p) & CStr(r + 1 - t) & Mid(dt, q)
					Else
						' Absolute index inside the removed range, for example ".3" (index 2) with
						' jmin=2. This leaves the loop and falls through to the replacement below.
						If r >= jmin Then Exit Do
					End If
				End If
			End If
		Loop 
		
		dt = PARAM_CANNOTREF
	End Sub
	
	
    ''' <summary>
    ''' Removal counterpart of InsertAdjust2. Relative targets before jmin get t added, as for an
    ''' owner that moved back by t. Targets in jmin..jmax invalidate the string, and absolute
    ''' indexes follow RemoveAdjust1.
    ''' </summary>
    Private Sub RemoveAdjust2(ByRef dt As String, ByVal j As Integer, ByVal jmin As Integer, ByVal jmax As Integer, ByVal delm As String)
		
		Dim p As Integer
		Dim q As Integer
		Dim r As Integer
		Dim s As String
		Dim t As Integer
		
        t = jmax - jmin + 1
        p = 0 'ピリオドの位置
		Do 
			p = InStr(p + 1, dt, delm)
			If p = 0 Then Exit Sub
			s = Mid(dt, p + 1, 1) '角カッコか?
			If s = "[" Then
				r = Val(Mid(dt, p + 2))
				If j + r < jmin Then
					q = InStr(p + 1, dt, "]")
					dt = Strings.Left(dt, p + 1) & CStr(r + t) & Mid(dt, q)
				Else
					If j + r <= jmax Then
						dt = PARAM_CANNOTREF
						Exit Sub
					End If
				End If
			Else
				If s Like "#" Then
					r = Val(Mid(dt, p + 1)) - 1
					If r > jmax Then
						q = p + 1
						Do While Mid(dt, q, 1) Like "#"
							q = q + 1
						Loop 
						dt = Strings.Left(dt, p) & CStr(r + 1 - t) & Mid(dt, q)
					Else
						If jmin <= r Then Exit Do
					End If
				End If
			End If
        Loop

        ' Reached only through the Exit Do for an absolute index inside jmin..jmax.
        dt = PARAM_CANNOTREF
    End Sub

    ''' <summary>
    ''' Copies first, so the clipboard holds the data before Delete clears it; pPadWithZero only
    ''' selects the Delete variant.
    ''' </summary>
    Public Sub Cut(Optional ByRef pPadWithZero As Boolean = False)

        Copy(False)
        If pPadWithZero Then
            Delete(True)
        Else
            Delete(False)
        End If

    End Sub

    ''' <summary>
    ''' When pubDelThousands is set, strips the current culture's group separator from numeric text.
    ''' Under a culture using "," that turns "1,234" into "1234", so the later Val reads the whole
    ''' number. Non-numeric text passes through unchanged.
    ''' </summary>
    Public Function PasteCell(s As String) As String

        Dim sVal As String
        If pubDelThousands Then
            If IsNumeric(s) Then
                sVal = Replace(s, System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator, "")
            Else
                sVal = s
            End If
        Else
            sVal = s
        End If
        Return sVal
    End Function

	''' <summary>
	''' Pastes clipboard text at the selection's top-left cell. bReplaceAll hands the parsed numeric
	''' block to SetData instead of placing it on the grid. bOtherTab lets a first line without tabs
	''' be split on commas or spaces instead.
	''' </summary>
	Public Sub Paste(Optional bReplaceAll As Boolean = False, Optional bOtherTab As Boolean = False)
		
		Dim s As String
		Dim p As String
		Dim sd As String 'セルのデータ
		Dim m As Integer '選択範囲の開始列
		Dim n As Integer '選択範囲の終了列
		Dim q As Integer '選択範囲の開始行
		Dim k As Integer '選択範囲の終了行
		Dim i As Integer
		Dim j As Integer
		Dim l As Integer
		Dim r As Integer
		
		Dim p1 As Integer
		Dim p2 As Integer
		Dim p3 As Integer
		Dim xn As Integer
		Dim yn As Integer
        Dim delm As String
		Dim cb_xn As Integer
		Dim bResize As Boolean
		Dim md As Integer
        Dim v As Single
        Dim w(,) As Single
        Dim d(,) As Short

        ' Any runtime error while parsing or writing ends at ErrorRoutine with the ERR_PASTE
        ' message.
        On Error GoTo ErrorRoutine
        If Not My.Computer.Clipboard.ContainsText() Then Exit Sub

        Text1.Hide()
        Me.Focus()

		'クリップボードのデータ
        s = My.Computer.Clipboard.GetText()

        ' Drops one trailing line break, so that copied text ending in CRLF does not count an
        ' extra empty row.
        If Strings.Right(s, 2) = vbCrLf Then
            s = Strings.Left(s, Len(s) - 2)
        End If

		'最初の行のデータ
        p1 = InStr(s, vbCr)
        If p1 <> 0 Then
            p = Strings.Left(s, p1 - 1)
        Else
            p = s
		End If
        p = Trim(p)

        'タブで区切られた列数
        delm = vbTab
        ' The delimiter is chosen from the first line only. Tab wins, then comma, then space
        ' (after collapsing repeated spaces); if none appears, tab is kept and each line is one
        ' field.
        If InStr(p, delm) = 0 Then
            If bOtherTab Then
                delm = ","
                If InStr(p, delm) = 0 Then
                    delm = " "
                    If InStr(p, delm) = 0 Then
                        delm = vbTab
                    Else
                        p = RemoveDoubleSpace(p)
                    End If
                End If
            End If
        End If
        ' Column count is the number of delimiters in the first line plus one, so "a\tb\r\nc\td"
        ' gives cb_xn=2. Later lines are split against this width.
        xn = 0
        Do
            xn = InStr(xn + 1, p, delm)
            If xn = 0 Then Exit Do
            cb_xn = cb_xn + 1
        Loop

        cb_xn = cb_xn + 1

        '行数
        p2 = 0
        ' Row count is the number of CR characters plus one; with the trailing CRLF already
        ' removed, "a\tb\r\nc\td" gives yn=2.
        yn = 1
        Do
            p2 = InStr(p2 + 1, s, vbCr)
            If p2 = 0 Then Exit Do
            yn = yn + 1
        Loop

        '選択範囲のサイズ
        GetRange(m, q, n, k, False)
        l = n - m + 1
        r = k - q + 1

        'テーブルの大きさが不足する場合
        If m + cb_xn > nColCount Or q + yn > nRowCount Then
            ' Yes grows the table to fit and forces a full-block paste. No keeps the size and
            ' pastes with clipping. Cancel abandons the paste.
            i = GMsgBox(ASK_EXPAND, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "", Nothing, 0)
            If i = MsgBoxResult.Cancel Then Exit Sub
            If i = MsgBoxResult.Yes Then
                If m + cb_xn > nColCount And q + yn > nRowCount Then
                    Resize_Renamed(q + yn, m + cb_xn, False)
                Else
                    If m + cb_xn > nColCount Then
                        Resize_Renamed(nRowCount, m + cb_xn, False)
                    Else
                        Resize_Renamed(q + yn, nColCount, False)
                    End If
                End If
                bResize = True
                md = 2
            End If
        End If

        If bResize = False Then
            ' Mode choice: 1 fills the selection with one value, 2 pastes the block as is, 3
            ' repeats a one-line block down the selection, and 4 repeats a one-column block across
            ' it. A single selected cell always gets the whole block.
            If l = 1 And r = 1 Then
                md = 2
            ElseIf cb_xn = 1 And yn = 1 Then
                md = 1
            ElseIf cb_xn <> 1 Then
                If cb_xn = l Then
                    If yn = r Then md = 2
                    ' Checked after the height test, so a one-line block of matching width over a
                    ' selection of several rows becomes mode 3. For example, "1\t2\t3" over a 3x4
                    ' selection is written to all 4 rows.
                    If yn = 1 Then md = 3
                End If
            ElseIf yn <> 1 AndAlso yn = r Then
                If cb_xn = l Then md = 2
                If cb_xn = 1 Then md = 4
            End If
            ' No shape matched, so the user confirms pasting a block whose size differs from the
            ' selection, and it is then pasted as a full block.
            If md = 0 Then
                If GMsgBox("貼り付け領域のサイズがクリップボードのデータと異なります。<BR>貼り付けますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "", Nothing, 0) = MsgBoxResult.No Then
                    Exit Sub
                End If
                md = 2
            End If
        End If

        ' Text mode stores strings in dt and returns from inside each case, so the numeric path
        ' below runs only when bTextMode is off.
        If bTextMode Then
            Select Case md
                Case 1
                    If delm = " " Then s = LTrim(s)
                    xn = InStr(s, delm)
                    If xn <> 0 Then
                        sd = Strings.Left(s, xn - 1)
                    Else
                        xn = InStr(s, vbCr)
                        If xn <> 0 Then
                            sd = Strings.Left(s, xn - 1)
                        Else
                            sd = s
                        End If
                    End If
                    sd = PasteCell(sd)
                    For j = q To k
                        For i = m To n
                            dt(i, j) = sd
                            de(i, j) = CellState.NORMAL
                        Next i
                    Next j
                    Me.UpdateSheet()
                    Exit Sub
                Case 2
                    'クリップボードのデータが複数行,複数列の場合
                    j = 0
                    ' Lines are cut at CR and p2 skips one more character, assuming CRLF line
                    ' ends. Each field is left-trimmed before PasteCell.
                    p2 = 0
                    Do
                        p1 = InStr(p2 + 1, s, vbCr)
                        If p1 <> 0 Then
                            p = Mid(s, p2 + 1, p1 - p2 - 1)
                            p2 = p1 + 1
                        Else
                            p = Mid(s, p2 + 1)
                        End If
                        i = 0
                        xn = 0
                        If delm = " " Then p = RemoveDoubleSpace(p)
                        Do
                            p3 = InStr(xn + 1, p, delm)
                            If p3 <> 0 Then
                                sd = LTrim(Mid(p, xn + 1, p3 - xn - 1))
                                xn = p3
                            Else
                                sd = LTrim(Mid(p, xn + 1))
                            End If
                            dt(m + i, q + j) = PasteCell(sd)
                            de(m + i, q + j) = CellState.NORMAL
                            i = i + 1
                        Loop Until p3 = 0 Or m + i >= nColCount
                        j = j + 1
                    Loop Until p1 = 0 Or q + j >= nRowCount
                    ' The selection is moved to the pasted block, clipped to the table bounds.
                    Me.nSelStartX = m
                    nSelEndX = Math.Min(m + cb_xn, nColCount) - 1
                    nSelStartY = q
                    nSelEndY = Math.Min(q + yn, nRowCount) - 1
                    nSelX = nSelEndX
                    nSelY = nSelEndY
                    Me.UpdateSheet()
                    Exit Sub
                Case 3
                    '1行のデータ
                    p2 = InStr(s, vbCrLf)
                    If p2 <> 0 Then
                        s = Strings.Left(s, p2 - 1)
                    End If

                    i = 0
                    xn = 0
                    If delm = " " Then s = RemoveDoubleSpace(s)
                    Do
                        p3 = InStr(xn + 1, s, delm)
                        If p3 <> 0 Then
                            sd = LTrim(Mid(s, xn + 1, p3 - xn - 1))
                            xn = p3
                        Else
                            sd = LTrim(Mid(s, xn + 1))
                        End If
                        dt(m + i, q) = PasteCell(sd)
                        de(m + i, q) = CellState.NORMAL
                        i = i + 1
                    Loop Until p3 = 0 Or m + i >= nColCount
                    ' Copies the row just written into the remaining r-1 selected rows, using i,
                    ' the number of fields actually written.
                    For j = 1 To r - 1
                        For xn = 0 To i - 1
                            dt(m + xn, q + j) = dt(m + xn, q)
                            de(m + xn, q + j) = CellState.NORMAL
                        Next xn
                    Next j
                    Me.nSelStartX = m
                    nSelEndX = Math.Min(m + cb_xn, nColCount) - 1
                    nSelStartY = q
                    nSelEndY = Math.Min(q + r, nRowCount) - 1
                    nSelX = nSelEndX
                    nSelY = nSelEndY
                    Me.UpdateSheet()
                    Exit Sub
                Case 4
                    j = 0
                    p2 = 0
                    Do
                        ' Each line is taken whole as one cell value, because mode 4 only arises
                        ' from single-column data.
                        p1 = InStr(p2 + 1, s, vbCrLf)
                        If p1 <> 0 Then
                            sd = LTrim(Mid(s, p2 + 1, p1 - p2 - 1))
                            p2 = p1 + 1
                        Else
                            sd = LTrim(Mid(s, p2 + 1))
                        End If
                        dt(m, q + j) = PasteCell(sd)
                        de(m, q + j) = CellState.NORMAL
                        j = j + 1
                    Loop Until p1 = 0 Or q + j >= nRowCount
                    ' Copies the column written at m into the remaining l-1 selected columns.
                    For xn = 1 To l - 1
                        For p2 = 0 To j - 1
                            dt(m + xn, q + p2) = dt(m, q + p2)
                            de(m + xn, q + p2) = CellState.NORMAL
                        Next p2
                    Next xn
                    Me.nSelStartX = m
                    nSelEndX = Math.Min(m + l, nColCount) - 1
                    nSelStartY = q
                    nSelEndY = Math.Min(q + yn, nRowCount) - 1
                    nSelX = nSelEndX
                    nSelY = nSelEndY
                    Me.UpdateSheet()
                    Exit Sub
            End Select
        End If

        '一つのデータを全てのセルに貼り付ける
        If bReplaceAll = False And md = 1 Then
            If delm = " " Then
                s = LTrim(s)
            End If
            ' Numeric single-value fill. It takes the text before the first delimiter or CR, and
            ' an empty field writes nothing but still redraws.
            xn = InStr(s, delm)
            If xn <> 0 Then
                sd = Strings.Left(s, xn - 1)
            Else
                xn = InStr(s, vbCr)
                If xn <> 0 Then
                    sd = Strings.Left(s, xn - 1)
                Else
                    sd = s
                End If
            End If
            If Len(sd) Then
                v = Val(PasteCell(sd))
                For j = q To k
                    For i = m To n
                        dv(i, j) = v
                        de(i, j) = CellState.NORMAL
                    Next i
                Next j
            End If
            Me.UpdateSheet()
            Exit Sub
        End If

        ' w holds parsed numbers and d marks which fields were non-empty. Both are sized from the
        ' first line and the row count, so longer rows are cut at cb_xn.
        ReDim w(cb_xn - 1, yn - 1)
        ReDim d(cb_xn - 1, yn - 1)

        j = 0
        p2 = 0
        Do
            p1 = InStr(p2 + 1, s, vbCr)
            If p1 <> 0 Then
                p = Mid(s, p2 + 1, p1 - p2 - 1)
                p2 = p1 + 1
            Else
                p = Mid(s, p2 + 1)
            End If
            i = 0
            xn = 0
            If delm = " " Then p = RemoveDoubleSpace(p)
            Do
                p3 = InStr(xn + 1, p, delm)
                If p3 <> 0 Then
                    sd = LTrim(Mid(p, xn + 1, p3 - xn - 1))
                    ' Empty fields leave d at 0 and w at 0, and that flag is later copied into de.
                    If Len(sd) Then
                        d(i, j) = 1
                        w(i, j) = Val(PasteCell(sd))
                    End If
                    xn = p3
                Else
                    sd = LTrim(Mid(p, xn + 1))
                    If Len(sd) Then
                        d(i, j) = 1
                        w(i, j) = Val(PasteCell(sd))
                    End If
                End If
                i = i + 1
            Loop Until p3 = 0 OrElse i >= cb_xn
            j = j + 1
        Loop Until p1 = 0 OrElse j >= yn

        If bReplaceAll Then
            ' Passes the first parsed value and the block's upper bounds; the selection is neither
            ' used nor moved.
            Call SetData(w(0, 0), cb_xn - 1, yn - 1)
            Exit Sub
        End If

        Select Case md
            Case 2
                '全てのデータをペースト
                'クリップボードのデータが複数行,複数列の場合
                If Not bAutoExpand Then
                    ' Without auto-expand the block is clipped to the table. With it, nColCount
                    ' and nRowCount are raised to cover the block.
                    If m + cb_xn > nColCount Then
                        cb_xn = nColCount - m
                    End If
                    If q + yn > nRowCount Then
                        yn = nRowCount - q
                    End If
                Else
                    If m + cb_xn > nColCount Then
                        nColCount = m + cb_xn
                    End If
                    If q + yn > nRowCount Then
                        nRowCount = q + yn
                    End If
                End If

                For j = 0 To yn - 1
                    For i = 0 To cb_xn - 1
                        ' The presence flag becomes the cell state, so fields that were empty get
                        ' state 0 rather than CellState.NORMAL.
                        de(m + i, q + j) = d(i, j)
                        dv(m + i, q + j) = w(i, j)
                    Next i
                Next j
            Case 3
                If m + cb_xn > nColCount Then
                    cb_xn = nColCount - m
                End If
                ' Row 0 of the block is repeated over all r selected rows after clipping columns
                ' to the table.
                yn = r
                For j = 0 To yn - 1
                    For i = 0 To cb_xn - 1
                        de(m + i, q + j) = d(i, 0)
                        dv(m + i, q + j) = w(i, 0)
                    Next i
                Next j

            Case 4
                If q + yn > nRowCount Then
                    yn = nRowCount - q
                End If
                ' Column 0 is repeated across the l selected columns; cb_xn is set to l so the
                ' final selection spans them.
                cb_xn = l
                For i = 0 To l - 1
                    For j = 0 To yn - 1
                        de(m + i, q + j) = d(0, j)
                        dv(m + i, q + j) = w(0, j)
                    Next j
                Next i
        End Select
        Me.nSelStartX = m
        nSelEndX = Math.Min(m + cb_xn, nColCount) - 1
        nSelStartY = q
        nSelEndY = Math.Min(q + yn, nRowCount) - 1
        nSelX = nSelEndX
        nSelY = nSelEndY
        Me.UpdateSheet()
        Exit Sub


' A failing clipboard read, parse or array write all end here with a single message and no partial
' rollback.
ErrorRoutine:
        GMsgBox(ERR_PASTE, MsgBoxStyle.Exclamation, "", Nothing, 0)
	End Sub
End Class
