' Exposes the sheet control's cell contents, per-cell styles and selection formatting as
' properties over parallel two-dimensional arrays indexed (column, row). de holds each cell's
' state in every mode. Text mode adds dt text and dAlign alignment. Table mode, which always sets
' text mode too, adds dBold, dItalic, dColor and dFormat. Value mode uses dv singles. The mode
' flags decide which arrays the resize setters rebuild; after a resize the selection is clamped,
' SetScrolls runs before UpdateSheet, and RowColCountChange is raised. Sel* properties read or
' write every cell in the rectangle GetRange returns, and report a mixed range through
' SelDifferent.
#Region "Imports"
Imports System.Resources
#End Region

#Region "XSheet"
Partial Friend Class XSheet
	Inherits System.Windows.Forms.UserControl

	'속성변수
	'셀배열
    'scope of selected area

	'스타일

	'셀갱신


	Public Property TextMode() As Boolean
		Get
			TextMode = bTextMode
		End Get
		Set(ByVal Value As Boolean)
            ' The flag is stored before Clear is called with the current counts and False, so
            ' Clear runs under the new mode.
            bTextMode = Value
            Clear(nRowCount, nColCount, False)
		End Set
	End Property

	Public Property TableMode() As Boolean
		Get
			TableMode = bTableMode
		End Get
        Set(ByVal Value As Boolean)
            ' Table mode implies text mode: setting True turns both flags on, and setting False
            ' turns both off.
            bTableMode = Value
            bTextMode = Value
            Clear(nRowCount, nColCount, False)
        End Set
	End Property

	''' <summary>
	''' Only stores the size; nothing is redrawn here.
	''' </summary>
	Public Property CellWidth() As Integer
		Get
			CellWidth = nCellWidth
		End Get
        Set(ByVal Value As Integer)
            nCellWidth = Value
		End Set
	End Property

    Public Property CellHeight() As Integer
        Get
            CellHeight = nCellHeight
        End Get
        Set(ByVal Value As Integer)
            nCellHeight = Value
        End Set
    End Property

	Public Property CellFormat() As String
		Get
		CellFormat = sCellFormat
		End Get
		Set(ByVal Value As String)
        sCellFormat = Value
		End Set
	End Property

    Public Property IndexWidth() As Integer
        Get
        IndexWidth = nIndexWidth
        End Get
        Set(ByVal Value As Integer)
        nIndexWidth = Value
        End Set
    End Property

	''' <summary>
	''' Arrays are laid out (column, row) because ReDim Preserve can only change the last dimension,
	''' so changing the row count keeps existing cells without a manual copy.
	''' </summary>
	Public Property RowCount() As Integer
		Get
			RowCount = nRowCount
		End Get
        Set(ByVal Value As Integer)
            '새로운 행수
            nRowCount = Value
            'de 재배열
            ReDim Preserve de(nColCount - 1, nRowCount - 1)
            'table모드이면
            If bTableMode = True Then
                ' Table mode is tested before text mode because table mode also has bTextMode set;
                ' the ElseIf order lets the table branch resize all six style arrays instead of
                ' only dt and dAlign.
                ReDim Preserve dt(nColCount - 1, nRowCount - 1)
                ReDim Preserve dAlign(nColCount - 1, nRowCount - 1)
                ReDim Preserve dBold(nColCount - 1, nRowCount - 1)
                ReDim Preserve dItalic(nColCount - 1, nRowCount - 1)
                ReDim Preserve dColor(nColCount - 1, nRowCount - 1)
                ReDim Preserve dFormat(nColCount - 1, nRowCount - 1)
                'text모드이면
            ElseIf bTextMode = True Then
                ' Text mode resizes only dt and dAlign; the table-only style arrays are left
                ' alone.
                ReDim Preserve dt(nColCount - 1, nRowCount - 1)
                ReDim Preserve dAlign(nColCount - 1, nRowCount - 1)
            Else
                'value모드이면
                ReDim Preserve dv(nColCount - 1, nRowCount - 1)
            End If
            '범위조정
            If nSelStartY >= nRowCount Then
                ' Only the upper end is clamped: shrinking from 10 rows to 5 with the selection
                ' start at row 8 moves it to row 4, the last valid index.
                nSelStartY = nRowCount - 1
            End If
            If nSelEndY >= nRowCount Then
                nSelEndY = nRowCount - 1
            End If
            'updatesheet이전에 스크롤바 위치변화 필요
            SetScrolls()
            '다시그리기
            UpdateSheet()
            'column과 row갯수 변화 통지
            RaiseEvent RowColCountChange(Me, Nothing)
        End Set
	End Property

	''' <summary>
	''' ReDim Preserve cannot change the first dimension, so this setter saves the old arrays,
	''' allocates new ones at the new width and copies the overlapping columns by hand.
	''' </summary>
	Public Property ColCount() As Integer
		Get
            ColCount = nColCount
        End Get

        Set(ByVal Value As Integer)
            Dim iRow As Integer
            Dim iCol As Integer
            Dim nMin As Integer
            ' nMin is the smaller of the old and new counts, for example old 5 and new 3 gives 3,
            ' so columns 0 to 2 are copied and nothing outside either array is read; growing from
            ' 3 to 5 leaves columns 3 and 4 at their defaults.
            If Value < nColCount Then
                nMin = Value 'colCount min
            Else
                nMin = nColCount
            End If
            'table모드이면
            If bTableMode = True Then
                Dim tt(,) As String
                Dim talign(,) As Short
                Dim tb(,) As Boolean
                Dim ti(,) As Boolean
                Dim tc(,) As String
                Dim tf(,) As String
                ' These locals keep references to the old arrays, because the ReDim calls below
                ' replace the fields with new, empty arrays.
                tt = dt
                talign = dAlign
                tb = dBold
                ti = dItalic
                tc = dColor
                tf = dFormat
                ' In table mode de is rebuilt rather than copied; the loop sets each copied cell
                ' to NORMAL, and added columns keep the default state.
                ReDim de(Value - 1, nRowCount - 1)
                ReDim dt(Value - 1, nRowCount - 1)
                ReDim dAlign(Value - 1, nRowCount - 1)
                ReDim dBold(Value - 1, nRowCount - 1)
                ReDim dItalic(Value - 1, nRowCount - 1)
                ReDim dColor(Value - 1, nRowCount - 1)
                ReDim dFormat(Value - 1, nRowCount - 1)
                For iCol = 0 To nMin - 1
                    For iRow = 0 To nRowCount - 1
                        ' Every surviving cell is marked NORMAL whatever its previous state was.
                        de(iCol, iRow) = CellState.NORMAL
                        dt(iCol, iRow) = tt(iCol, iRow)
                        dAlign(iCol, iRow) = talign(iCol, iRow)
                        dBold(iCol, iRow) = tb(iCol, iRow)
                        dItalic(iCol, iRow) = ti(iCol, iRow)
                        dColor(iCol, iRow) = tc(iCol, iRow)
                        dFormat(iCol, iRow) = tf(iCol, iRow)
                    Next
                Next
            ElseIf bTextMode = True Then
                'Text모드면
                Dim tt(,) As String
                Dim talign(,) As Short
                tt = dt
                talign = dAlign
                ' Text mode copies only text and alignment; de is again reset to NORMAL for the
                ' copied columns.
                ReDim de(Value - 1, nRowCount - 1)
                ReDim dt(Value - 1, nRowCount - 1)
                ReDim dAlign(Value - 1, nRowCount - 1)
                For iCol = 0 To nMin - 1
                    For iRow = 0 To nRowCount - 1
                        de(iCol, iRow) = CellState.NORMAL
                        dt(iCol, iRow) = tt(iCol, iRow)
                        dAlign(iCol, iRow) = talign(iCol, iRow)
                    Next
                Next
            Else
                'Value모드면
                Dim t(,) As Single
                Dim e(,) As Short
                t = dv
                e = de
                ' Value mode is the only branch that copies de, so cell states survive the resize
                ' here.
                ReDim dv(Value - 1, nRowCount - 1)
                ReDim de(Value - 1, nRowCount - 1)
                For iCol = 0 To nMin - 1
                    For iRow = 0 To nRowCount - 1
                        dv(iCol, iRow) = t(iCol, iRow)
                        de(iCol, iRow) = e(iCol, iRow)
                    Next
                Next
            End If
            ' The count is updated only after the copy, because the ReDims use Value and the clamp
            ' below needs the new count.
            nColCount = Value
            '선택영역 적용
            If nSelStartX >= nColCount Then
                ' Shrinking from 8 to 4 columns with the selection start at column 6 moves it to
                ' column 3.
                nSelStartX = nColCount - 1
            End If
            If nSelEndX >= nColCount Then
                nSelEndX = nColCount - 1
            End If
            'updatesheet이전에 스크롤바 위치변화 필요
            SetScrolls()
            '다시그리기
            UpdateSheet()
            'column과 row갯수 변화 통지
            RaiseEvent RowColCountChange(Me, Nothing)
        End Set

	End Property

	Public Property AutoExpand() As Boolean
		Get
        AutoExpand = bAutoExpand
        End Get
        Set(ByVal Value As Boolean)
        bAutoExpand = Value
        End Set
    End Property

	''' <summary>
	''' The default indexer takes (row, column) but reads the arrays as (column, row). Outside text
	''' mode, and for any index that throws, it returns an empty string.
	''' </summary>
	Default Public Property CellText(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As String
		Get
			Try
				If bTextMode = True Then
					' An unset element has a length of 0, so an empty cell yields "" rather than
					' Nothing.
					If Len(dt(nColIndex, nRowIndex)) = 0 Then
						Return ""
					Else
						Return dt(nColIndex, nRowIndex)
					End If
				End If
			Catch ex As Exception
			End Try
			Return ""
        End Get
        Set(ByVal Value As String)
			' Writes are ignored outside text mode, and an index out of range is caught and
			' dropped; a successful write also marks the cell NORMAL.
			If bTextMode = True Then
				Try
					'data text
					dt(nColIndex, nRowIndex) = Value
					'information
					de(nColIndex, nRowIndex) = CellState.NORMAL
				Catch ex As Exception
				End Try
			End If
		End Set
	End Property

    ''' <summary>
    ''' Returns text only for cells whose HasData state is NORMAL. In table mode, a cell whose text
    ''' starts with "=" is returned through CellEval when bGetAsValue is True; otherwise the raw
    ''' text is returned.
    ''' </summary>
    Public ReadOnly Property CellTextEx(ByVal nRowIndex As Integer, ByVal nColIndex As Integer, ByVal bGetAsValue As Boolean) As String
        Get
            Dim s As String
            Try
                'text모드 아니면
                If bTextMode = False Then
                    Return ""
                End If
                If HasData(nColIndex, nRowIndex) = CellState.NORMAL Then
                    s = dt(nColIndex, nRowIndex)
                    'step모드이면
                    If bTableMode = True Then
                        '첫글자가 =
                        If IsStartWithEqual(s) = True Then
                            '토글시
                            If bGetAsValue = True Then
                                ' CellEval receives the formula together with its column and row,
                                ' and 0 as the last argument.
                                Return CellEval(s, nColIndex, nRowIndex, 0)
                            End If
                        End If
                        Return s
                    Else
                        Return s
                    End If
                End If
            Catch ex As Exception
            End Try
            Return ""
        End Get

	End Property

    ''' <summary>
    ''' Reads and writes dv without checking the mode; the getter returns 0 when the index throws,
    ''' and the setter also marks the cell NORMAL.
    ''' </summary>
    Public Property CellValue(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As Single
        Get
            Try
                CellValue = dv(nColIndex, nRowIndex)
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As Single)
            Try
                dv(nColIndex, nRowIndex) = Value
                de(nColIndex, nRowIndex) = CellState.NORMAL
            Catch ex As Exception
            End Try
        End Set
	End Property

    ''' <summary>
    ''' Serialises a table-mode cell as markup. Formula cells give their result followed by an EQU
    ''' tag. A non-empty format wraps the value in a FORMAT tag and brackets. Outside table mode the
    ''' result is Nothing.
    ''' </summary>
    Public ReadOnly Property CellTextEqu(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As String
        Get
            Dim celText As String
            Dim e As String
            Dim f As String
            ' With Resume Next, a failing lookup or evaluation moves on to the next statement
            ' instead of throwing.
            On Error Resume Next
            'Step모드이면
            If bTableMode = True Then 'table
                celText = dt(nColIndex, nRowIndex)
                f = dFormat(nColIndex, nRowIndex)
                '첫글자가 =
                If IsStartWithEqual(celText) = True Then
                    '계산결과가 없으면
                    If Len(ce(nColIndex, nRowIndex)) = 0 Then
                        ' The result is cached in ce, so later calls reuse it until ce is emptied.
                        ' For a formula "=A" with result "5" and no format the output is "5<EQU "
                        ' plus the encoded formula plus ">".
                        e = CellEval(celText, nColIndex, nRowIndex, 0)
                        '현재 셀에 대한 데이터 입력결과를 기억

                        ce(nColIndex, nRowIndex) = e
                    Else
                        '결과가 있으면
                        '구한결과를 가져오기
                        e = ce(nColIndex, nRowIndex)
                    End If
                    '포맷이 없으면
                    If Len(f) = 0 Then
                        CellTextEqu = e & "<EQU " & EncodeEqu(celText) & ">"
                    Else
                        ' With format f the same cell becomes "<FORMAT f>[5]<EQU ...>": the value
                        ' sits in brackets after the format tag.
                        CellTextEqu = "<FORMAT " & f & ">[" & e & "]<EQU " & EncodeEqu(celText) & ">"
                    End If
                Else
                    '첫글자가 =로 시작하지않을때
                    If Len(f) = 0 Then
                        CellTextEqu = celText
                    Else
                        '첫글자가 부등호로 시작되면
                        If IsStartWithLessThan(celText) Then
                            ' When IsStartWithLessThan is True, the text is passed through without
                            ' a FORMAT wrapper even though a format is set.
                            CellTextEqu = celText
                        Else
                            CellTextEqu = "<FORMAT " & f & ">[" & celText & "]"
                        End If
                    End If
                End If
            End If
        End Get

	End Property

    ''' <summary>
    ''' Reads and writes dInfo only while InfoString is True; otherwise the getter returns Nothing
    ''' and the setter does nothing.
    ''' </summary>
    Public Property CellInfo(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As String
        Get
            On Error Resume Next
            If InfoString = True Then
                CellInfo = dInfo(nColIndex, nRowIndex)
            End If
        End Get
        Set(ByVal Value As String)
            If InfoString = True Then
                dInfo(nColIndex, nRowIndex) = Value
            End If
        End Set
	End Property

    ''' <summary>
    ''' The style accessors below work only in table mode. Their getters use Resume Next, but their
    ''' setters have no handler, so an index out of range throws on write.
    ''' </summary>
    Public Property CellBold(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As Boolean
        Get
            On Error Resume Next
            If bTableMode = True Then
                CellBold = dBold(nColIndex, nRowIndex)
            End If
        End Get
        Set(ByVal Value As Boolean)
            If bTableMode = True Then
                dBold(nColIndex, nRowIndex) = Value
            End If
        End Set
	End Property

    Public Property CellItalic(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As Boolean
        Get
            On Error Resume Next
            If bTableMode = True Then
                CellItalic = dItalic(nColIndex, nRowIndex)
            End If
        End Get
        Set(ByVal Value As Boolean)
            If bTableMode = True Then
                dItalic(nColIndex, nRowIndex) = Value
            End If
        End Set
	End Property

    Public Property CellColor(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As String
        Get
            On Error Resume Next
            If bTableMode = True Then
                CellColor = dColor(nColIndex, nRowIndex)
            End If
        End Get
        Set(ByVal Value As String)
            If bTableMode = True Then
                dColor(nColIndex, nRowIndex) = Value
            End If
        End Set
	End Property

    Public Property CellFmt(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As String
        Get
            On Error Resume Next
            If bTableMode = True Then
                CellFmt = dFormat(nColIndex, nRowIndex)
            End If

        End Get
        Set(ByVal Value As String)
            If bTableMode = True Then
                dFormat(nColIndex, nRowIndex) = Value
            End If
        End Set
	End Property

	''' <summary>
	''' Scans the rules from last to first, so the most recently added rule covering the cell wins.
	''' Its string is left in sCondStyle for the caller, and the result is True; with no match it
	''' returns False and sCondStyle is unchanged.
	''' </summary>
	Private Function CellHasCondStyle(ByVal nColIndex As Integer, ByVal nRowIndex As Integer) As Boolean
		Dim i As Integer

		'범위체크
		If nStyle > 0 Then
			For i = nStyle - 1 To 0 Step -1
				' A non-zero PtInRect result means the column and row fall inside the rule's
				' rectangle.
				If PtInRect(cStyle(i).imin, nColIndex, nRowIndex) <> 0 Then
					sCondStyle = cStyle(i).s
					CellHasCondStyle = True
					Exit For
				End If
			Next
		End If
	End Function

	''' <summary>
	''' Turns each double-quoted literal into an identifier and copies all other characters
	''' unchanged. x flags whether the scan is inside quotes.
	''' </summary>
	Private Function ConvertVarName(ByVal s As String) As String
		Dim i As Integer
		Dim sc As String
		Dim x As Integer
		Dim y As String
		Dim str As String
		For i = 1 To Len(s)
			sc = Mid(s, i, 1)
            If sc = """" Then
				If x = 0 Then
					' An opening quote starts the name with "C".
					str = "C"
				Else
                    ' The closing quote appends at most the first 14 characters of the name, so
                    ' long literals are cut short.
                    y = y & Strings.Left(str, 14)
				End If
				x = 1 - x
			Else
				If x = 0 Then
                    y = y & sc
				Else
                    ' Each character inside the quotes adds the hex of its code: AscW("A") is 65,
                    ' and Hex of "65" gives "41", so the literal "AB" becomes C4142.
                    str = str & Hex(CStr(AscW(sc)))
				End If
			End If
		Next 

        ConvertVarName = y
	End Function

	''' <summary>
	''' sCond is consumed by GetParam as alternating condition and style-list pairs. The three
	''' outputs are reset first, so no match leaves plain, non-bold and non-italic.
	''' </summary>
	Private Sub GetConditionalStyle(ByVal sCond As String, ByVal m As String, ByRef bBold As Boolean, ByRef bItalic As Boolean, ByRef sColor As String)
		Dim odd As String
		Dim ss As String
		Dim sx As String
		bBold = False
		bItalic = False
		sColor = Nothing

		'값이면
		If IsNumeric(m) Then
            ' A numeric cell value is bound to the variable X, so a condition such as X>10 is
            ' evaluated by Eval against this cell.
            NumSet("X", m)
			' Do...Loop While runs at least once and keeps taking pairs until sCond is used up.
			Do 
                odd = GetParam(sCond)
                ss = GetParam(sCond)
                If Eval(odd).Real <> 0 Then
					Do 
                        ' Style tokens are comma-separated. Bold and italic flags only accumulate,
                        ' while any other token is taken as the color, so the last matching color
                        ' wins.
                        sx = GetParamComma(ss)
                        Select Case sx
                            Case "B", "BOLD"
                                bBold = True
                            Case "I", "ITALIC"
                                bItalic = True
                            Case "BI", "BOLDITALIC"
                                bBold = True
                                bItalic = True
                            Case Else
                                sColor = sx
                        End Select

					Loop While Len(ss) <> 0
				End If
			Loop While Len(sCond) <> 0

			'문자이면
        ElseIf Len(m) Then
            ' X and X00VQO get the same number, so after the replacement below a comparison of X
            ' with the cell's own quoted text compares equal values.
            NumSet("X", 17976418)
            NumSet("X00VQO", 17976418)
            Do
                ' The cell's quoted text is replaced by X00VQO first; any other quoted literal is
                ' then turned into a C-prefixed name by ConvertVarName before Eval.
                odd = ConvertVarName(Replace(GetParam(sCond), Chr(34) & m & Chr(34), "X00VQO"))
                ss = GetParam(sCond)
                If Eval(odd).Real <> 0 Then
                    Do
                        sx = GetParamComma(ss)
                        Select Case sx
                            Case "B", "BOLD"
                                bBold = True
                            Case "I", "ITALIC"
                                bItalic = True
                            Case "BI", "BOLDITALIC"
                                bBold = True
                                bItalic = True
                            Case Else
                                sColor = sx
                        End Select
                    Loop While Len(ss) <> 0
                End If
            Loop While Len(sCond) <> 0
        End If

	End Sub

    ''' <summary>
    ''' Alignment applies in text mode, including table mode; outside it the getter returns 0 and
    ''' the setter does nothing.
    ''' </summary>
    Public Property CellAlign(ByVal nRowIndex As Integer, ByVal nColIndex As Integer) As Short
        Get
            On Error Resume Next
            If bTextMode = True Then
                CellAlign = dAlign(nColIndex, nRowIndex)
            End If
        End Get
        Set(ByVal Value As Short)
            If bTextMode = True Then
                'info에 Align 적용
                dAlign(nColIndex, nRowIndex) = Value
            End If
        End Set
	End Property


    ''' <summary>
    ''' Returns the alignment shared by every selected cell, or -1 when the range is mixed or the
    ''' sheet is not in text mode. For a 2x2 selection holding 1, 1, 1 and 2, it returns -1.
    ''' </summary>
    Public Property SelAlign() As Short
        Get
            Dim c As Integer
            Dim r As Integer
            Dim minColIndex As Integer
            Dim minRowIndex As Integer
            Dim maxColIndex As Integer
            Dim maxRowIndex As Integer
            Dim alignment As Short
        'text모드 아니면
        If bTextMode = False Then
            SelAlign = -1
            Exit Property
        End If
        '범위설정
        GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
        '전체적으로 동일 속성이면 속성값 반환
        alignment = dAlign(minColIndex, minRowIndex)

        For r = minRowIndex To maxRowIndex
            For c = minColIndex To maxColIndex
                If dAlign(c, r) <> alignment Then
                    SelAlign = -1
                    Exit Property
                End If
            Next
        Next

        SelAlign = alignment
        End Get

        Set(ByVal Value As Short)
            ' The setter writes the same alignment into every selected cell and then redraws once.
            Dim c As Integer
            Dim r As Integer
            Dim minColIndex As Integer
            Dim minRowIndex As Integer
            Dim maxColIndex As Integer
            Dim maxRowIndex As Integer
            'text모드 아니면
            If bTextMode = False Then
                Exit Property
            End If

        'range계산
        GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
        'alignment설정
        For r = minRowIndex To maxRowIndex
            For c = minColIndex To maxColIndex
                dAlign(c, r) = Value
            Next
        Next
        'sheet다시그리기
        UpdateSheet()
        End Set

	End Property


	''' <summary>
	''' SelDifferent is set True before the scan and cleared only if every cell matches. Both a
	''' mixed range and a range with an empty format return "", and SelDifferent tells them apart.
	''' </summary>
	Public Property SelFormat() As String
		Get
			Dim c As Integer
			Dim r As Integer
			Dim minColIndex As Integer
			Dim minRowIndex As Integer
			Dim maxColIndex As Integer
			Dim maxRowIndex As Integer
			Dim s As String

			'table모드 아니면
			If bTableMode = False Then
				' Outside table mode, SelDifferent is left as it was.
				SelFormat = ""
				Exit Property
			End If
			'범위설정
			GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
			'전체적으로 동일 속성이면 속성값 반환
			s = dFormat(minColIndex, minRowIndex)

            SelDifferent = True
			For r = minRowIndex To maxRowIndex
				For c = minColIndex To maxColIndex
                    If dFormat(c, r) <> s Then
						SelFormat = ""
						Exit Property
                    End If
				Next 
			Next 
            SelDifferent = False

			SelFormat = s

        End Get
        Set(ByVal Value As String)
        ' Outside table mode the format is not written and the sheet is not redrawn.
        Dim c As Integer
        Dim r As Integer
        Dim minColIndex As Integer
        Dim minRowIndex As Integer
        Dim maxColIndex As Integer
        Dim maxRowIndex As Integer
        'table모드이면
        If bTableMode = True Then
            'range계산
            GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
            'format설정
            For r = minRowIndex To maxRowIndex
                For c = minColIndex To maxColIndex
                    dFormat(c, r) = Value
                Next
            Next
            'sheet다시그리기
            UpdateSheet()
        End If
        End Set
	End Property


	''' <summary>
	''' On a mixed range the getter exits with SelDifferent True and returns False; outside table
	''' mode it returns False and leaves SelDifferent unchanged.
	''' </summary>
	Public Property SelBold() As Boolean
		Get
			Dim c As Integer
			Dim r As Integer
			Dim minColIndex As Integer
			Dim minRowIndex As Integer
			Dim maxColIndex As Integer
			Dim maxRowIndex As Integer
			Dim bBold As Boolean

			'step모드
			If bTableMode = True Then
				'구하고자하는 범위지정
				GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
				'전체적으로 동일 속성이면 속성값반환
				bBold = dBold(minColIndex, minRowIndex)

                SelDifferent = True
				For r = minRowIndex To maxRowIndex
					For c = minColIndex To maxColIndex
                        If dBold(c, r) <> bBold Then
							Exit Property
                        End If
					Next 
				Next 
                SelDifferent = False

				SelBold = bBold
			End If
        End Get
        Set(ByVal Value As Boolean)
        '범위설정
        Dim c As Integer
        Dim r As Integer
        Dim minColIndex As Integer
        Dim minRowIndex As Integer
        Dim maxColIndex As Integer
        Dim maxRowIndex As Integer
        ' The setter also updates the open editor's font so it matches the cells.
        Dim f As FontStyle
        'table모드이면
        If bTableMode = True Then
            GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)

            For r = minRowIndex To maxRowIndex
                For c = minColIndex To maxColIndex
                    dBold(c, r) = Value
                Next
            Next
            'Text가 보이면
            If Text1.Visible = True Then
                ' Or adds Bold and Xor then removes it when Value is False; for an Italic font,
                ' setting False gives Bold|Italic, then Italic.
                f = Text1.Font.Style Or FontStyle.Bold
                If Value = False Then
                    f = f Xor FontStyle.Bold
                End If
                ' A new Font is built from the old one with the changed style, because a Font's
                ' style cannot be changed in place.
                Text1.Font = New System.Drawing.Font(Text1.Font, f)
            End If
            UpdateSheet()
        End If
        End Set
	End Property


    ''' <summary>
    ''' Same pattern as SelBold, applied to the italic array and the editor's Italic flag.
    ''' </summary>
    Public Property SelItalic() As Boolean
        Get
            Dim c As Integer
            Dim r As Integer
            Dim minColIndex As Integer
            Dim minRowIndex As Integer
            Dim maxColIndex As Integer
            Dim maxRowIndex As Integer
            Dim bItalic As Boolean
            'table모드이면
            If bTableMode = True Then
                'set range
                GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
                bItalic = dItalic(minColIndex, minRowIndex)

                SelDifferent = True
                For r = minRowIndex To maxRowIndex
                    For c = minColIndex To maxColIndex
                        If dItalic(c, r) <> bItalic Then
                            Exit Property
                        End If
                    Next
                Next
            SelDifferent = False
            SelItalic = bItalic
            End If
        End Get
        Set(ByVal Item As Boolean)
        Dim c As Integer
        Dim r As Integer
        Dim minColIndex As Integer
        Dim minRowIndex As Integer
        Dim maxColIndex As Integer
        Dim maxRowIndex As Integer
        Dim f As FontStyle
        'table모드이면
        If bTableMode = True Then
        'get range
        GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
            For r = minRowIndex To maxRowIndex
                For c = minColIndex To maxColIndex
                    dItalic(c, r) = Item
                Next
            Next
        'text가 visible이면
        If Text1.Visible = True Then
            ' Or then Xor, as in SelBold: Item False yields the editor's current style without
            ' Italic.
            f = Text1.Font.Style Or FontStyle.Italic
            If Item = False Then
                f = f Xor FontStyle.Italic
            End If
            Text1.Font = New System.Drawing.Font(Text1.Font, f)
        End If
        UpdateSheet()
        End If
        End Set
	End Property

    ''' <summary>
    ''' Like SelFormat, "" is returned both for a mixed range and for a range with an empty color,
    ''' and SelDifferent tells them apart.
    ''' </summary>
    Public Property SelColor() As String
        Get
            Dim c As Integer
            Dim r As Integer
            Dim minColIndex As Integer
            Dim minRowIndex As Integer
            Dim maxColIndex As Integer
            Dim maxRowIndex As Integer
            Dim s As String
            'table모드 아니면
            If bTableMode = False Then
                SelColor = ""
                Exit Property
            End If
            '범위설정
            GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
            '전체적으로 동일 속성이면 속성값 반환
            s = dColor(minColIndex, minRowIndex)

            SelDifferent = True
            For r = minRowIndex To maxRowIndex
                For c = minColIndex To maxColIndex
                    If dColor(c, r) <> s Then
                        SelColor = ""
                        Exit Property
                    End If
                Next
            Next
            SelDifferent = False

            SelColor = s

        End Get

        Set(ByVal Value As String)
            Dim c As Integer
            Dim r As Integer
            Dim minColIndex As Integer
            Dim minRowIndex As Integer
            Dim maxColIndex As Integer
            Dim maxRowIndex As Integer
            'table모드 아니면
            If bTableMode = False Then
                Exit Property
            End If
            '범위설정
            GetRange(minColIndex, minRowIndex, maxColIndex, maxRowIndex, False)
            'color설정
            For r = minRowIndex To maxRowIndex
                For c = minColIndex To maxColIndex
                    dColor(c, r) = Value
                Next
            Next
            'text가 보이면
            If Text1.Visible = True Then
                ' The color name is turned into an OLE color by ColorByName and then converted to
                ' a .NET Color for the editor's text.
                Text1.ForeColor = ColorTranslator.FromOle(ColorByName(Value))
            End If
            'sheet다시그리기
            UpdateSheet()

        End Set

	End Property



    ''' <summary>
    ''' While the editor is visible, Value is its text. Otherwise it is the active cell at the
    ''' selection end, read from dt or dv by mode.
    ''' </summary>
    Public Property Value() As Object
        Get
            On Error Resume Next
            If Text1.Visible = True Then
                Value = Text1.Text
            ElseIf bTextMode = True Then 'table
                Value = dt(nSelEndX, nSelEndY)
            Else
                Value = dv(nSelEndX, nSelEndY)
            End If
        End Get
        Set(ByVal Value As Object)
            On Error Resume Next
            Dim posX As Integer
            Dim posY As Integer
            Dim stepX As Integer
            ' The step signs let the loops run from start to end in either direction, for example
            ' start column 5 and end column 2 gives step -1, visiting 5, 4, 3, 2.
            If nSelEndX >= nSelStartX Then
                stepX = 1
            Else
                stepX = -1
            End If
            Dim stepY As Integer
            If nSelEndY >= nSelStartY Then
                stepY = 1
            Else
                stepY = -1
            End If
            ' While editing, only the editor text changes and the sheet is not redrawn.
            If Text1.Visible = True Then
                Text1.Text = Value
            Else
                If bTextMode = True Then 'table
                    For posY = nSelStartY To nSelEndY Step stepY
                        For posX = nSelStartX To nSelEndX Step stepX
                            ' The same value goes into every selected cell, and each one is marked
                            ' NORMAL.
                            dt(posX, posY) = Value
                            de(posX, posY) = CellState.NORMAL
                        Next posX
                    Next posY
                Else
                    For posY = nSelStartY To nSelEndY Step stepY
                        For posX = nSelStartX To nSelEndX Step stepX
                            dv(posX, posY) = Value
                            de(posX, posY) = CellState.NORMAL
                        Next posX
                    Next posY
                End If
                UpdateSheet()
            End If
        End Set
	End Property

    ''' <summary>
    ''' The active cell is the selection end, not its start.
    ''' </summary>
    Public ReadOnly Property RowIndex() As Integer
        Get
            RowIndex = nSelEndY
        End Get
	End Property

	''' <summary>
	''' Holds one string per column in cStrs. An index at or past nColCount, or a missing cStrs,
	''' reads as "" and ignores writes.
	''' </summary>
	Public Property ColStrs(ByVal nIndex As Integer) As String
		Get
			If Not cStrs Is Nothing Then
				If nIndex < nColCount Then
					ColStrs = cStrs(nIndex)
				Else
					ColStrs = ""
				End If
			Else
				ColStrs = ""
			End If
        End Get
        Set(ByVal Value As String)
            If Not cStrs Is Nothing Then
                If nIndex < nColCount Then
                    cStrs(nIndex) = Value
                End If
        End If
    End Set
	End Property

    Public ReadOnly Property ColIndex() As Integer
        Get
            ColIndex = nSelEndX
        End Get
	End Property

    ''' <summary>
    ''' Abs makes a reversed selection count the same: start row 7 and end row 4 gives 4 rows.
    ''' </summary>
    Public ReadOnly Property SelRowCount() As Integer
        Get
            SelRowCount = Math.Abs(nSelEndY - nSelStartY) + 1
        End Get
	End Property

    Public ReadOnly Property SelColCount() As Integer
        Get
            SelColCount = Math.Abs(nSelEndX - nSelStartX) + 1
        End Get
	End Property

	''' <summary>
	''' Wraps the control's Cursor.
	''' </summary>
	Public Property MousePointer() As System.Windows.Forms.Cursor
		Get
            MousePointer = MyBase.Cursor
        End Get
        Set(ByVal Value As System.Windows.Forms.Cursor)
            MyBase.Cursor = Value
        End Set
	End Property

	''' <summary>
	''' The add-columns menu item calls AddColumns with False.
	''' </summary>
	Public Sub MenuAddCols_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAddCols.Click
		AddColumns(False)
	End Sub

End Class
#End Region
