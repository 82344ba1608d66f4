' Helpers for modMain that tidy command text, estimate the display scale, keep stored column and
' row references consistent when columns or rows of a keyed object are inserted or deleted, and
' compute simple statistics from newline-separated values. The four Handle* routines share one
' pattern. Each looks up the object by key in MfCollection(MfPage), then rewrites the
' pipe-separated reference strings of FIG_LINE figures, of GROUP_BARGRAPH and GROUP_BUNPU groups,
' and of every pubRange entry. DeleteColsSub and DeleteRowsSub do the per-number arithmetic for
' deletions. DoDisplayCommon and DoCopyCommon parse and reduce the values the same way, and differ
' only in sending results to frmInfoText or to the clipboard.
Partial Module modMain

    '********************************************************************************
    '処理　：一部の機能を使っているときに、"  "を" "に置換する。
    '　　　　これを置換しないと、コマンド名に関する処理が正しく行われないため。
    '　　　　終わるときに、Trimする。
    '********************************************************************************
    Public Function RemoveDoubleSpace(ByVal s As String) As String
        ' Trim removes spaces only at the two ends. Each Replace pass roughly halves every run of
        ' spaces, so "a    b" (four spaces) becomes "a  b" and then "a b", and the loop ends once
        ' no pair remains.
        s = Trim(s)
        Do
            If s.IndexOf("  ", StringComparison.Ordinal) < 0 Then
                Return s
            End If
            s = Replace(s, "  ", " ")
        Loop
    End Function

    ''' <summary>
    ''' The scale is the current display-mode width divided by the monitor width in logical
    ''' coordinates. For example, 1920 device pixels over a monitor rectangle 1536 wide gives 1.25.
    ''' The result stays 1 when anything throws or the mode width reads as 0.
    ''' </summary>
    Public Function DisplayScaling() As Single
        'http://stackoverflow.com/questions/13150673/how-to-get-display-scaling-in-windows
        DisplayScaling = 1
        Try
            '現在の解像度（デバイス座標）と、論理座標の大きさを取得する。
            Dim hMon As Int32 = MonitorFromWindow(frmMain.Handle.ToInt32, MONITOR_DEFAULTTONEAREST)
            ' Both API results are read as raw byte buffers. Before each call the code writes the
            ' buffer's own length into it: 72 into the first four bytes here, and 124 into two
            ' bytes at offset 36 of dmex. Results are later copied out with RtlMoveMemory from
            ' fixed offsets.
            Dim miex(4 * 18 - 1) As Byte
            Dim mix As Int32 = 4 * 18
            RtlMoveMemory(miex(0), mix, 4)
            GetMonitorInfoA(hMon, miex(0))

            Dim dmex(4 * 31 - 1) As Byte
            Dim dmx As Int16 = 4 * 31
            RtlMoveMemory(dmex(4 * 9), dmx, 2)
            ' Bytes from offset 40 of the monitor buffer are passed as the device argument, which
            ' ties the settings query to the monitor found for frmMain's window.
            EnumDisplaySettingsA(miex(4 * 10), ENUM_CURRENT_SETTINGS, dmex(0))

            Dim deviceWidth As Int32
            RtlMoveMemory(deviceWidth, dmex(4 * 27), 4)
            Dim monitorWidth, monitorWidth0 As Int32
            ' The monitor width is the difference between the 4-byte values at offsets 12 and 4 of
            ' the monitor buffer.
            RtlMoveMemory(monitorWidth0, miex(4), 4)
            RtlMoveMemory(monitorWidth, miex(4 * 3), 4)
            If deviceWidth <> 0 Then
                DisplayScaling = deviceWidth / (monitorWidth - monitorWidth0)
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Function

    ''' <summary>
    ''' Removes every space, collapses runs of commas to one, and strips commas at both ends. For
    ''' example, " ,a,, ,b," becomes ",a,,,b," then ",a,b," then "a,b". A string of only commas and
    ''' spaces becomes empty.
    ''' </summary>
    Public Function SingleComma(ByVal t As String) As String
        t = Replace(t, " ", "")
        Do While InStr(t, ",,") > 0
            t = Replace(t, ",,", ",")
        Loop
        Do While Left(t, 1) = ","
            t = Mid(t, 2)
        Loop
        Do While Right(t, 1) = ","
            t = Left(t, Len(t) - 1)
        Loop
        Return t
    End Function

    ''' <summary>
    ''' Shifts stored column references after n columns are inserted at ipos in the object keyed by
    ''' sKey. Any reference at or to the right of ipos moves by n, so ipos 3 and n 2 turn
    ''' "OBJ|2|1|5|4" into "OBJ|2|1|7|4". Nothing changes when the key is empty, is absent from
    ''' MfCollection(MfPage), or belongs to an object with no name.
    ''' </summary>
    Public Sub HandleInsertCols(ByVal sKey As String, ByVal ipos As Integer, ByVal n As Integer)
        If String.IsNullOrEmpty(sKey) Then Exit Sub
        If Not MfCollection(MfPage).Exists(sKey) Then Exit Sub
        Dim m As MfMake = MfCollection(MfPage)(sKey)
        If m Is Nothing OrElse String.IsNullOrEmpty(m.ObjectName) Then Exit Sub
        ' Only the upper-cased name survives the lookup, because m is reused as the loop variable
        ' below.
        Dim sobjname As String = m.ObjectName.ToUpper
        For Each m In MfCollection(MfPage)
            If m.FigType = FigTypeConstants.FIG_LINE Then
                If Len(m.XFuncStr) Then
                    Dim t1() As String = Split(m.XFuncStr, "|")
                    ' Field 0 holds the object name, fields 1 and 3 hold columns, and fields 2 and
                    ' 4 hold rows, as the row handlers show. YFuncStr is split and rewritten only
                    ' when field 0 of XFuncStr matches the upper-cased name.
                    If t1(0) = sobjname Then
                        Dim t2() As String = Split(m.YFuncStr, "|")
                        ' Val returns a Double, and the shifted number is written back into the
                        ' string array as its text form.
                        If (ipos <= Val(t1(1))) Then t1(1) = Val(t1(1)) + n
                        If (ipos <= Val(t1(3))) Then t1(3) = Val(t1(3)) + n
                        If (ipos <= Val(t2(1))) Then t2(1) = Val(t2(1)) + n
                        If (ipos <= Val(t2(3))) Then t2(3) = Val(t2(3)) + n
                        m.XFuncStr = Join(t1, "|")
                        m.YFuncStr = Join(t2, "|")
                    End If
                End If
            ElseIf m.FigType = FigTypeConstants.FIG_GROUP Then
                If m.FundType = GROUP_BARGRAPH OrElse m.FundType = GROUP_BUNPU Then
                    If Len(m.LimZ1Str) <> 0 Then
                        Dim t1() As String = Split(m.LimZ1Str, "|")
                        If (t1(0) = sobjname) Then
                            If (ipos <= Val(t1(1))) Then t1(1) = Val(t1(1)) + n
                            If (ipos <= Val(t1(3))) Then t1(3) = Val(t1(3)) + n
                            m.LimZ1Str = Join(t1, "|")
                        End If
                    End If
                End If
            End If
        Next
        ' Every pubRange entry is shifted without checking its field 0. The list is replaced by a
        ' rebuilt one rather than edited in place.
        If Not pubRange Is Nothing Then
            Dim t As New List(Of String)
            For Each s1 As String In pubRange
                Dim t1() As String = Split(s1, "|")
                If (ipos <= Val(t1(1))) Then t1(1) = Val(t1(1)) + n
                If (ipos <= Val(t1(3))) Then t1(3) = Val(t1(3)) + n
                t.Add(Join(t1, "|"))
            Next
            pubRange = t
        End If
    End Sub

    ''' <summary>
    ''' Row counterpart of HandleInsertCols: the same lookup and scan, but fields 2 and 4 are
    ''' compared with jpos and moved by n.
    ''' </summary>
    Public Sub HandleInsertRows(ByVal sKey As String, ByVal jpos As Integer, ByVal n As Integer)
        If String.IsNullOrEmpty(sKey) Then Exit Sub
        If Not MfCollection(MfPage).Exists(sKey) Then Exit Sub
        Dim m As MfMake = MfCollection(MfPage)(sKey)
        If m Is Nothing OrElse String.IsNullOrEmpty(m.ObjectName) Then Exit Sub
        Dim sobjname As String = m.ObjectName.ToUpper
        For Each m In MfCollection(MfPage)
            If m.FigType = FigTypeConstants.FIG_LINE Then
                If Len(m.XFuncStr) Then
                    Dim t1() As String = Split(m.XFuncStr, "|")
                    If t1(0) = sobjname Then
                        Dim t2() As String = Split(m.YFuncStr, "|")
                        If (jpos <= Val(t1(2))) Then t1(2) = Val(t1(2)) + n
                        If (jpos <= Val(t1(4))) Then t1(4) = Val(t1(4)) + n
                        If (jpos <= Val(t2(2))) Then t2(2) = Val(t2(2)) + n
                        If (jpos <= Val(t2(4))) Then t2(4) = Val(t2(4)) + n
                        m.XFuncStr = Join(t1, "|")
                        m.YFuncStr = Join(t2, "|")
                    End If
                End If
            ElseIf m.FigType = FigTypeConstants.FIG_GROUP Then
                If m.FundType = GROUP_BARGRAPH OrElse m.FundType = GROUP_BUNPU Then
                    If Len(m.LimZ1Str) <> 0 Then
                        Dim t1() As String = Split(m.LimZ1Str, "|")
                        If t1(0) = sobjname Then
                            If (jpos <= Val(t1(2))) Then t1(2) = Val(t1(2)) + n
                            If (jpos <= Val(t1(4))) Then t1(4) = Val(t1(4)) + n
                            m.LimZ1Str = Join(t1, "|")
                        End If
                    End If
                End If
            End If
        Next
        If Not pubRange Is Nothing Then
            Dim t As New List(Of String)
            For Each s1 As String In pubRange
                Dim t1() As String = Split(s1, "|")
                If (jpos <= Val(t1(2))) Then t1(2) = Val(t1(2)) + n
                If (jpos <= Val(t1(4))) Then t1(4) = Val(t1(4)) + n
                t.Add(Join(t1, "|"))
            Next
            pubRange = t
        End If
    End Sub

    ''' <summary>
    ''' For the deletion of columns imin to imax, each column field is passed ByRef to
    ''' DeleteColsSub. The array element itself is therefore rewritten before the arrays are joined
    ''' back.
    ''' </summary>
    Public Sub HandleDeleteCols(ByVal sKey As String, ByVal imin As Integer, ByVal imax As Integer)
        If String.IsNullOrEmpty(sKey) Then Exit Sub
        If Not MfCollection(MfPage).Exists(sKey) Then Exit Sub
        Dim m As MfMake = MfCollection(MfPage)(sKey)
        If m Is Nothing OrElse String.IsNullOrEmpty(m.ObjectName) Then Exit Sub
        Dim sobjname As String = m.ObjectName.ToUpper
        For Each m In MfCollection(MfPage)
            If m.FigType = FigTypeConstants.FIG_LINE Then
                If Len(m.XFuncStr) Then
                    Dim t1() As String = Split(m.XFuncStr, "|")
                    If t1(0) = sobjname Then
                        Dim t2() As String = Split(m.YFuncStr, "|")
                        DeleteColsSub(t1(1), imin, imax)
                        DeleteColsSub(t1(3), imin, imax)
                        DeleteColsSub(t2(1), imin, imax)
                        DeleteColsSub(t2(3), imin, imax)
                        m.XFuncStr = Join(t1, "|")
                        m.YFuncStr = Join(t2, "|")
                    End If
                End If
            ElseIf m.FigType = FigTypeConstants.FIG_GROUP Then
                If m.FundType = GROUP_BARGRAPH OrElse m.FundType = GROUP_BUNPU Then
                    If Len(m.LimZ1Str) <> 0 Then
                        Dim t1() As String = Split(m.LimZ1Str, "|")
                        If (t1(0) = sobjname) Then
                            DeleteColsSub(t1(1), imin, imax)
                            DeleteColsSub(t1(3), imin, imax)
                            m.LimZ1Str = Join(t1, "|")
                        End If
                    End If
                End If
            End If
        Next
        ' As with insertion, every pubRange entry is adjusted whatever object it names.
        If Not pubRange Is Nothing Then
            Dim t As New List(Of String)
            For Each s1 As String In pubRange
                Dim t1() As String = Split(s1, "|")
                DeleteColsSub(t1(1), imin, imax)
                DeleteColsSub(t1(3), imin, imax)
                t.Add(Join(t1, "|"))
            Next
            pubRange = t
        End If
    End Sub

    ''' <summary>
    ''' Row counterpart of HandleDeleteCols, applying DeleteRowsSub to fields 2 and 4.
    ''' </summary>
    Public Sub HandleDeleteRows(ByVal sKey As String, ByVal jmin As Integer, ByVal jmax As Integer)
        If String.IsNullOrEmpty(sKey) Then Exit Sub
        If Not MfCollection(MfPage).Exists(sKey) Then Exit Sub
        Dim m As MfMake = MfCollection(MfPage)(sKey)
        If m Is Nothing OrElse String.IsNullOrEmpty(m.ObjectName) Then Exit Sub
        Dim sobjname As String = m.ObjectName.ToUpper
        For Each m In MfCollection(MfPage)
            If m.FigType = FigTypeConstants.FIG_LINE Then
                If Len(m.XFuncStr) Then
                    Dim t1() As String = Split(m.XFuncStr, "|")
                    If t1(0) = sobjname Then
                        Dim t2() As String = Split(m.YFuncStr, "|")
                        DeleteRowsSub(t1(2), jmin, jmax)
                        DeleteRowsSub(t1(4), jmin, jmax)
                        DeleteRowsSub(t2(2), jmin, jmax)
                        DeleteRowsSub(t2(4), jmin, jmax)
                        m.XFuncStr = Join(t1, "|")
                        m.YFuncStr = Join(t2, "|")
                    End If
                End If
            ElseIf m.FigType = FigTypeConstants.FIG_GROUP Then
                If m.FundType = GROUP_BARGRAPH OrElse m.FundType = GROUP_BUNPU Then
                    If Len(m.LimZ1Str) <> 0 Then
                        Dim t1() As String = Split(m.LimZ1Str, "|")
                        If (t1(0) = sobjname) Then
                            DeleteRowsSub(t1(2), jmin, jmax)
                            DeleteRowsSub(t1(4), jmin, jmax)
                            m.LimZ1Str = Join(t1, "|")
                        End If
                    End If
                End If
            End If
        Next
        If Not pubRange Is Nothing Then
            Dim t As New List(Of String)
            For Each s1 As String In pubRange
                Dim t1() As String = Split(s1, "|")
                DeleteRowsSub(t1(2), jmin, jmax)
                DeleteRowsSub(t1(4), jmin, jmax)
                t.Add(Join(t1, "|"))
            Next
            pubRange = t
        End If
    End Sub

    ''' <summary>
    ''' With imin 3 and imax 5, three columns go. A reference to 7 becomes 4, a reference inside the
    ''' range such as 4 collapses to 2 (the column just before the gap), and 2 stays. When imin is 0
    ''' or less, a reference inside the range is left unchanged.
    ''' </summary>
    Private Sub DeleteColsSub(ByRef s As String, ByVal imin As Integer, ByVal imax As Integer)
        Dim ival As Integer = Val(s)
        If imax < ival Then
            s = ival - (imax - imin + 1)
        ElseIf imin <= ival AndAlso imin > 0 Then
            s = imin - 1
        End If
    End Sub

    ''' <summary>
    ''' Same arithmetic as DeleteColsSub, applied to row numbers. For example, jmin 1 and jmax 1
    ''' move row 5 to 4 and row 1 to 0.
    ''' </summary>
    Private Sub DeleteRowsSub(ByRef s As String, ByVal jmin As Integer, ByVal jmax As Integer)
        Dim ival As Integer = Val(s)
        If jmax < ival Then
            s = ival - (jmax - jmin + 1)
        ElseIf jmin <= ival AndAlso jmin > 0 Then
            s = jmin - 1
        End If
    End Sub

    ''' <summary>
    ''' Builds a pipe-separated string in the layout that the Handle* routines and GetParamLByIndex
    ''' split. For example, JoinStr("OBJ", 2, 1, 5, 4) gives "OBJ|2|1|5|4".
    ''' </summary>
    Public Function JoinStr(ByVal ParamArray s() As Object) As String
        Return Join(s, "|")
    End Function

    '********************************************************************************
    '処理　：単純な統計量を計算し、表示する。
    '********************************************************************************
    Public Sub DoDisplayCommon(ByVal tsrc As String, ByVal Index As Integer,
                               Optional ByVal nQTLIndex As Integer = 0)
        ' Index selects the output: 5 lists whiskers, quartiles and range, 2 sample SD, 3
        ' population SD, and 4 standard error. Any other value shows only the mean. nQTLIndex is
        ' passed through to GetQuartile.
        Dim i, n As Integer
        Dim tArr() As String = Split(tsrc, vbNewLine)
        Dim nMax As Integer = (UBound(tArr) + 1)
        Dim r_mean, r_sd, r_tmp As Double
        Dim pVal(nMax - 1) As Single
        Dim t_max, t_min, med_val As Single

        'データから打ち切りを除いて実数に変換し、平均、最小、最大を求める
        For i = 0 To (nMax - 1)
            ' Blank lines are skipped, and kept values are packed at the front of pVal, so only
            ' its first n entries are used afterwards. An evaluation error is raised as a runtime
            ' error and leaves the routine.
            If Len(Trim$(tArr(i))) Then
                pVal(n) = Eval(tArr(i)).Real
                If EvalError() Then
                    Error EvalError()
                End If
                n = n + 1
            End If
        Next i

        'データがない場合は何もしない
        If n = 0 Then Exit Sub

        ' Minimum and maximum start from the first kept value, so all-negative data work. The sum
        ' is accumulated in Double although the values are stored as Single.
        t_max = pVal(0)
        t_min = pVal(0)
        For i = 0 To (n - 1)
            If pVal(i) < t_min Then t_min = pVal(i)
            If pVal(i) > t_max Then t_max = pVal(i)
            r_mean = r_mean + pVal(i)
        Next i
        r_mean = r_mean / n

        ' r_sd holds only the sum of squared deviations here, and becomes a statistic in the Index
        ' branches. For 2, 4, 6 the mean is 4 and the sum is 8, giving SD 2, SDn about 1.633 and
        ' SE about 1.155.
        For i = 0 To (n - 1)
            r_tmp = pVal(i) - r_mean
            r_sd = r_sd + (r_tmp * r_tmp)
        Next i

        CenterAlign(frmInfoText, DLG_VERTPOS.DVP_Center)
        With frmInfoText
            .Text = "結果の表示"
            .Clear()
            If Index = 5 Then
                Dim Q1, Q3 As Single
                Dim wMax, wMin As Single
                GetQuartile(pVal, n, med_val, Q1, Q3, wMin, wMax, nQTLIndex)
                ' Whiskers returned by GetQuartile are clamped to the observed data range.
                If wMax > t_max Then wMax = t_max
                If wMin < t_min Then wMin = t_min
                .Add("ひげの最小値   = " & wMin)
                .Add("第1四分位値    = " & Q1)
                .Add("中 央 値       = " & med_val)
                .Add("第3四分位値    = " & Q3)
                .Add("ひげの最大値   = " & wMax)
                .Add("データの最小値 = " & t_min)
                .Add("データの最大値 = " & t_max)
            Else
                .Add("平均 = " & CSng(r_mean))
                Select Case Index
                    Case 2
                        If n > 1 Then
                            ' With a single value the n - 1 divisor would be zero, so SD and SE
                            ' are shown as 0. SDn needs no guard because n is at least 1 here.
                            r_sd = Math.Sqrt(r_sd / (n - 1))
                        Else
                            r_sd = 0
                        End If
                        .Add("SD   = " & CSng(r_sd))
                    Case 3
                        r_sd = Math.Sqrt(r_sd / n)
                        .Add("SDn  = " & CSng(r_sd))
                    Case 4
                        If n > 1 Then
                            r_sd = Math.Sqrt(r_sd / (n - 1)) / Math.Sqrt(n)
                        Else
                            r_sd = 0
                        End If
                        .Add("SE   = " & CSng(r_sd))
                End Select
            End If
            ' Puts the caret after the last line of text.
            .TextBox1.SelectionStart = .TextBox1.TextLength
        End With
    End Sub

    '********************************************************************************
    '処理　：選択されている変数の平均、最大、最小、SD、SDn、SE、4分位をクリップボードにコピーする
    '********************************************************************************
    Public Sub DoCopyCommon(ByVal tsrc As String, ByVal Index As Integer,
                            Optional ByVal nQTLIndex As Integer = 0)
        ' Nothing is copied unless ClearClipboard succeeds. Index 0 copies the source text
        ' unchanged. The other indexes parse and reduce the text exactly as DoDisplayCommon does.
        If ClearClipboard(ClipboardConstants.Text) = False Then Exit Sub

        If Index = 0 Then
            Clipboard.SetText(tsrc)
            Exit Sub
        End If
        Dim nMax As Integer, n As Integer, i As Integer
        Dim tArr() As String = Split(tsrc, vbNewLine)
        nMax = (UBound(tArr) + 1)
        Dim pVal(nMax - 1) As Single
        Dim r_mean, r_sd, r_tmp As Double
        Dim t_max, t_min As Single
        Dim med_val, Q1, Q3 As Single
        Dim wMax, wMin As Single

        'データから打ち切りを除いて実数に変換し、平均、最小、最大を求める
        For i = 0 To (nMax - 1)
            If Len(Trim$(tArr(i))) Then
                pVal(n) = Eval(tArr(i)).Real
                If EvalError() Then
                    Error EvalError()
                End If
                n = n + 1
            End If
        Next i

        'データがない場合は何もしない
        If n = 0 Then Exit Sub

        t_max = pVal(0)
        t_min = pVal(0)
        For i = 0 To (n - 1)
            If pVal(i) < t_min Then t_min = pVal(i)
            If pVal(i) > t_max Then t_max = pVal(i)
            r_mean = r_mean + pVal(i)
        Next i
        r_mean = r_mean / n

        For i = 0 To (n - 1)
            r_tmp = pVal(i) - r_mean
            r_sd = r_sd + (r_tmp * r_tmp)
        Next i

        If Index = 5 Then
            GetQuartile(pVal, n, med_val, Q1, Q3, wMin, wMax, nQTLIndex)
            If wMax > t_max Then wMax = t_max
            If wMin < t_min Then wMin = t_min
            ' Eight lines are copied in this order: whisker minimum, Q1, median, Q3, whisker
            ' maximum, an empty line from the Nothing element, data minimum and data maximum.
            Clipboard.SetText(Join(New String() {wMin, Q1, med_val, Q3, wMax, Nothing, t_min, t_max}, vbNewLine))
            Exit Sub
        End If

        If Index = 1 Then
            ' Index 1 copies the mean alone.
            Clipboard.SetText(CSng(r_mean))
            Exit Sub
        End If

        Select Case Index
            Case 2
                If n > 1 Then
                    r_sd = Math.Sqrt(r_sd / (n - 1))
                Else
                    r_sd = 0
                End If
            Case 3
                r_sd = Math.Sqrt(r_sd / n)
            Case 4
                If n > 1 Then
                    r_sd = Math.Sqrt(r_sd / (n - 1)) / Math.Sqrt(n)
                Else
                    r_sd = 0
                End If
        End Select
        ' For indexes 2 to 4, the mean and the chosen spread statistic go on two lines, e.g. 4 and
        ' 2 for the sample SD of 2, 4, 6.
        Clipboard.SetText(CSng(r_mean) & vbNewLine & CSng(r_sd))
    End Sub

    ''' <summary>
    ''' Returns field Index of a pipe-separated string as a number, so "OBJ|3|7" with Index 2 gives
    ''' 7. An empty string, or an Index past the last field, returns DefaultValue. Val yields a
    ''' Double, which is rounded when returned as Integer.
    ''' </summary>
    Public Function GetParamLByIndex(ByVal s As String, ByVal Index As Integer, Optional ByVal DefaultValue As Integer = 0) As Integer
        If String.IsNullOrEmpty(s) = False Then
            Dim salls() As String = Split(s, "|")
            If Index <= UBound(salls) Then
                Return Val(salls(Index))
            End If
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Shows an information message and returns True when the clipboard holds no text or only
    ''' whitespace, so paste callers can stop. Otherwise it returns False without a message.
    ''' </summary>
    Public Function IsClipboardEmpty() As Boolean
        If Clipboard.ContainsText() = False OrElse Len(Trim$(Clipboard.GetText())) <= 0 Then
            GMsgBox("貼り付けて作成するときは、グラフの値またはデータをクリップボードにコピーしてから実行してください。", vbInformation, "", Nothing, 0)
            Return True
        End If

        Return False
    End Function
End Module
