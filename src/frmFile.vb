''' <summary>
''' Loads numeric data from a file or from clipboard text, lets the user choose how it is split into
''' series, and checks axis limits and transforms before the dialog closes with OK. Text is parsed
''' into a flat row-major value array plus a parallel presence-flag array. Binary files are read
''' whole and converted to Single. Both paths end in a layout routine that fills the shared arrays
''' ptsTemp and pteTemp, indexed series first and point second. Reading is lazy: CheckMinMax, OKTask
''' and cmdSheet_Click read only when bAlreadyRead is false, and a True result stored in bCannotRead
''' signals a failed or cancelled read. After a read, PickupLast and DoSwapXandY reshape the arrays
''' in place, so changing the data type, the series count or conflicting options resets bAlreadyRead
''' to force a fresh read.
''' </summary>
Public Class frmFile
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Path of the data file that ReadFile opens; it is used only in file mode, which is when the
    ''' data type combo is enabled.
    ''' </summary>
    Public ReadFileName As String
    Public Centered As Boolean
    Public DataWidth As Single
    Public DataHeight As Single
    Public AxisCopied As Boolean
    Public IsOK As Boolean 'フォームがダイアログボックスとして表示された時、OKで終わったか否か
    ''' <summary>
    ''' When True, SetData2Array2 skips the orientation prompt and lays the grid out as column data,
    ''' unless a last-series clipboard choice is in force.
    ''' </summary>
    Public DontCare As Boolean
    ''' <summary>
    ''' Set once DoSwapXandY has exchanged the first two series, so later calls on the same data do
    ''' not swap them back. It is cleared whenever bAlreadyRead is set to False and after a
    ''' successful reload from the data sheet.
    ''' </summary>
    Public pSwapXandY As Boolean
    ''' <summary>
    ''' Backing store for bAlreadyRead. True means ptsTemp and pteTemp hold data read from the
    ''' current source with the current settings.
    ''' </summary>
    Private pAlreadyRead As Boolean
    ''' <summary>
    ''' True after the data sheet has been shown for the current data; it makes cmdSheet_Click ask
    ''' before re-reading, so sheet edits are not dropped without warning.
    ''' </summary>
    Private bAlreadyShow As Boolean
    ''' <summary>
    ''' Result of the last read attempt. True when the read failed or the user cancelled; this makes
    ''' CheckMinMax, OKTask and cmdSheet_Click stop.
    ''' </summary>
    Private bCannotRead As Boolean
    ''' <summary>
    ''' Set by ReadClipboard in last-series mode for column data. Text2Single then converts only the
    ''' first kept field and the last field of each line.
    ''' </summary>
    Private bUseLastCol As Boolean
    ''' <summary>
    ''' Row counterpart of bUseLastCol. Only the first and last text lines are parsed, the lines
    ''' between become vacant entries, and SetData2Array2 treats each line as a series.
    ''' </summary>
    Private bUseLastRow As Boolean

    ''' <summary>
    ''' Overloads of the kernel32 block copy with typed ByRef parameters, so a value and the first
    ''' element of a byte array can be copied into each other. The big-endian helpers use them to
    ''' reach the raw bytes of Short, Integer, Single and Double values.
    ''' </summary>
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Single, ByRef lpSrc As Single, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Short, ByRef lpSrc As Short, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Byte, ByRef lpSrc As Short, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Short, ByRef lpSrc As Byte, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Byte, ByRef lpSrc As Integer, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Integer, ByRef lpSrc As Byte, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Byte, ByRef lpSrc As Single, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Single, ByRef lpSrc As Byte, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Byte, ByRef lpSrc As Double, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Double, ByRef lpSrc As Byte, ByVal nBytes As Integer)

    ''' <summary>
    ''' Builds the dialog, fills the three combo boxes and restores saved settings. The settings
    ''' part runs under On Error Resume Next, so a missing or malformed registry value just leaves
    ''' that control as the designer set it.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        With Me.cmbDataType.Items
            ' Entry order is the index contract. Index 0 is text, 1 to 4 are little-endian Short,
            ' Integer, Single and Double, and 5 to 8 are the same four types in big-endian,
            ' matching the Select Case in OpenBinary.
            .Add("テキストファイル")
            .Add("バイナリ 2バイト 整数型")
            .Add("バイナリ 4バイト 長整数型")
            .Add("バイナリ 4バイト 単精度 浮動小数点型")
            .Add("バイナリ 8バイト 倍精度 浮動小数点型")
            .Add("バイナリ 2バイト 整数型 (big endian)")
            .Add("バイナリ 4バイト 長整数型 (big endian)")
            .Add("バイナリ 4バイト 単精度 浮動小数点型 (big endian)")
            .Add("バイナリ 8バイト 倍精度 浮動小数点型（big endian）")
        End With

        With Me.cmbXModify.Items
            ' The first entry is the no-transform value that OKTask, CheckLogX and CheckLogY
            ' compare the combo text against. The others are expressions that OKTask evaluates
            ' with X bound to each limit.
            .Add("なし")
            .Add("log10(x)")
            .Add("log(x)")
            .Add("10^x")
            .Add("exp(x)")
            .Add("sqr(x)")
        End With
        Me.cmbXModify.SelectedIndex = 0

        With Me.cmbYModify.Items
            ' Same layout for Y. CheckMinMax upper-cases the text and matches the log entries with
            ' the LOG(* and LOG10(* patterns.
            .Add("なし")
            .Add("log10(y)")
            .Add("log(y)")
            .Add("10^y")
            .Add("exp(y)")
            .Add("sqr(y)")
        End With
        Me.cmbYModify.SelectedIndex = 0

        On Error Resume Next
        ' The saved UseStyle value is assigned directly to Checked; the default of 1 turns style
        ' use on when nothing is stored.
        Me.chkUseSettings.Checked = GetSetting("メタファイル コンポーザ", "FormSettings", "UseStyle", 1)
        If GetSetting("メタファイル コンポーザ", "FormSettings", "ReadColumn", True) Then
            Me.optReadType(0).Checked = True
        Else
            Me.optReadType(1).Checked = True
        End If
        ' Val turns a non-numeric stored value into 0, which selects text mode.
        Me.cmbDataType.SelectedIndex = Val(GetSetting("メタファイル コンポーザ", "FormSettings", "FileDataType", 0))

    End Sub

    ''' <summary>
    ''' Presents the two read-direction radio buttons as an indexed pair: any index above 0 returns
    ''' the second button, and anything else returns the first. Index 0 is the series-major layout
    ''' that FormClosing stores as ReadColumn=True.
    ''' </summary>
    Default Public ReadOnly Property optReadType(ByVal nIndex As Integer) As System.Windows.Forms.RadioButton
        Get
            Dim rb As System.Windows.Forms.RadioButton
            If nIndex > 0 Then
                rb = optReadType_1
            Else
                rb = optReadType_0
            End If
            Return rb
        End Get
    End Property

    ''' <summary>
    ''' Public setter that also sets bAlreadyShow. Resetting it from outside therefore forgets that
    ''' the data sheet was shown, and it clears the swap flag through bAlreadyRead.
    ''' </summary>
    Public Property AlreadyRead() As Boolean
        Get
            Return bAlreadyRead
        End Get
        Set(ByVal value As Boolean)
            bAlreadyRead = value
            bAlreadyShow = value
        End Set
    End Property

    ''' <summary>
    ''' Internal read flag. Setting it to False also clears pSwapXandY, because a fresh read brings
    ''' back unswapped series and DoSwapXandY must be allowed to swap again.
    ''' </summary>
    Public Property bAlreadyRead() As Boolean
        Get
            Return pAlreadyRead
        End Get
        Set(ByVal value As Boolean)
            pAlreadyRead = value
            If Not value Then
                pSwapXandY = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bit 1 of the mask makes CheckMinMax write the computed X range into the X limit boxes; the Y
    ''' button passes bit 2.
    ''' </summary>
    Private Sub cmdMinMaxX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMinMaxX.Click
        CheckMinMax(1)
    End Sub
    Private Sub cmdMinMaxY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMinMaxY.Click
        CheckMinMax(2)
    End Sub

    ''' <summary>
    ''' Reads data if needed, applies PickupLast and DoSwapXandY, then scans ptsTemp for the X and Y
    ''' ranges, skipping cells whose pteTemp flag is not positive. Returns True only when both
    ''' ranges pass the log-transform check. nFillTextBox is a bit mask (1 = X boxes, 2 = Y boxes);
    ''' OKTask passes 0, which checks without touching the boxes. A runtime error shows a message
    ''' and returns False.
    ''' </summary>
    Private Function CheckMinMax(Optional ByVal nFillTextBox As Integer = 0) As Boolean
        On Error GoTo AbortError
        If Not bAlreadyRead Then
            ' An enabled data type combo means file mode; otherwise the data comes from the
            ' clipboard.
            If Me.cmbDataType.Enabled Then
                bCannotRead = ReadFile()
            Else
                bCannotRead = ReadClipboard()
            End If
            If Not bCannotRead Then
                bAlreadyRead = True
            End If
        End If
        If bCannotRead Then
            Exit Function
        End If
        PickupLast()
        Dim xd As Integer, yd As Integer
        ' xp is the last series index and yp the last point index, because ptsTemp is indexed
        ' series first.
        Dim xp As Integer = UBound(ptsTemp, 1)
        Dim yp As Integer = UBound(ptsTemp, 2)
        ' An odd series count with a swap requested stops here, and the result stays False.
        If DoSwapXandY() Then
            Exit Function
        End If
        Dim xmin As Single, xmax As Single, ymin As Single, ymax As Single
        Dim sx As Integer, nx As Integer
        Dim st As Integer = 1
        Dim tx As String
        Dim bErrX As Boolean, bErrY As Boolean
        ' Without XY plotting, or with only one series, X is the point index, so the range is 0 to
        ' yp and every series counts as Y data. For example, 4 points give xmin=0 and xmax=3.
        If Not Me.chkXYPlot.Checked Or xp = 0 Then
            xmin = 0
            xmax = yp
            sx = 0
            nx = xp + 1
        Else
            ' With XY plotting, series 0 holds X values and only flagged points widen the range.
            ' Series 1 onward are Y data, which gives sx=1 and nx=xp.
            xmin = ptsTemp(0, 0)
            xmax = xmin
            For xd = 0 To yp
                If pteTemp(0, xd) > 0 Then
                    If ptsTemp(0, xd) < xmin Then
                        xmin = ptsTemp(0, xd)
                    End If
                    If ptsTemp(0, xd) > xmax Then
                        xmax = ptsTemp(0, xd)
                    End If
                End If
            Next
            sx = 1
            nx = xp
        End If
        tx = Trim(UCase(Me.cmbXModify.Text))
        ' Log transforms need strictly positive X, so a minimum of 0 or below rejects them before
        ' any limit box is written.
        If xmin <= 0 AndAlso (tx Like "LOG(*" Or tx Like "LOG10(*") Then
            GMsgBox("Xデータが0以下の値を含むとき、X軸に対数変換は適用できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Me.cmbXModify.Focus()
            CheckMinMax = False
            Exit Function
        End If
        ' Error-bar series are kept out of the Y scan. With chkErrAft, the Y series count nx is
        ' divided by 3 (X and Y errors) or by 2 (one of them), so only the leading block is
        ' scanned. Otherwise a stride st of 3 or 2 skips the error series. Example: seven series
        ' in XY mode with both errors give nx=6; chkErrAft scans series 1 and 2, and the stride
        ' case scans series 1 and 4.
        If Me.chkErrBars.CheckState = CheckState.Checked Then
            bErrX = Not frmErrorBar.optBarX(0).Checked
            bErrY = Not frmErrorBar.optBarY(0).Checked
            If frmErrorBar.chkErrAft.Checked Then
                If bErrX And bErrY Then
                    nx = CInt2(Int(nx / 3))
                ElseIf bErrX Or bErrY Then
                    nx = CInt2(Int(nx / 2))
                End If
            ElseIf bErrX And bErrY Then
                st = 3
            ElseIf bErrX Or bErrY Then
                st = 2
            End If
        End If
        ' ymin and ymax start from the first point of the first Y series and are then widened by
        ' every flagged cell in the scanned series.
        ymin = ptsTemp(sx, 0)
        ymax = ymin
        For xd = sx To sx + (nx - 1) Step st
            For yd = 0 To yp
                If pteTemp(xd, yd) > 0 Then
                    If ptsTemp(xd, yd) > ymax Then
                        ymax = ptsTemp(xd, yd)
                    End If
                    If ptsTemp(xd, yd) < ymin Then
                        ymin = ptsTemp(xd, yd)
                    End If
                End If
            Next
        Next
        tx = Trim(UCase(Me.cmbYModify.Text))
        If ymin <= 0 AndAlso (tx Like "LOG(*" Or tx Like "LOG10(*") Then
            GMsgBox("Yデータが0以下の値を含むとき、Y軸に対数変換は適用できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Me.cmbYModify.Focus()
            CheckMinMax = False
            Exit Function
        End If
        ' Limits are written only after both the X and Y checks pass, so a rejected transform
        ' leaves all four boxes unchanged.
        If (nFillTextBox And 1) > 0 Then
            Me.txtLimX1.Text = CStr(xmin)
            Me.txtLimX2.Text = CStr(xmax)
        End If
        If (nFillTextBox And 2) > 0 Then
            Me.txtLimY1.Text = CStr(ymin)
            Me.txtLimY2.Text = CStr(ymax)
        End If
        CheckMinMax = True
        Exit Function
' Runtime errors in the scan, such as calling UBound on an unset ptsTemp, end here with the result
' left False.
AbortError:
        GMsgBox(Err.Description & "<BR>データが正常に読み込まれていない可能性があります。", MsgBoxStyle.Exclamation, "", Nothing, 0)
        Exit Function
    End Function

    ''' <summary>
    ''' Reads ReadFileName into ptsTemp and pteTemp as the data type combo says. Returns True when
    ''' the data cannot be used: the text layout prompt was cancelled, a Double exceeded Single
    ''' range, or an exception occurred. False means success.
    ''' </summary>
    Private Function ReadFile() As Boolean
        On Error GoTo AbortError
        Me.Cursor = Cursors.WaitCursor
        If Me.cmbDataType.SelectedIndex = 0 Then
            If OpenText(ReadFileName) Then
                Me.Cursor = Cursors.Default
                ReadFile = True
                Exit Function
            End If
        ElseIf OpenBinary(ReadFileName) = 1 Then
            Me.Cursor = Cursors.Default
            GMsgBox("倍精度浮動小数点型の値が単精度浮動小数点型の範囲を超えているので読み込めません。<BR>メタファイルコンポーザの頂点座標の有効範囲は単精度浮動小数点型の範囲（-3.402823×10<SUP>38</SUP>～3.402823×10<SUP>38</SUP>）です。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            ReadFile = True
            Exit Function
        End If
        Me.Cursor = Cursors.Default
        Exit Function
AbortError:
        Me.Cursor = Cursors.Default
        ' Reset closes every file opened with FileOpen, so a handle left open when OpenText or
        ' OpenBinary threw is released.
        Reset()
        GMsgBox("ファイルの読み込みに失敗しました。<BR>" & Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        ReadFile = True
    End Function

    ''' <summary>
    ''' Reads the clipboard text. In last-series mode the user first says whether the text is column
    ''' or row data. The static nLastChoice keeps a nonzero value left by ChooseBoxCheck, and later
    ''' reads then reuse the previous bUseLastCol and bUseLastRow without asking. Cancelling returns
    ''' True, the same failure value as a parse error.
    ''' </summary>
    Private Function ReadClipboard() As Boolean
        Static nLastChoice As Integer
        If Me.chkLast.Checked Then
            If nLastChoice = 0 Then
                bUseLastCol = False
                bUseLastRow = False
                Select Case ChooseBoxCheck("", "", nLastChoice, "列データとして読み込む(&C)*|同じ系列のデータが縦に並ぶ", "行データとして読み込む(&R)|同じ系列のデータが横に並ぶ", "キャンセル#")
                    Case 0
                        bUseLastCol = True
                    Case 1
                        bUseLastRow = True
                    Case Else
                        Return True
                End Select
            End If
        Else
            ' Leaving last-series mode forgets the remembered choice and both flags, so normal
            ' parsing applies.
            nLastChoice = 0
            bUseLastCol = False
            bUseLastRow = False
        End If
        Return ReadClipboardText(Trim(Clipboard.GetText()), False, 0, 0)
    End Function

    ''' <summary>
    ''' Parses delimited text into row-major dd and de arrays and returns SetData2Array2's result,
    ''' which is True on cancel. If parsing throws or finds no rows or columns, control falls
    ''' through to ReadError. That path shows a preview of the clipboard and may retry with rows and
    ''' columns skipped, returning the retry's result; otherwise it returns True.
    ''' </summary>
    Public Function ReadClipboardText(ByVal tx As String, Optional ByVal bRetry As Boolean = False, Optional ByVal nSkipRows As Integer = 0, Optional ByVal nSkipCols As Integer = 0) As Boolean
        Dim dlm As String
        Dim dd() As Single
        Dim de() As Short
        Dim nd As Integer, nRows As Integer, nCols As Integer, nSkipR As Integer, nSkipC As Integer
        On Error GoTo ReadError
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim ln As String, sl As String
        Dim p As Integer, q As Integer
        ' Each skipped header line is cut off up to its CRLF. If the text runs out of line breaks,
        ' the rest is kept as it is.
        If nSkipRows > 0 Then
            For p = 1 To nSkipRows
                q = InStr(tx, vbCrLf)
                If q = 0 Then
                    Exit For
                End If
                tx = Mid(tx, q + 2)
            Next
        End If
        ' The delimiter is tab, then comma, then semicolon; the first one present anywhere in the
        ' text wins. For example, '1;2,3' is split on commas.
        If InStr(tx, vbTab) > 0 Then
            dlm = vbTab
        ElseIf InStr(tx, ",") > 0 Then
            dlm = ","
        ElseIf InStr(tx, ";") > 0 Then
            dlm = ";"
        Else
            ' Space-separated fallback. After RemoveDoubleSpace, spaces next to line breaks are
            ' removed so no line gains an empty first or last field, and the remaining spaces
            ' become tab delimiters. Text with no spaces keeps dlm empty and is read as one value
            ' per line.
            tx = Trim(tx)
            tx = RemoveDoubleSpace(tx)
            If InStr(tx, " " & vbCrLf) > 0 Then
                tx = Replace(tx, " " & vbCrLf, vbCrLf)
            End If
            If InStr(tx, vbCrLf & " ") > 0 Then
                tx = Replace(tx, vbCrLf & " ", vbCrLf)
            End If
            tx = Replace(tx, " ", vbTab)
            If InStr(tx, vbTab) > 0 Then
                dlm = vbTab
            End If
        End If
        ' Trailing line breaks are stripped so the last line is not followed by an empty one.
        Do While Microsoft.VisualBasic.Right(tx, 2) = vbCrLf
            tx = Microsoft.VisualBasic.Left(tx, Len(tx) - 2)
        Loop
        ' Each CRLF-terminated line is parsed into dd and de at the running index nd. nCols ends
        ' as the field count of the last line, so every line is expected to have the same number
        ' of fields.
        If Len(dlm) > 0 Then
            p = 1
            Do
                q = InStr(p, tx, vbCrLf)
                If q <= 0 Then
                    Exit Do
                End If
                ln = Mid(tx, p, q - p)
                ' In row last-series mode, lines after the first only reserve vacant slots, which
                ' keeps the grid rectangular. The final line is parsed normally below.
                If bUseLastRow And p > 1 Then
                    nCols = Text2SingleVacant(ln, dd, de, nd, dlm, 1, nSkipCols)
                Else
                    nCols = Text2Single(ln, dd, de, nd, dlm, 1, nSkipCols)
                End If
                nRows += 1
                p = q + 2
            Loop
            ' The text after the last CRLF is the final line; an empty remainder adds no row.
            ln = Trim(Mid(tx, p))
            If Len(ln) > 0 Then
                nCols = Text2Single(ln, dd, de, nd, dlm, 1, nSkipCols)
                nRows += 1
            End If
        Else
            nCols = 1
            ' With no delimiter, CRLF itself is the separator (length 2). Each line is one value,
            ' and the returned count becomes the row count of a single column.
            nRows = Text2Single(tx, dd, de, nd, vbCrLf, 2, nSkipCols)
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' Zero rows or zero columns is not an exception, but it still falls into ReadError below.
        If nRows > 0 AndAlso nCols > 0 Then
            ReadClipboardText = SetData2Array2(dd, de, nRows, nCols)
            Exit Function
        End If
ReadError:
        ' The preview is built from fresh clipboard text, not from tx, which may already have lost
        ' lines or spaces.
        tx = Trim(My.Computer.Clipboard.GetText())
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' Preview rule: at most five lines, each longer than 51 characters cut to 50 plus an
        ' ellipsis, one more ellipsis when lines remain after the fifth, and the whole preview
        ' capped at 300 characters.
        If Len(tx) > 0 Then
            ln = ""
            p = 1
            Do
                q = InStr(tx, vbCrLf)
                If q = 0 Then
                    sl = tx
                    tx = ""
                Else
                    sl = Microsoft.VisualBasic.Left(tx, q + 1)
                    tx = Mid(tx, q + 2)
                End If
                If Len(sl) > 51 Then
                    sl = Microsoft.VisualBasic.Left(sl, 50) & " …" & vbCrLf
                End If
                ln &= sl
                If Len(tx) = 0 Then
                    Exit Do
                End If
                p += 1
            Loop While p <= 5
            If p > 5 Then
                ln &= "…"
            End If
            If Len(ln) > 300 Then
                ln = Microsoft.VisualBasic.Left(ln, 300) & " …"
            End If
            ' A retry that still fails only shows the preview. A first failure opens frmClipboard
            ' so the user can choose how many rows and columns to skip.
            If bRetry Then
                GMsgBox("クリップボードの内容を数値に変換できません。<BR>数値のみをコピーしてから、やり直してください。<BR 2>(現在の内容)<BR><BKYELLOW>" & ln, MsgBoxStyle.Exclamation, "", Nothing, 0)
            Else
                CenterAlign(frmClipboard, DLG_VERTPOS.DVP_Center)
                With frmClipboard
                    .ShowText = ln
                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If .chkSkipRows.Checked Then
                            nSkipR = CInt(.txtSkipRows.Value)
                        End If
                        If .chkSkipCols.Checked Then
                            nSkipC = CInt(.txtSkipCols.Value)
                        End If
                    End If
                End With
                ' A retry happens only when something is to be skipped. The recursive call passes
                ' bRetry=True, so it cannot open the dialog again.
                If nSkipR > 0 Or nSkipC > 0 Then
                    tx = Trim(My.Computer.Clipboard.GetText())
                    ReadClipboardText = ReadClipboardText(tx, True, nSkipR, nSkipC)
                    Exit Function
                End If
            End If
        Else
            GMsgBox("クリップボードの内容は空白です。", MsgBoxStyle.Exclamation, "", Nothing, 0)
        End If
        ' Every path that reaches this point reports failure.
        ReadClipboardText = True
    End Function

    ''' <summary>
    ''' True when every element from nStartIndex to the end passes IsNumeric. A start index past the
    ''' last element runs no checks and yields True.
    ''' </summary>
    Private Function IsNumericArray(ByVal s() As String, ByVal nStartIndex As Integer) As Boolean
        Dim i As Integer
        For i = nStartIndex To UBound(s)
            If Not IsNumeric(s(i)) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Counts the fields of tx like Text2Single but converts none of them. Each field from
    ''' nSkipCols onward only advances nd, so the slot exists with value 0 and flag 0. Returns the
    ''' field count minus nSkipCols; for 'a,b,c' with nSkipCols 1 it reserves two slots and returns
    ''' 2.
    ''' </summary>
    Private Function Text2SingleVacant(ByRef tx As String, ByRef dd() As Single, ByRef de() As Short, ByRef nd As Integer, ByVal dlm As String, ByVal dlmlen As Integer, ByVal nSkipCols As Integer) As Integer
        Dim p As Integer
        Dim q As Integer = 1
        Dim nc As Integer
        Do
            p = InStr(q, tx, dlm)
            If p <= 0 Then
                Exit Do
            End If
            If nc >= nSkipCols Then
                ' The arrays grow when nd reaches a multiple of 100. At nd=0 they get indexes 0 to
                ' 99, and at nd=100 they grow to 0 to 199, so the slot about to be used always
                ' exists.
                If nd Mod 100 = 0 Then
                    ReDim Preserve dd(nd + 99)
                    ReDim Preserve de(nd + 99)
                End If
                nd += 1
            End If
            nc += 1
            q = p + dlmlen
        Loop
        If nc >= nSkipCols Then
            If nd Mod 100 = 0 Then
                ReDim Preserve dd(nd + 99)
                ReDim Preserve de(nd + 99)
            End If
            nd += 1
        End If
        nc += 1
        Return nc - nSkipCols
    End Function

    ''' <summary>
    ''' Splits tx on dlm (dlmlen characters long) and appends each field from nSkipCols onward to dd
    ''' at index nd. de is set to 1 for a parsed value and left 0 for an empty field, so a vacant
    ''' cell reads as 0 with flag 0. Returns the field count minus nSkipCols. Example: '1,,3' with
    ''' nd=0 gives dd 1,0,3, de 1,0,1, nd=3 and result 3. CSng throws on a non-numeric field, and
    ''' the callers' error handling catches it.
    ''' </summary>
    Private Function Text2Single(ByRef tx As String, ByRef dd() As Single, ByRef de() As Short, ByRef nd As Integer, ByVal dlm As String, ByVal dlmlen As Integer, ByVal nSkipCols As Integer) As Integer
        Dim p As Integer
        Dim q As Integer = 1
        Dim nc As Integer
        Dim sv As String
        ' Last-column mode converts only the first kept field (index nSkipCols) and the field
        ' after the last delimiter; the fields between only reserve vacant slots. For 'a,b,c,d'
        ' with nSkipCols 0, the flags come out 1, 0, 0, 1.
        If bUseLastCol Then
            Do
                p = InStr(q, tx, dlm)
                If p <= 0 Then
                    Exit Do
                End If
                If nc = nSkipCols Then
                    sv = Trim(Mid(tx, q, p - q))
                    If nd Mod 100 = 0 Then
                        ReDim Preserve dd(nd + 99)
                        ReDim Preserve de(nd + 99)
                    End If
                    If Len(sv) > 0 Then
                        dd(nd) = CSng(sv)
                        de(nd) = 1
                    End If
                    nd += 1
                ElseIf nc > nSkipCols Then
                    If nd Mod 100 = 0 Then
                        ReDim Preserve dd(nd + 99)
                        ReDim Preserve de(nd + 99)
                    End If
                    nd += 1
                End If
                nc += 1
                q = p + dlmlen
            Loop
            ' The segment after the last delimiter is the last field. For a one-field line it is
            ' also the first, so it is converted in both branches.
            If nc >= nSkipCols Then
                sv = Trim(Mid(tx, q))
                If nd Mod 100 = 0 Then
                    ReDim Preserve dd(nd + 99)
                    ReDim Preserve de(nd + 99)
                End If
                If Len(sv) > 0 Then
                    dd(nd) = CSng(sv)
                    de(nd) = 1
                End If
                nd += 1
            End If
            nc += 1
        Else
            Do
                p = InStr(q, tx, dlm)
                If p <= 0 Then
                    Exit Do
                End If
                If nc >= nSkipCols Then
                    sv = Trim(Mid(tx, q, p - q))
                    If nd Mod 100 = 0 Then
                        ReDim Preserve dd(nd + 99)
                        ReDim Preserve de(nd + 99)
                    End If
                    If Len(sv) > 0 Then
                        dd(nd) = CSng(sv)
                        de(nd) = 1
                    End If
                    nd += 1
                End If
                nc += 1
                q = p + dlmlen
            Loop
            If nc >= nSkipCols Then
                sv = Trim(Mid(tx, q))
                If nd Mod 100 = 0 Then
                    ReDim Preserve dd(nd + 99)
                    ReDim Preserve de(nd + 99)
                End If
                If Len(sv) > 0 Then
                    dd(nd) = CSng(sv)
                    de(nd) = 1
                End If
                nd += 1
            End If
            nc += 1
        End If
        Return nc - nSkipCols
    End Function

    ''' <summary>
    ''' Reads a text file line by line until end of file or the first blank line. The delimiter
    ''' comes from the first line only. A line with no tab, comma, semicolon or space gets '|',
    ''' which makes each such line a single field. The file is closed before the grid goes to
    ''' SetData2Array2, whose result (True on cancel) is returned. A CSng failure escapes to
    ''' ReadFile's handler.
    ''' </summary>
    Private Function OpenText(ByRef fx As String) As Boolean
        Dim fn As Integer = FreeFile()
        FileOpen(fn, fx, OpenMode.Input)
        Dim ln As String, dlm As String
        Dim nCols As Integer, nRows As Integer, nd As Integer
        Dim bDelimSet As Boolean
        Dim dd() As Single
        Dim de() As Short
        Do While Not EOF(fn)
            ln = Trim(LineInput(fn))
            If Len(ln) = 0 Then
                Exit Do
            End If
            If Not bDelimSet Then
                If InStr(ln, vbTab) > 0 Then
                    dlm = vbTab
                ElseIf InStr(ln, ",") > 0 Then
                    dlm = ","
                ElseIf InStr(ln, ";") > 0 Then
                    dlm = ";"
                ElseIf InStr(ln, " ") > 0 Then
                    dlm = " "
                Else
                    dlm = "|"
                End If
                bDelimSet = True
            End If
            If Len(dlm) > 0 Then
                ' nCols keeps the field count of the last line read, so lines are expected to have
                ' equal field counts for SetData2Array2's rectangular layout.
                nCols = Text2Single(ln, dd, de, nd, dlm, 1, 0)
            Else
                If nd Mod 100 = 0 Then
                    ReDim Preserve dd(nd + 99)
                    ReDim Preserve de(nd + 99)
                End If
                dd(nd) = CSng(ln)
                de(nd) = 1
                nd += 1
                nCols = 1
            End If
            nRows += 1
        Loop
        FileClose(fn)
        Return SetData2Array2(dd, de, nRows, nCols)
    End Function

    ''' <summary>
    ''' Lays out binary values as na series of nb points; binary data has no empty cells, so every
    ''' pteTemp cell becomes 1. Option 0 of optReadType, or a single series, means series-major
    ''' order; otherwise values are interleaved, one per series per point. Example with values 1 to
    ''' 6 in two series: series-major gives 1,2,3 and 4,5,6, interleaved gives 1,3,5 and 2,4,6.
    ''' </summary>
    Private Function SetData2Array(ByRef dd() As Single, ByVal na As Integer, ByVal nb As Integer) As Boolean
        Dim pt As Integer, sr As Integer, n As Integer, ns As Integer
        If Me.chkOneSeries.Enabled And Me.chkOneSeries.Checked Then
            ns = CInt(Me.txtOneSeries.Value)
        End If
        If ns = 0 Then
            ReDim ptsTemp(na - 1, nb - 1)
            ReDim pteTemp(na - 1, nb - 1)
            If na = 1 Or Me.optReadType(0).Checked Then
                For sr = 0 To na - 1
                    For pt = 0 To nb - 1
                        ptsTemp(sr, pt) = dd(n)
                        pteTemp(sr, pt) = 1
                        n += 1
                    Next
                Next
            Else
                For pt = 0 To nb - 1
                    For sr = 0 To na - 1
                        ptsTemp(sr, pt) = dd(n)
                        pteTemp(sr, pt) = 1
                        n += 1
                    Next
                Next
            End If
        Else
            ' The 1-based series number becomes the index compared with sr. Every value is still
            ' walked so that n stays aligned with dd.
            ns -= 1
            ReDim ptsTemp(0, nb - 1)
            ReDim pteTemp(0, nb - 1)
            If na = 1 Or Me.optReadType(0).Checked Then
                For sr = 0 To na - 1
                    For pt = 0 To nb - 1
                        If sr = ns Then
                            ptsTemp(0, pt) = dd(n)
                            pteTemp(0, pt) = 1
                        End If
                        n += 1
                    Next
                Next
            Else
                For pt = 0 To nb - 1
                    For sr = 0 To na - 1
                        If sr = ns Then
                            ptsTemp(0, pt) = dd(n)
                            pteTemp(0, pt) = 1
                        End If
                        n += 1
                    Next
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Turns an na-by-nb grid of parsed text (na lines of nb fields, row-major in dd and de) into
    ''' ptsTemp and pteTemp. bRow=True makes each line a series of nb points; False makes each field
    ''' column a series of na points. Returns True only when the user cancels the direction prompt,
    ''' otherwise False.
    ''' </summary>
    Private Function SetData2Array2(ByRef dd() As Single, ByRef de() As Short, ByVal na As Integer, ByVal nb As Integer) As Boolean
        Static nTallChoice As Integer
        Static nSquareChoice As Integer
        Static nWideChoice As Integer
        Dim n As Integer
        Dim bRow As Boolean
        Dim ns As Integer
        Dim pt As Integer, sr As Integer
        Dim cur As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        Dim bOver As Boolean
        ' Last-series clipboard choices override the shape rules. DontCare leaves bRow False,
        ' which means column data.
        If bUseLastCol OrElse bUseLastRow Then
            bRow = bUseLastRow
        ElseIf Not DontCare Then
            ' One field per line can only be a column series, and a single line only a row series;
            ' other shapes ask the user. The tall, square and wide cases each keep their own
            ' remembered answer in a static, normalized to 1 or 2 when the dialog leaves it
            ' nonzero, and later calls reuse it. Cancelling clears it, restores the cursor and
            ' returns True.
            If nb = 1 Then
                bRow = False
            ElseIf na = 1 Then
                bRow = True
            ElseIf na = nb Then
                System.Windows.Forms.Cursor.Current = Cursors.Default
                If nSquareChoice = 0 Then
                    Select Case ChooseBoxExCheck("読み込み方向の選択", "系列の数 " & na & ", 頂点の数 " & na, "", nSquareChoice, "列データとして読み込む(&C)*|同じ系列のデータが縦に並ぶ", "行データとして読み込む(&R)|同じ系列のデータが横に並ぶ", "キャンセル#")
                        Case 0
                            bRow = False
                            If nSquareChoice <> 0 Then
                                nSquareChoice = 1
                            End If
                        Case 1
                            bRow = True
                            If nSquareChoice <> 0 Then
                                nSquareChoice = 2
                            End If
                        Case Else
                            nSquareChoice = 0
                            System.Windows.Forms.Cursor.Current = cur
                            Return True
                    End Select
                Else
                    bRow = (nSquareChoice = 2)
                End If
            ElseIf nb < na Then
                System.Windows.Forms.Cursor.Current = Cursors.Default
                If nTallChoice = 0 Then
                    Select Case ChooseBoxCheck("読み込み方向の選択", "", nTallChoice, "系列の数 " & nb & ", 頂点の数 " & na & "（列データ）(&C)*", "系列の数 " & na & ", 頂点の数 " & nb & "（行データ）(&R)", "キャンセル#")
                        Case 0
                            bRow = False
                            If nTallChoice <> 0 Then
                                nTallChoice = 1
                            End If
                        Case 1
                            bRow = True
                            If nTallChoice <> 0 Then
                                nTallChoice = 2
                            End If
                        Case Else
                            nTallChoice = 0
                            System.Windows.Forms.Cursor.Current = cur
                            Return True
                    End Select
                Else
                    bRow = (nTallChoice = 2)
                End If
            Else
                System.Windows.Forms.Cursor.Current = Cursors.Default
                If nWideChoice = 0 Then
                    ' For wide data the row choice is offered first, so answer 0 maps to bRow=True
                    ' and a remembered 1 means rows. In the tall and square cases, a remembered 2
                    ' means rows.
                    Select Case ChooseBoxCheck("読み込み方向の選択", "", nWideChoice, "系列の数 " & na & ", 頂点の数 " & nb & "（行データ）(&R)*", "系列の数 " & nb & ", 頂点の数 " & na & "（列データ）(&C)", "キャンセル#")
                        Case 0
                            bRow = True
                            If nWideChoice <> 0 Then
                                nWideChoice = 1
                            End If
                        Case 1
                            bRow = False
                            If nWideChoice <> 0 Then
                                nWideChoice = 2
                            End If
                        Case Else
                            nWideChoice = 0
                            System.Windows.Forms.Cursor.Current = cur
                            Return True
                    End Select
                Else
                    bRow = (nWideChoice = 1)
                End If
            End If
        End If
        ' A one-series number beyond the series count of the chosen layout is treated like 0 (all
        ' series), and this is reported after the arrays are filled.
        If Me.chkOneSeries.Enabled And Me.chkOneSeries.Checked Then
            ns = CInt(Me.txtOneSeries.Value)
        End If
        If bRow Then
            bOver = ns > na
            If ns = 0 Or bOver Then
                ' The row layout copies dd straight through: series sr takes values sr*nb to
                ' sr*nb+nb-1.
                ReDim ptsTemp(na - 1, nb - 1)
                ReDim pteTemp(na - 1, nb - 1)
                For sr = 0 To na - 1
                    For pt = 0 To nb - 1
                        ptsTemp(sr, pt) = dd(n)
                        pteTemp(sr, pt) = de(n)
                        n += 1
                    Next
                Next
            Else
                ns -= 1
                ReDim ptsTemp(0, nb - 1)
                ReDim pteTemp(0, nb - 1)
                For sr = 0 To na - 1
                    For pt = 0 To nb - 1
                        If sr = ns Then
                            ptsTemp(0, pt) = dd(n)
                            pteTemp(0, pt) = de(n)
                        End If
                        n += 1
                    Next
                Next
            End If
        Else
            bOver = ns > nb
            If ns = 0 Or bOver Then
                ReDim ptsTemp(nb - 1, na - 1)
                ReDim pteTemp(nb - 1, na - 1)
                ' The column layout transposes the grid: dd is consumed line by line, and each
                ' field goes to its own series. Example: lines '1,2', '3,4' and '5,6' (na=3, nb=2)
                ' give series 0 = 1,3,5 and series 1 = 2,4,6.
                For pt = 0 To na - 1
                    For sr = 0 To nb - 1
                        ptsTemp(sr, pt) = dd(n)
                        pteTemp(sr, pt) = de(n)
                        n += 1
                    Next
                Next
            Else
                ReDim ptsTemp(0, na - 1)
                ReDim pteTemp(0, na - 1)
                For pt = 0 To na - 1
                    For sr = 0 To nb - 1
                        If sr = ns - 1 Then
                            ptsTemp(0, pt) = dd(n)
                            pteTemp(0, pt) = de(n)
                        End If
                        n += 1
                    Next
                Next
            End If
        End If
        System.Windows.Forms.Cursor.Current = cur
        If bOver Then
            GMsgBox("指定した系列よりも読み込んだ系列数が少ないため、すべての系列を表示します。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        End If
    End Function

    ''' <summary>
    ''' Reads the whole file as one array of the selected element type and converts it to Single;
    ''' the element count is derived from the file length divided by the element size. Returns 1,
    ''' after closing the file, when a Double does not fit in Single, and 0 otherwise. The values
    ''' are then split into txtSeries.Value series of Int(nd/ns) points each, so values left over at
    ''' the end are dropped. For example, 10 values in 3 series give 3 points each, and the last
    ''' value is ignored.
    ''' </summary>
    Private Function OpenBinary(ByVal fx As String) As Integer
        Dim fn As Integer = FreeFile()
        FileOpen(fn, fx, OpenMode.Binary, OpenAccess.Read)
        Dim i As Integer, nd As Integer, ns As Integer, np As Integer
        Dim dd() As Single
        Select Case Me.cmbDataType.SelectedIndex
            Case 1
                nd = CInt2(LOF(fn) / 2)
                Dim dShort(nd - 1) As Short
                FileGet(fn, dShort)
                FileClose(fn)
                ReDim dd(nd - 1)
                For i = 0 To nd - 1
                    dd(i) = dShort(i)
                Next
            Case 2
                nd = CInt2(LOF(fn) / 4)
                Dim dLong(nd - 1) As Integer
                FileGet(fn, dLong)
                FileClose(fn)
                ReDim dd(nd - 1)
                For i = 0 To nd - 1
                    dd(i) = dLong(i)
                Next
            Case 3
                nd = CInt2(LOF(fn) / 4)
                ReDim dd(nd - 1)
                FileGet(fn, dd)
                FileClose(fn)
            Case 4
                nd = CInt2(LOF(fn) / 8)
                Dim dDouble(nd - 1) As Double
                FileGet(fn, dDouble)
                FileClose(fn)
                ReDim dd(nd - 1)
                ' On Error Resume Next lets a CSng overflow set Err instead of throwing. An
                ' overflow error and an infinite result both count as out of range.
                On Error Resume Next
                For i = 0 To nd - 1
                    dd(i) = CSng(dDouble(i))
                    If Err.Number <> 0 OrElse Single.IsInfinity(dd(i)) Then
                        OpenBinary = 1
                        Exit Function
                    End If
                Next
            Case 5
                nd = CInt2(LOF(fn) / 2)
                Dim bShort(nd - 1) As Short
                FileGet(fn, bShort)
                FileClose(fn)
                ReDim dd(nd - 1)
                For i = 0 To nd - 1
                    dd(i) = BigEndianInteger(bShort(i))
                Next
            Case 6
                nd = CInt2(LOF(fn) / 4)
                Dim bLong(nd - 1) As Integer
                FileGet(fn, bLong)
                FileClose(fn)
                ReDim dd(nd - 1)
                For i = 0 To nd - 1
                    dd(i) = BigEndianLong(bLong(i))
                Next
            Case 7
                nd = CInt2(LOF(fn) / 4)
                Dim bSingle(nd - 1) As Single
                FileGet(fn, bSingle)
                FileClose(fn)
                ReDim dd(nd - 1)
                For i = 0 To nd - 1
                    dd(i) = BigEndianSingle(bSingle(i))
                Next
            Case 8
                nd = CInt2(LOF(fn) / 8)
                Dim bDouble(nd - 1) As Double
                FileGet(fn, bDouble)
                FileClose(fn)
                ReDim dd(nd - 1)
                On Error Resume Next
                For i = 0 To nd - 1
                    dd(i) = CSng(BigEndianDouble(bDouble(i)))
                    If Err.Number <> 0 OrElse Single.IsInfinity(dd(i)) Then
                        OpenBinary = 1
                        Exit Function
                    End If
                Next
        End Select
        ns = CInt(Me.txtSeries.Value)
        np = CInt2(Int(nd / ns))
        SetData2Array(dd, ns, np)
    End Function

    ''' <summary>
    ''' Reverses the two bytes of n: the value is copied into a byte buffer, the bytes are swapped,
    ''' and the result is copied back. Example: &amp;H0102 (258) becomes &amp;H0201 (513). Reversing
    ''' twice restores the value, so the same method serves both directions.
    ''' </summary>
    Public Function BigEndianInteger(ByVal n As Short) As Short
        Dim ret As Short
        Static bIn(1) As Byte
        Static bOut(1) As Byte
        RtlMoveMemory(bIn(0), n, 2)
        bOut(0) = bIn(1)
        bOut(1) = bIn(0)
        RtlMoveMemory(ret, bOut(0), 2)
        Return ret
    End Function

    ''' <summary>
    ''' Four-byte reversal of an Integer that was read in little-endian order; for example,
    ''' &amp;H00000001 becomes &amp;H01000000.
    ''' </summary>
    Public Function BigEndianLong(ByVal n As Integer) As Integer
        Dim ret As Integer
        Static bIn(3) As Byte
        Static bOut(3) As Byte
        RtlMoveMemory(bIn(0), n, 4)
        bOut(0) = bIn(3)
        bOut(1) = bIn(2)
        bOut(2) = bIn(1)
        bOut(3) = bIn(0)
        RtlMoveMemory(ret, bOut(0), 4)
        Return ret
    End Function

    ''' <summary>
    ''' The Single from FileGet is handled as four raw bytes. Reversing them gives the value that a
    ''' big-endian writer stored.
    ''' </summary>
    Public Function BigEndianSingle(ByVal v As Single) As Single
        Dim ret As Single
        Static bIn(3) As Byte
        Static bOut(3) As Byte
        RtlMoveMemory(bIn(0), v, 4)
        bOut(0) = bIn(3)
        bOut(1) = bIn(2)
        bOut(2) = bIn(1)
        bOut(3) = bIn(0)
        RtlMoveMemory(ret, bOut(0), 4)
        Return ret
    End Function

    ''' <summary>
    ''' Eight-byte reversal. OpenBinary applies it before the range-checked conversion to Single.
    ''' </summary>
    Public Function BigEndianDouble(ByVal v As Double) As Double
        Dim ret As Double
        Static bIn(7) As Byte
        Static bOut(7) As Byte
        RtlMoveMemory(bIn(0), v, 8)
        bOut(0) = bIn(7)
        bOut(1) = bIn(6)
        bOut(2) = bIn(5)
        bOut(3) = bIn(4)
        bOut(4) = bIn(3)
        bOut(5) = bIn(2)
        bOut(6) = bIn(1)
        bOut(7) = bIn(0)
        RtlMoveMemory(ret, bOut(0), 8)
        Return ret
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        OKTask()
    End Sub
    ''' <summary>
    ''' Checks the options, reads the data if needed and checks the axis settings. DialogResult
    ''' becomes OK and IsOK becomes True only when every check passes. An early exit leaves the
    ''' dialog open, except a failed or cancelled read, which sets DialogResult to Cancel. The
    ''' evaluator's error mode is switched for the limit checks and set back to default on every
    ''' exit after the switch.
    ''' </summary>
    Public Sub OKTask()
        Static _bNoticeVert As Boolean
        Dim ls As String
        Dim vmin1 As Double, vmin2 As Double

        On Error GoTo AbortError

        ls = "の最小値と最大値に同じ値は設定できません。"

        ' Only binary modes know the series count before reading, so the one-series number is
        ' checked here. For text data, SetData2Array2 checks it against the parsed count.
        If Me.cmbDataType.SelectedIndex > 0 Then
            If Me.chkOneSeries.Enabled And Me.chkOneSeries.Checked Then
                If Me.txtOneSeries.Value > Me.txtSeries.Value Then
                    GMsgBox("指定した系列が系列数を越えています。", vbExclamation, "", Nothing, 0)
                    Me.txtOneSeries.Focus()
                    Exit Sub
                End If
            End If
        End If
        If Me.chkCount.Visible And Me.chkCount.Enabled Then
            If Me.chkCount.Checked Then
                If Me.txtCount.Value < 2 Then
                    GMsgBox("データ区切りの点数は2点以上必要です。", vbExclamation, "", Nothing, 0)
                    Me.txtCount.Focus()
                    Exit Sub
                End If
            End If
        End If
        ' X error bars need X data, which exists only in XY mode.
        If Me.chkErrBars.Checked Then
            If Not frmErrorBar.optBarX(0).Checked Then
                If Not Me.chkXYPlot.Checked Then
                    GMsgBox("系列1をX軸データとしないでX軸誤差を表示することはできません。", vbExclamation, "", Nothing, 0)
                    Exit Sub
                End If
            End If
        End If

        If Me.chkX1Y1X2Y2.Checked AndAlso Not chkUserAxis.Checked Then
            GMsgBox("X1Y1X2Y2X3Y3形式でXYプロットするときは、[座標軸の設定を適用する]を選択してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        ' Same lazy read as in CheckMinMax. CheckMinMax below then finds bAlreadyRead set and only
        ' runs its range checks.
        If bAlreadyRead = False Then
            If Me.cmbDataType.Enabled Then
                bCannotRead = ReadFile()
            Else
                bCannotRead = ReadClipboard()
            End If
            If bCannotRead = False Then
                bAlreadyRead = True
            End If
        End If
        If bCannotRead Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        ' Called with 0, so only the log-transform checks run and the limit boxes are not
        ' overwritten.
        If Not CheckMinMax() Then
            Exit Sub
        End If
        Dim nb As Integer
        If UBound(ptsTemp, 1) >= 0 Then
            ' nb is the last point index, one less than the point count.
            nb = UBound(ptsTemp, 2)
            If Me.chkUserAxis.Checked Then
                ' Eval failures are detected through EvalError below while this mode is set.
                SetEvalErrorMode(EvalErrorMode.EEM_NoShow)

                If Me.txtLimX1.IsBlank() Then
                    Me.txtLimX1.Focus()
                    GMsgBox("X軸の最小値を設定してください。", vbInformation, "", Nothing, 0)
                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    Exit Sub
                ElseIf Me.txtLimX2.IsBlank() Then
                    Me.txtLimX2.Focus()
                    GMsgBox("X軸の最大値を設定してください。", vbInformation, "", Nothing, 0)
                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    Exit Sub
                ElseIf (Not Me.chkXYPlot.Checked Or Not Me.chkXYPlot.Enabled) AndAlso _
                        nb >= 10 * Math.Abs(Eval(Me.txtLimX2.Text).Real - Eval(Me.txtLimX1.Text).Real) Then
                    ' The buttons are relabelled for this one message, and CaptionRevert restores
                    ' them after either answer.
                    frmMsgBox.cmdOK.Text = "続行"
                    frmMsgBox.cmdCancel.Text = "修正"
                    If GMsgBox("読み込んだデータ点数(" & (nb + 1) & ")が、X座標の設定範囲よりも10倍以上も多くなっています。<BR 2>X軸の範囲を読み込んだデータ点数に合わせるには、X軸の[最大最小]ボタンをクリックしてください。<BR 2>読み込んだ系列が2系列以上であり、最初の系列にX軸データが格納されているときは、[最初の系列をX軸としてXYプロットする]をチェックしてください。<BR 2>", MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "", Nothing, 0) = MsgBoxResult.Cancel Then
                        frmMsgBox.CaptionRevert()
                        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        Exit Sub
                    Else
                        frmMsgBox.CaptionRevert()
                    End If
                End If
                ' The transform expression is evaluated with X bound to each limit in turn. An
                ' evaluation error, or equal results, rejects the limits, and VarClear is called
                ' before leaving.
                If Me.cmbXModify.Text <> "なし" Then
                    NumSet("X", Me.txtLimX1.Value)
                    vmin1 = Eval(Me.cmbXModify.Text).Real
                    If EvalError() <> 0 Then
                        Me.txtLimX1.Focus()
                        GMsgBox("X軸の最小値に変換関数を適用できません。", vbExclamation, "", Nothing, 0)
                        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        VarClear()
                        Exit Sub
                    End If
                    NumSet("X", Me.txtLimX2.Value)
                    vmin2 = Eval(Me.cmbXModify.Text).Real
                    If EvalError() <> 0 Then
                        Me.txtLimX2.Focus()
                        GMsgBox("X軸の最大値に変換関数を適用できません。", vbExclamation, "", Nothing, 0)
                        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        VarClear()
                        Exit Sub
                    End If
                    If vmin1 = vmin2 Then
                        Me.txtLimX2.Focus()
                        GMsgBox("変換関数の適用でX軸の最小値と最大値が同じになります。<BR>X軸" & ls, vbExclamation, "", Nothing, 0)
                        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        VarClear()
                        Exit Sub
                    End If
                End If
                If Me.txtLimY1.IsBlank() Then
                    Me.txtLimY1.Focus()
                    GMsgBox("Y軸の最小値を設定してください。", vbInformation, "", Nothing, 0)
                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    Exit Sub
                ElseIf Me.txtLimY2.IsBlank() Then
                    Me.txtLimY2.Focus()
                    GMsgBox("Y軸の最大値を設定してください。", vbInformation, "", Nothing, 0)
                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    Exit Sub
                ElseIf Me.cmbYModify.Text <> "なし" Then
                    NumSet("Y", Me.txtLimY1.Value)
                    vmin1 = Eval(Me.cmbYModify.Text).Real
                    If EvalError() <> 0 Then
                        Me.txtLimY1.Focus()
                        GMsgBox("Y軸の最小値に変換関数を適用できません。", vbExclamation, "", Nothing, 0)
                        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        VarClear()
                        Exit Sub
                    End If
                    NumSet("Y", Me.txtLimY2.Value)
                    vmin2 = Eval(Me.cmbYModify.Text).Real
                    If EvalError() <> 0 Then
                        Me.txtLimY2.Focus()
                        GMsgBox("Y軸の最大値に変換関数を適用できません。", vbExclamation, "", Nothing, 0)
                        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        VarClear()
                        Exit Sub
                    End If
                    If vmin1 = vmin2 Then
                        Me.txtLimY2.Focus()
                        GMsgBox("変換関数の適用でY軸の最小値と最大値が同じになります。<BR>Y軸" & ls, vbExclamation, "", Nothing, 0)
                        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                        VarClear()
                        Exit Sub
                    End If
                End If
                ' Raw limits are compared after the transform checks. Equal raw values are
                ' rejected even when no transform is chosen.
                If Me.txtLimX1.Value = Me.txtLimX2.Value Then
                    Me.txtLimX1.Focus()
                    GMsgBox("X軸" & ls, vbExclamation, "", Nothing, 0)
                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    Exit Sub
                ElseIf Me.txtLimY1.Value = Me.txtLimY2.Value Then
                    Me.txtLimY1.Focus()
                    GMsgBox("Y軸" & ls, vbExclamation, "", Nothing, 0)
                    SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
                    Exit Sub
                End If

                ' nb is the last index, so this fires from 1002 points up. Style use is switched
                ' off, and the static flag limits the notice to the first time.
                If nb > 1000 AndAlso Me.chkUseSettings.Checked = True Then
                    Me.chkUseSettings.Checked = False
                    If Not _bNoticeVert Then
                        GMsgBox("頂点数が1000個を越えるときは、スタイルの設定はオフになります。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                        _bNoticeVert = True
                    End If
                End If
            End If

            ' AddList is called on each limit box only when OK succeeds.
            Me.txtLimX1.AddList()
            Me.txtLimX2.AddList()
            Me.txtLimY1.AddList()
            Me.txtLimY2.AddList()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.IsOK = True
        End If
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        Exit Sub
AbortError:
        GMsgBox(Err.Description & "<BR>データが正常に読み込まれていない可能性があります。", vbExclamation, "", Nothing, 0)
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        Exit Sub
    End Sub

    Private Sub cmbDataType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDataType.SelectedIndexChanged
        ToggleCheckBox()
    End Sub
    ''' <summary>
    ''' A change of data type or series count invalidates loaded data. Text mode enables every
    ''' series option and hides the series count and read-direction controls, because the layout
    ''' comes from the text itself. Binary modes enable the multi-series options only when the
    ''' series spinner is above 1.
    ''' </summary>
    Private Sub ToggleCheckBox()
        bAlreadyRead = False
        If Me.cmbDataType.SelectedIndex = 0 Then
            Me.chkXYPlot.Enabled = True
            Me.chkLast.Enabled = True
            Me.chkSwapXandY.Enabled = True
            Me.chkOneSeries.Enabled = True
            Me.chkX1Y1X2Y2.Enabled = True
            Me.txtOneSeries.Enabled = True
            Me.txtSeries.Visible = False
            Me.optReadType(0).Visible = False
            Me.optReadType(1).Visible = False
        Else
            Dim ns As Integer
            ns = Me.txtSeries.Value
            Me.chkXYPlot.Enabled = (ns > 1)
            Me.chkLast.Enabled = (ns > 1)
            Me.chkSwapXandY.Enabled = (ns > 1)
            Me.chkOneSeries.Enabled = (ns > 1)
            Me.chkX1Y1X2Y2.Enabled = (ns > 1)
            Me.txtOneSeries.Enabled = (ns > 1)
            Me.txtSeries.Visible = True
            Me.optReadType(0).Visible = (ns > 1)
            Me.optReadType(1).Visible = (ns > 1)
        End If
    End Sub
    Private Sub txtSeries_SpinTextChanged() Handles txtSeries.SpinTextChanged
        ToggleCheckBox()
    End Sub

    ''' <summary>
    ''' Opens the series style dialog limited to 10 series, with its third group disabled; accepting
    ''' it saves the styles and turns on style use. The AlphaHide calls bracket the modal dialog.
    ''' </summary>
    Private Sub cmdSeries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSeries.Click
        With frmSeries
            .LoadRegistry()
            .SetMaxSeries(10)
            .GroupBox3.Enabled = False
            .UpdateSeries()

            AlphaHide(Me.Handle.ToInt32, True)
            .ShowDialog()
            AlphaHide(Me.Handle.ToInt32, False)

            If .DialogResult = Windows.Forms.DialogResult.OK Then
                .SaveRegistry()
                Me.chkUseSettings.Checked = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Passes the current XY state to the error-bar dialog and takes it back on OK. Error bars
    ''' count as on unless the first option is chosen for both X and Y.
    ''' </summary>
    Private Sub cmdError_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdError.Click
        With frmErrorBar
            .Centered = False
            CenterAlign(frmErrorBar, DLG_VERTPOS.DVP_Center)
            .chkXYPlot.Checked = Me.chkXYPlot.Checked

            AlphaHide(Me.Handle.ToInt32, True)
            .ShowDialog()
            AlphaHide(Me.Handle.ToInt32, False)
            If .DialogResult = Windows.Forms.DialogResult.OK Then
                If .optBarY(0).Checked And .optBarX(0).Checked Then
                    Me.chkErrBars.Checked = False
                Else
                    Me.chkErrBars.Checked = True
                End If
                Me.chkXYPlot.Checked = .chkXYPlot.Checked
            End If
        End With
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "readdata", "")
    End Sub
    Private Sub frmFile_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1 opens the same help topic as the help button.
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "readdata", "")
            e.Handled = True
        ElseIf e.KeyCode = Keys.F5 AndAlso e.Shift Then
            frmMain.AlphaHide()
        End If
    End Sub
    ''' <summary>
    ''' Shows the data in an editable sheet and copies the edited grid back into ptsTemp and
    ''' pteTemp. Data is read on first use. Once the sheet has been shown, a later click asks
    ''' whether to re-read (dropping sheet edits) or show the last edited grid. A successful re-read
    ''' clears the swap flag so DoSwapXandY applies again; a failed one clears bAlreadyRead.
    ''' </summary>
    Private Sub cmdSheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSheet.Click
        Static _bNoticeLastSheet As Boolean
        Dim xp As Integer, yp As Integer, fsheet As frmSheet
        If bAlreadyRead = False Then
            If Me.cmbDataType.Enabled Then
                bCannotRead = ReadFile()
            Else
                bCannotRead = ReadClipboard()
            End If
            If bCannotRead = False Then
                bAlreadyRead = True
            End If
        ElseIf bAlreadyShow Then
            If ChooseBoxEx("データシート", "データを再読み込みしますか。" & ChrW(13) & ChrW(10) & "再読み込みするとこれまでに行われた変更は失われます。", _
                           "再読み込み(&R)*", "直前の編集結果を表示(&D)") = 0 Then
                If Me.cmbDataType.Enabled Then
                    bCannotRead = ReadFile()
                Else
                    bCannotRead = ReadClipboard()
                End If
                If bCannotRead Then
                    bAlreadyRead = False
                Else
                    pSwapXandY = False
                End If
            End If
        End If
        If bCannotRead = False Then
            ' PickupLast returns True only when it actually drops series, so this notice comes on
            ' the first trim. It stops appearing once the message box's check state comes back
            ' True.
            If PickupLast() Then
                If _bNoticeLastSheet = False Then
                    With frmMsgBox
                        .SetFeedback()
                        GMsgBox("[最後の系列だけをY軸データとしてXYプロットする]を選択しているので、データシートには最初の系列と最後の系列だけが表示されます。", MsgBoxStyle.Information, "", Nothing, 0)
                        _bNoticeLastSheet = .Checked
                    End With
                End If
            End If

            fsheet = New frmSheet
            fsheet.Centered = False
            With fsheet
                .MenuProcess.Visible = True
                CenterAlign(fsheet, DLG_VERTPOS.DVP_Center)
                .Text = "データシート"
                With .XSheet1
                    .ColStr = "系列"
                    .Shrinkable = True
                    .PadWithZero = True
                    ' The sheet receives the first element and both upper bounds of each array,
                    ' with the values and their flags passed separately.
                    .SetDataNoExchange(ptsTemp(0, 0), UBound(ptsTemp, 1), UBound(ptsTemp, 2))
                    .SetDataEmptyFlagNoExchange(pteTemp(0, 0), UBound(pteTemp, 1), UBound(pteTemp, 2))
                End With
                AlphaHide(Me.Handle.ToInt32, True)
                .ShowDialog(Me)
                AlphaHide(Me.Handle.ToInt32, False)
                Application.DoEvents()

                Me.bAlreadyShow = True 'データシートを一度でも表示したらフラグを立てる

                With .XSheet1
                    ' The sheet may have changed size, so both arrays are reallocated to its
                    ' column and row counts (columns are series, rows are points) before the
                    ' values and flags are read back.
                    xp = .ColCount - 1 : yp = .RowCount - 1
                    ReDim ptsTemp(xp, yp)
                    ReDim pteTemp(xp, yp)
                    .GetDataNoExChange(ptsTemp(0, 0))
                    .GetDataEmptyFlagNoExChange(pteTemp(0, 0))
                End With
            End With
            fsheet.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Draws a two-line etched separator across the client area 10 pixels above Label3: a dark
    ''' line, with a light line one pixel below it.
    ''' </summary>
    Private Sub frmFile_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim yp As Integer, cx As System.Drawing.Graphics
        yp = Me.Label3.Top - 10

        cx = e.Graphics
        cx.DrawLine(SystemPens.ControlDark, 0, yp, Me.ClientSize.Width, yp)
        cx.DrawLine(SystemPens.ControlLightLight, 0, yp + 1, Me.ClientSize.Width, yp + 1)
    End Sub

    Dim ptsBuf(,) As Single
    Dim pteBuf(,) As Short
    ''' <summary>
    ''' Returns True only when more than two series were present and were cut down to series 0 and
    ''' the last one. Example: with four series, series 0 and 3 remain as the new series 0 and 1.
    ''' Called again on the trimmed arrays, it finds two series and does nothing.
    ''' </summary>
    Public Function PickupLast() As Boolean
        '最後の系列だけをプロットすることがチェックされていたら、最初の系列と最後の系列だけを残す
        Dim xp As Integer, yp As Integer, xd As Integer
        If Me.chkXYPlot.Checked AndAlso Me.chkLast.Checked Then
            xp = UBound(ptsTemp, 1) : yp = UBound(ptsTemp, 2)
            If xp > 1 Then
                ReDim ptsBuf(1, yp)
                ReDim pteBuf(1, yp)
                For xd = 0 To yp
                    ptsBuf(0, xd) = ptsTemp(0, xd)
                    ptsBuf(1, xd) = ptsTemp(xp, xd)
                    pteBuf(0, xd) = pteTemp(0, xd)
                    pteBuf(1, xd) = pteTemp(xp, xd)
                Next
                ' The buffers take the place of the arrays, and the fields are cleared so the old
                ' references are not kept.
                ptsTemp = ptsBuf
                pteTemp = pteBuf
                ptsBuf = Nothing
                pteBuf = Nothing
                PickupLast = True
            End If
        End If
    End Function

    Private Sub chkLast_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLast.CheckedChanged
        ' Last-series mode excludes the X1Y1X2Y2 layout and error bars; CannotSelect unticks
        ' whichever of them is on.
        CannotSelect(Me.chkLast, Me.chkX1Y1X2Y2)
        CannotSelect(Me.chkLast, Me.chkErrBars)
    End Sub

    ''' <summary>
    ''' XY mode and single-series mode exclude each other. Leaving XY mode also resets a log X
    ''' transform: X then becomes the point index starting at 0, which CheckMinMax would reject for
    ''' a log.
    ''' </summary>
    Private Sub chkXYPlot_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkXYPlot.CheckedChanged
        If Me.chkXYPlot.Checked Then
            Me.chkLast.Enabled = True
            Me.chkSwapXandY.Enabled = True
            Me.chkX1Y1X2Y2.Enabled = True
            Me.chkOneSeries.Checked = False
        Else
            Me.chkLast.Enabled = False
            Me.chkLast.Checked = False
            Me.chkSwapXandY.Enabled = False
            Me.chkSwapXandY.Checked = False
            Me.chkX1Y1X2Y2.Enabled = False
            Me.chkX1Y1X2Y2.Checked = False
            Dim tx As String : tx = UCase(Me.cmbXModify.Text)
            If tx Like "LOG(*" Or tx Like "LOG10(*" Then
                Me.cmbXModify.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub chkErrBars_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkErrBars.CheckedChanged
        ' Ticking error bars while the first option is chosen for both X and Y opens the error-bar
        ' dialog so a real choice can be made.
        If Me.chkErrBars.Checked = True Then
            CannotSelect(Me.chkErrBars, Me.chkLast)
            CannotSelect(Me.chkErrBars, Me.chkX1Y1X2Y2)
            With frmErrorBar
                If .optBarX(0).Checked And .optBarY(0).Checked Then
                    .ShowDialog(Me)
                End If
            End With
        End If
    End Sub

    Private Sub cmbXModify_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbXModify.TextChanged
        CheckLogX()
    End Sub
    ''' <summary>
    ''' A log X transform needs real X data, so choosing one switches on XY mode. The X min/max
    ''' option is enabled only while a transform other than the first entry is chosen.
    ''' </summary>
    Public Sub CheckLogX()
        Dim tx As String
        tx = Trim(UCase(Me.cmbXModify.Text))
        If tx Like "LOG(*" Or tx Like "LOG10(*" Then
            Me.chkXYPlot.Checked = True
        End If
        Me.chkApplyMinMaxX.Enabled = (tx <> "なし")
    End Sub

    Private Sub cmbYModify_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYModify.TextChanged
        CheckLogY()
    End Sub
    ''' <summary>
    ''' Y always comes from the data, so a log Y transform needs no mode change; only the Y min/max
    ''' option follows the choice.
    ''' </summary>
    Public Sub CheckLogY()
        Dim tx As String
        tx = Trim(Me.cmbYModify.Text)
        Me.chkApplyMinMaxY.Enabled = (tx <> "なし")
    End Sub

    ''' <summary>
    ''' Exchanges series 0 and 1 once per read; pSwapXandY blocks a second swap until the data is
    ''' read again. Returns True when the series count is odd, which makes CheckMinMax stop. Any
    ''' even count passes, and only the first two series are exchanged.
    ''' </summary>
    Public Function DoSwapXandY() As Boolean
        '读取数据后XYを交換する
        Static _bNoticeSwap As Boolean
        Dim yp As Integer, xp As Integer, xd As Integer, x As Single, ex As Short
        If Not pSwapXandY AndAlso (Me.chkSwapXandY.Enabled And Me.chkSwapXandY.Checked) Then
            xp = UBound(ptsTemp, 1) : yp = UBound(ptsTemp, 2)
            ' xp+1 is the series count; for example, three series give 3 Mod 2 = 1 and stop here.
            If (xp + 1) Mod 2 = 1 Then
                'XY入れ換えは系列数が2か、「最後の系列だけをY軸データとしてXYプロットする」にチェックを入れない限りはできない
                If Not _bNoticeSwap Then
                    With frmMsgBox
                        .SetFeedback()
                        GMsgBox("XデータとYデータを交換するには、読み込んだ系列数が2であるか、[最後の系列だけをYデータとしてXYプロットする]がチェックされている必要があります。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                        _bNoticeSwap = .Checked
                    End With
                End If
                DoSwapXandY = True
            Else
                For xd = 0 To yp
                    'xデータとyデータを交換
                    x = ptsTemp(0, xd)
                    ptsTemp(0, xd) = ptsTemp(1, xd)
                    ptsTemp(1, xd) = x
                    ex = pteTemp(0, xd)
                    pteTemp(0, xd) = pteTemp(1, xd)
                    pteTemp(1, xd) = ex
                Next
                pSwapXandY = True 'フラグを立てて二度とXYを入れ換えないようにする
            End If
        End If
    End Function

    Public Sub InitializeLimits()
        Me.Tag = Nothing
    End Sub
    Private Sub txtLimX1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.Visible Then
            Me.chkUserAxis.Checked = True
        End If
    End Sub

    Private Sub chkCount_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCount.CheckedChanged
        If Me.Visible Then
            Me.txtCount.Enabled = Me.chkCount.Checked
            Me.chkSkip.Enabled = Me.chkCount.Checked
        End If
    End Sub

    ''' <summary>
    ''' Single-series mode cancels XY mode, the reverse of chkXYPlot_CheckedChanged.
    ''' </summary>
    Private Sub chkOneSeries_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOneSeries.CheckedChanged
        If Me.Visible Then
            Me.txtOneSeries.Enabled = Me.chkOneSeries.Checked
            If Me.chkOneSeries.Checked Then
                Me.chkXYPlot.Checked = False
            End If
        End If
    End Sub

    Private Sub chkX1Y1X2Y2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkX1Y1X2Y2.CheckedChanged
        ' The X1Y1X2Y2 layout excludes last-series mode and error bars. It also needs user axis
        ' limits, which OKTask enforces, so ticking it turns them on.
        CannotSelect(Me.chkX1Y1X2Y2, Me.chkLast)
        CannotSelect(Me.chkX1Y1X2Y2, Me.chkErrBars)
        If Me.chkX1Y1X2Y2.Checked Then
            Me.chkUserAxis.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' If both boxes are ticked, unticks c2 and names both in the message, each caption cut before
    ''' its first '('. It also clears bAlreadyRead so the next action reads the data again, which
    ''' also resets the swap flag.
    ''' </summary>
    Private Sub CannotSelect(ByVal c1 As CheckBox, ByVal c2 As CheckBox) '同時選択できないチェックボックスのチェック処理
        Dim s1 As String, s2 As String, p As Integer
        If c1.Checked Then
            If c2.Checked Then
                c2.Checked = False

                s1 = c1.Text : p = InStr(s1, "(")
                If p > 0 Then s1 = Microsoft.VisualBasic.Left(s1, p - 1)
                s2 = c2.Text : p = InStr(s2, "(")
                If p > 0 Then s2 = Microsoft.VisualBasic.Left(s2, p - 1)
                GMsgBox("[" & s1 & "]を選択したときは、[" & s2 & "]は選択できません。", vbInformation, "", Nothing, 0)
                bAlreadyRead = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the three settings that the constructor restores; errors are ignored, so a registry
    ''' failure does not block closing.
    ''' </summary>
    Private Sub frmFile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        SaveSetting("メタファイル コンポーザ", "FormSettings", "UseStyle", Me.chkUseSettings.Checked)
        If Me.optReadType(0).Checked Then
            SaveSetting("メタファイル コンポーザ", "FormSettings", "ReadColumn", True)
        Else
            SaveSetting("メタファイル コンポーザ", "FormSettings", "ReadColumn", False)
        End If
        SaveSetting("メタファイル コンポーザ", "FormSettings", "FileDataType", Me.cmbDataType.SelectedIndex)
    End Sub
End Class
