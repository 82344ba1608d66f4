' Implements main-form menu commands that act on objects of the current page. These commands swap
' X and Y of a grouped line against the axis placed over it, and copy function parameters, comment
' variables or box plot statistics to the clipboard as a tab-separated grid. They also give every
' selected function object one range and point count, and finish a file merge. The copy commands
' share one pattern: collect the qualifying objects, clear their Operated flags, then repeatedly
' take the unconsumed object highest on the page, leftmost on ties, as the next column. Commands
' that change objects call SetUndo before the first change, then recompute points, Redraw and set
' bEditFlag. Each note to the user is shown on every run until the user ticks its box, which a
' Static flag of that command remembers.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds a file name string; the only write shown here is DoCombineFiles setting it to empty
    ''' after a successful merge.
    ''' </summary>
    Private sOpeningFile As String

#Region "メニュー「アクティブオブジェクト」"
    ''' <summary>
    ''' Reads the limits of the axis lying exactly over the active grouped line, then converts every
    ''' vertex of each line child from drawing units to axis values. It then writes the old Y value
    ''' back on the X scale and the old X value on the Y scale, so the polyline is mirrored about
    ''' the axis diagonal inside the same box.
    ''' </summary>
    Private Sub DoSwapDataXY()
        ' ---------------------------------------------------------------
        '       機能      : アクティブな折れ線におけるデータ点のXY座標を交換する
        '                   (補助関数)
        '       返り値    : なし 
        '       機能説明  : 
        '       備考      : 
        ' ---------------------------------------------------------------
        Static bSwapDataXYMsgChecked As Boolean
        Dim FromX, ToX, FromY, ToY As Single
        Dim XLogType, YLogType As Boolean
        Dim fMinX As Single
        Dim fMinY As Single
        Dim fMaxX As Single
        Dim fMaxY As Single
        Dim axisObj As MfMake
        Dim child As MfMake
        Dim objActive As MfMake

        ' Only a grouped line qualifies; its bounding box is what a matching axis must have.
        objActive = MfActive
        If objActive Is Nothing Then Exit Sub
        If Not objActive.IsGroupLine Then Exit Sub

        fMinX = objActive.MinX
        fMinY = objActive.MinY
        fMaxX = objActive.MaxX
        fMaxY = objActive.MaxY
        ' Only top-level objects of the current page are searched; the first axis whose position
        ' and size equal the line's box supplies the limits, which are held as expression strings
        ' and evaluated to numbers.
        For Each axisObj In MfCollection(MfPage)
            If axisObj.NoParent Then
                If axisObj.FundType = "axis" Then
                    If axisObj.PosSizeMatch(fMinX, fMinY, fMaxX, fMaxY) Then
                        With axisObj
                            FromX = Eval(.LimX1Str).Real
                            FromY = Eval(.LimY1Str).Real
                            ToX = Eval(.LimX2Str).Real
                            ToY = Eval(.LimY2Str).Real
                            XLogType = .LogX
                            YLogType = .LogY
                        End With
                        Exit For
                    End If
                End If
            End If
        Next axisObj
        ' If no matching axis was found, all limits stay 0, so this test also catches the missing
        ' axis. It also stops the division by ToX - FromX further on.
        If FromX = ToX Then
            Call GMsgBox("データのX座標とY座標を交換するには、グループ化された直線オブジェクトと同じ位置に座標軸を配置しておく必要があります。", MsgBoxStyle.Information, "")
            Exit Sub
        End If
        If Not bSwapDataXYMsgChecked Then
            ' SetFeedback is called before GMsgBox and Checked is read after it closes; that state
            ' becomes the static flag.
            Call frmMsgBox.SetFeedback()
            Call GMsgBox("折れ線の背面にある座標軸オブジェクトにもとづいて、データ点を逆算し、X座標とY座標を交換します。<BR>使用されるデータ点の値は、折れ線を作成したときの元データではないことに留意してください。", MsgBoxStyle.Information, "")
            bSwapDataXYMsgChecked = frmMsgBox.Checked()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim n As Integer
        Dim x, y As Double
        ' Undo state is recorded once, before any vertex is rewritten.
        Call SetUndo()
        On Error GoTo ErrorHandler
        For Each child In objActive.Children
            With child
                ' Only plain line children carry data points; other children of the group are left
                ' as they are.
                If .FigType = FigTypeConstants.FIG_LINE Then
                    For n = 0 To .DataCount - 1
                        ' 元座標軸座標における座標値に直す
                        If XLogType Then
                            ' Drawing X runs from fMinX to fMaxX and maps linearly onto
                            ' FromX..ToX; on a log axis the mapping is linear in log space.
                            ' For example, with fMinX=0, fMaxX=100, FromX=1, ToX=100 and
                            ' DataX=50, x = exp(0.5*ln 100) = 10.
                            x = Math.Exp(Math.Log(FromX) + (.DataX(n) - fMinX) * (Math.Log(ToX) - Math.Log(FromX)) / (fMaxX - fMinX))
                        Else
                            x = FromX + (.DataX(n) - fMinX) * (ToX - FromX) / (fMaxX - fMinX)
                        End If
                        If YLogType Then
                            y = Math.Exp(Math.Log(FromY) + (.DataY(n) - fMaxY) * (Math.Log(ToY) - Math.Log(FromY)) / (fMinY - fMaxY))
                        Else
                            ' In this mapping drawing Y grows downward, so fMaxY (bottom of the
                            ' box) corresponds to FromY and fMinY to ToY. With fMinY=0, fMaxY=100,
                            ' FromY=0, ToY=10 and DataY=25, y = (25-100)*10/(0-100) = 7.5.
                            y = FromY + (.DataY(n) - fMaxY) * (ToY - FromY) / (fMinY - fMaxY)
                        End If
                        ' ここでX座標とY座標が逆転する
                        If XLogType Then
                            ' The old Y value is placed on the X axis scale, so a value outside
                            ' FromX..ToX lands outside the box. On a log axis it must be
                            ' positive for Math.Log to give a finite result.
                            .DataX(n) = fMinX + (Math.Log(y) - Math.Log(FromX)) * (fMaxX - fMinX) / (Math.Log(ToX) - Math.Log(FromX))
                        Else
                            ' Linear example with fMinX=0, fMaxX=100, FromX=0 and ToX=10: a point
                            ' with DataX=50 had x=5 and, from the Y example, y=7.5, so its new
                            ' DataX = 0 + (7.5-0)*100/10 = 75.
                            .DataX(n) = fMinX + (y - FromX) * (fMaxX - fMinX) / (ToX - FromX)
                        End If
                        If YLogType Then
                            .DataY(n) = fMaxY + (Math.Log(x) - Math.Log(FromY)) * (fMinY - fMaxY) / (Math.Log(ToY) - Math.Log(FromY))
                        Else
                            ' Same example on the Y scale: new DataY = 100 + (5-0)*(0-100)/10 =
                            ' 50, so the drawing point (50,25) becomes (75,50).
                            .DataY(n) = fMaxY + (x - FromY) * (fMinY - fMaxY) / (ToY - FromY)
                        End If
                    Next n
                    ' CalcPoints runs once per line, after all of its vertices have been
                    ' rewritten.
                    .CalcPoints()
                End If
            End With
        Next child
        bEditFlag = True
        Call Redraw(False)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrorHandler:
    End Sub
#End Region


#Region "メニュー「データ」"
    ''' <summary>
    ''' The menu text is stored in pubDialogTitle first, and any exception from the command is
    ''' discarded, so EndMenu runs after success and failure alike.
    ''' </summary>
    Private Sub MenuData_CopyParam_Click(sender As Object, e As EventArgs) Handles MenuData_CopyParam.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            Call DoCopyParam()
        Catch ex As Exception
        End Try
        Call EndMenu()
    End Sub
    ''' <summary>
    ''' Collects selected top-level function objects that allow parameter copying and takes each
    ''' one's value list from CopyParam. Each list becomes one column of a tab-separated grid put on
    ''' the clipboard as text, with columns ordered top to bottom, then left to right.
    ''' </summary>
    Sub DoCopyParam()
        ' ---------------------------------------------------------------
        '       機能      : 選択されている関数オブジェクトのパラメータをクリップボードにコピーする
        '       返り値    : なし 
        '       機能説明  : 複数の関数オブジェクトを選択したときは、上から順に、左から順にオブジェクトの
        '                   パラメータを格納する
        '       備考      : 
        ' ---------------------------------------------------------------
        Static bCopyParamMsgChecked As Boolean
        Dim obj As MfMake
        Dim funcList As New MfPageObj
        Dim nCount As Integer
        Dim sParams As String()
        Dim nMax, nIdx, nCol As Integer
        Dim flag As Boolean
        Dim table As String(,)
        Dim keyX, keyY As Single
        Dim target As MfMake

        For Each obj In MfCollection(MfPage)
            If (obj.NoParent And obj.Selected) Then
                If (obj.FigType = FigTypeConstants.FIG_FUNC1) Or (obj.FigType = FigTypeConstants.FIG_FUNC2) Then
                    If obj.CanCopyParam Then
                        funcList.Add(obj)
                    End If
                End If
            End If
        Next obj
        nCount = funcList.Count
        If nCount = 0 Then Exit Sub
        If Not bCopyParamMsgChecked Then
            Call frmMsgBox.SetFeedback()
            Call GMsgBox("選択された関数オブジェクトのループ前処理に記述された変数の値をクリップボードに格納します。<BR>複数の関数オブジェクトを選択したときは、上から順に、左から順に変数の値を格納します。", MsgBoxStyle.Information, "")
            bCopyParamMsgChecked = frmMsgBox.Checked()
        End If

        ' nMax ends as the largest upper bound of all lists, and flag records that at least two
        ' lists differ in length. For bounds 2, 4 and 3, nMax becomes 4 and flag is set.
        nMax = -1
        For Each obj In funcList
            ' Operated marks objects already placed in a column; every object starts the ordering
            ' loop cleared.
            obj.Operated = False
            sParams = obj.CopyParam()
            If nMax = -1 Then
                nMax = UBound(sParams)
            Else
                nIdx = UBound(sParams)
                If nIdx <> nMax Then
                    flag = True
                    If nIdx > nMax Then nMax = nIdx
                End If
            End If
        Next obj
        If flag Then
            If GMsgBox("選択されている関数オブジェクトの中に、ループ前処理に記述された変数の個数が一致しないものがあります。<BR 2>続行しますか。", MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then Exit Sub
        End If

        ' Rows are value indexes and columns are objects; cells past the end of a shorter list
        ' stay Nothing, which concatenates as an empty string, so those cells come out blank.
        ReDim table(nMax, nCount - 1)
        nCol = 0
        ' Each pass picks the unconsumed object with the smallest truncated top, then the smallest
        ' truncated left. For objects at (MinX,MinY) = (50.7,10.2), (20,10.9) and (5,30), the
        ' first two share top 10, so (20,10.9) becomes column 0, (50.7,10.2) column 1 and (5,30)
        ' column 2.
        Do
            keyX = 1.0E+33
            keyY = 1.0E+33
            target = Nothing
            For Each obj In funcList
                If obj.Operated = False Then
                    ' Int drops the fraction, so objects whose tops fall in the same whole unit
                    ' count as one row and are ordered by left edge.
                    If Int(obj.MinY) < keyY Then
                        keyY = Int(obj.MinY)
                        keyX = Int(obj.MinX)
                        target = obj
                    ElseIf Int(obj.MinY) = keyY Then
                        If Int(obj.MinX) < keyX Then
                            keyX = Int(obj.MinX)
                            target = obj
                        End If
                    End If
                End If
            Next obj
            ' The loop ends once every object is Operated; by then nCol equals the number of
            ' objects.
            If target Is Nothing Then
                Exit Do
            Else
                target.Operated = True
                sParams = target.CopyParam()
                For nIdx = 0 To UBound(sParams)
                    table(nIdx, nCol) = sParams(nIdx)
                Next
            End If
            nCol = nCol + 1
        Loop
        ' Cells are tab-separated and each row ends with a newline; a clipboard failure is shown
        ' to the user instead of being raised.
        Try
            Dim temp As String = ""
            For nIdx = 0 To UBound(table, 1)
                For nCol = 0 To nCount - 1
                    If nCol < nCount - 1 Then
                        temp = temp & table(nIdx, nCol) & vbTab
                    Else
                        temp = temp & table(nIdx, nCol) & vbNewLine
                    End If
                Next nCol
            Next nIdx
            Call ClearClipboard(ClipboardConstants.Text)
            Clipboard.SetText(temp)
        Catch ex As Exception
            Call GMsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' For each box plot child of bgg, parses its comma-separated data and gets the five box plot
    ''' values from GetQuartile, plus the data minimum and maximum. It then copies them as a
    ''' seven-row, tab-separated grid with one column per plot.
    ''' </summary>
    Private Sub DoCopyQuartiles(ByVal bgg As MfMake)
        Static bCopyQuartilesMsgChecked As Boolean
        Dim nChild, nIdx, nCol As Integer
        Dim values() As Single
        Dim sValues() As String
        Dim fMedian As Single
        Dim fLowerQ As Single
        Dim fUpperQ As Single
        Dim fLowerW As Single
        Dim fUpperW As Single
        Dim child As MfMake
        Dim keyX, keyY As Single
        Dim sText As String
        Dim target As MfMake
        Dim flag As Boolean
        Dim table(,) As Single
        Dim nValue, nData As Integer
        Dim fMin, fMax As Single

        ' An empty group, or one holding any child that is not a box plot, stops the command
        ' before any note or clipboard change.
        nChild = bgg.ChildrenCount()
        If nChild = 0 Then Exit Sub
        ' 箱ひげ図以外の分布図が含まれている場合はエラー
        For Each child In bgg.Children
            If Not child.IsBoxWhisker() Then
                flag = True : Exit For
            End If
        Next child
        If flag Then
            Call GMsgBox("箱ひげ図以外の分布グラフを含む場合はこのコマンドは実行できません。")
            Exit Sub
        End If

        If Not bCopyQuartilesMsgChecked Then
            Call frmMsgBox.SetFeedback()
            Call GMsgBox("選択された箱ひげ図の5つの基準値およびデータの最小値と最大値をクリップボードに格納します。<BR>箱ひげ図を上から順に、左から順に処理します。", MsgBoxStyle.Information, "")
            bCopyQuartilesMsgChecked = frmMsgBox.Checked()
        End If

        For Each child In bgg.Children
            child.Operated = False
        Next child
        ' Rows in order: lower whisker, lower quartile, median, upper quartile, upper whisker,
        ' minimum, maximum.
        ReDim table(6, nChild - 1)
        nCol = 0
        Do
            keyX = 1.0E+33
            keyY = 1.0E+33
            target = Nothing
            For Each child In bgg.Children
                If child.Operated = False Then
                    ' Positions are rounded to three decimals rather than truncated, so only tops
                    ' equal after that rounding share a row and are then ordered by left edge.
                    If System.Math.Round(child.MinY, 3) < keyY Then
                        keyY = System.Math.Round(child.MinY, 3)
                        keyX = System.Math.Round(child.MinX, 3)
                        target = child
                    ElseIf System.Math.Round(child.MinY, 3) = keyY Then
                        If System.Math.Round(child.MinX, 3) < keyX Then
                            keyX = System.Math.Round(child.MinX, 3)
                            target = child
                        End If
                    End If
                End If
            Next child
            If target Is Nothing Then
                Exit Do
            Else
                target.Operated = True
                ' Blank entries are skipped, and values holds the nData parsed numbers in its
                ' first slots. For "3, ,5," only 3 and 5 are kept, so nData = 2.
                sValues = Split(target.BGValue, ",")
                nValue = UBound(sValues) + 1
                ReDim values(nValue - 1)
                nData = 0
                For nIdx = 0 To nValue - 1
                    If Len(Trim(sValues(nIdx))) > 0 Then
                        values(nData) = Eval(sValues(nIdx)).Real
                        nData = nData + 1
                    End If
                Next nIdx
                ' A plot with no values takes no column and nCol does not advance, so the unused
                ' columns at the right keep their zero defaults and are still written below.
                If nData > 0 Then
                    fMax = values(0)
                    fMin = values(0)
                    For nIdx = 0 To nData - 1
                        If values(nIdx) < fMin Then fMin = values(nIdx)
                        If values(nIdx) > fMax Then fMax = values(nIdx)
                    Next nIdx
                    ' GetQuartile fills the median, quartiles and whiskers from the first nData
                    ' entries of values, with target.GetBunpuQTL() passed as its last argument.
                    Call GetQuartile(values, nData, fMedian, fLowerQ, fUpperQ, fLowerW, fUpperW, target.GetBunpuQTL())
                    ' Whiskers are clamped to the actual data range, so neither reaches past the
                    ' smallest or largest value.
                    If fUpperW > fMax Then fUpperW = fMax
                    If fLowerW < fMin Then fLowerW = fMin
                    table(0, nCol) = fLowerW
                    table(1, nCol) = fLowerQ
                    table(2, nCol) = fMedian
                    table(3, nCol) = fUpperQ
                    table(4, nCol) = fUpperW
                    table(5, nCol) = fMin
                    table(6, nCol) = fMax
                    nCol = nCol + 1
                End If
            End If
        Loop
        For nIdx = 0 To 6
            For nCol = 0 To nChild - 1
                If nCol < nChild - 1 Then
                    sText = sText & table(nIdx, nCol) & vbTab
                Else
                    sText = sText & table(nIdx, nCol) & vbNewLine
                End If
            Next nCol
        Next nIdx
        Call ClearClipboard(ClipboardConstants.Text)
        Clipboard.SetText(sText)
    End Sub

    ''' <summary>
    ''' Copies values written as name=value lines in the comments of the selected top-level function
    ''' objects. Names found in the first object's comment are listed in the prompt, and the user's
    ''' comma-separated list picks which ones to copy. Each object fills one column, top to bottom
    ''' then left to right, of a tab-separated grid on the clipboard.
    ''' </summary>
    Sub DoCopyComment()
        ' Remembers the last non-empty name list and offers it as the default next time.
        Static sCopyCommentDefault As String
        Static bCopyCommentMsgChecked As Boolean
        Dim nIdx, nCol, nPos, nRow, nCount As Integer
        Dim sComment, sNames, sInput As String
        Dim sLines() As String
        Dim obj As MfMake
        Dim funcList As MfPageObj = New MfPageObj
        Dim flag As Boolean
        Dim table As String(,)
        Dim keyX, keyY As Single
        Dim target As MfMake
        Dim sDummy As String

        For Each obj In MfCollection(MfPage)
            If (obj.NoParent And obj.Selected) Then
                If (obj.FigType = FigTypeConstants.FIG_FUNC1) Or (obj.FigType = FigTypeConstants.FIG_FUNC2) Then
                    funcList.Add(obj)
                End If
            End If
        Next obj
        nCount = funcList.Count()
        If nCount = 0 Then Exit Sub
        If Not bCopyCommentMsgChecked Then
            Call frmMsgBox.SetFeedback()
            Call GMsgBox("選択された関数オブジェクトのコメント欄に記述された変数の値をクリップボードに格納します。<BR>複数の関数オブジェクトを選択したときは、上から順に、左から順に変数の値を格納します。", MsgBoxStyle.Information, "")
            bCopyCommentMsgChecked = frmMsgBox.Checked()
        End If

        sComment = funcList.Item(1).CommentStr
        ' 名前の一覧を作成する
        sNames = ""
        ' A line's text before its first "=" is taken as a name; for the lines "a=1" and "b = 2"
        ' the prompt lists "a" and "b ".
        sLines = Split(sComment, vbNewLine)
        nRow = UBound(sLines)
        For nIdx = 0 To nRow
            nPos = InStr(sLines(nIdx), "=")
            If nPos > 0 Then
                sNames = sNames & Strings.Left(sLines(nIdx), nPos - 1) & vbNewLine
            End If
        Next nIdx
        If Len(sNames) > 0 Then sNames = sNames & vbNewLine
        sDummy = ""
        sInput = GInputBox(Nothing, sNames & "コピーする変数名をカンマ区切りで入力してください。<BR>変数はコメント欄に「変数名=値」の形式で記述されている必要があります。<BR>変数名の大文字と小文字は区別しません。", "", sCopyCommentDefault, "", sDummy, False)
        If Len(Trim(sInput)) = 0 Then Exit Sub
        sCopyCommentDefault = sInput
        ' nRow is the index of the last requested name: "a,b,c" gives 2, so the table has three
        ' rows.
        If InStr(sInput, ",") = 0 Then
            nRow = 0
        Else
            nRow = UBound(Split(sInput, ","))
        End If
        For Each obj In funcList
            obj.Operated = False
        Next obj
        ' This pass only checks whether any object lacks a requested name. In the ordering loop
        ' below, sLines is read after each CopyComment call as that object's values.
        For Each obj In funcList
            If Not obj.CopyComment(sInput, sLines) Then
                flag = True : Exit For
            End If
        Next obj
        If flag Then
            If GMsgBox("選択されている関数オブジェクトの中に、コメント欄に指定された変数が存在しないものがあります。<BR 2>続行しますか。", MsgBoxStyle.YesNo, "") = MsgBoxResult.No Then Exit Sub
        End If
        ReDim table(nRow, nCount - 1)
        nCol = 0
        Do
            keyX = 1.0E+33
            keyY = 1.0E+33
            target = Nothing
            For Each obj In funcList
                If obj.Operated = False Then
                    If Int(obj.MinY) < keyY Then
                        keyY = Int(obj.MinY)
                        keyX = Int(obj.MinX)
                        target = obj
                    ElseIf Int(obj.MinY) = keyY Then
                        If Int(obj.MinX) < keyX Then
                            keyX = Int(obj.MinX)
                            target = obj
                        End If
                    End If
                End If
            Next obj
            If target Is Nothing Then
                Exit Do
            Else
                target.Operated = True
                ' The result is ignored here, because the user has already chosen to continue
                ' despite missing names.
                Call target.CopyComment(sInput, sLines)
                For nIdx = 0 To UBound(sLines)
                    table(nIdx, nCol) = sLines(nIdx)
                Next
            End If
            nCol = nCol + 1
        Loop
        ' Only rows 0 to nRow are written, one per requested name.
        Try
            Dim temp As String = ""
            For nIdx = 0 To nRow
                For nCol = 0 To nCount - 1
                    If nCol < nCount - 1 Then
                        temp = temp & table(nIdx, nCol) & vbTab
                    Else
                        temp = temp & table(nIdx, nCol) & vbNewLine
                    End If
                Next nCol
            Next nIdx
            Call ClearClipboard(ClipboardConstants.Text)
            Clipboard.SetText(temp)
        Catch ex As Exception
            Call GMsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region

#Region "メニュー「分布域」"
    ''' <summary>
    ''' Asks for a minimum, a maximum and optionally a point count, prefilled with the active
    ''' function object's current values, then applies them to every selected top-level function
    ''' object.
    ''' </summary>
    Private Sub DoSetRange()
        ' ---------------------------------------------------------------
        '       機能      : 選択されている関数描画オブジェクトの独立変数の範囲と描画点数をすべて同一に設定し直す
        '       返り値    : なし 
        '       機能説明  : 
        '       備考      : 
        ' ---------------------------------------------------------------
        Dim sInput, MinStr, MaxStr, PointStr As String
        Dim nPos As Integer
        Dim obj As MfMake
        Dim objActive As MfMake
        Dim sDummy As String

        ' The active object must be a function object; it supplies the prefilled text and the
        ' point count when none is entered.
        objActive = MfActive
        If objActive Is Nothing Then Exit Sub
        If (objActive.FigType <> FigTypeConstants.FIG_FUNC1) And (objActive.FigType <> FigTypeConstants.FIG_FUNC2) Then
            Exit Sub
        End If

lblInput:
        sInput = "独立変数の最小値と最大値をカンマで区切って入力してください。<BR>3番目の引数で関数の描画点数を指定することもできます。"
        sDummy = ""
        sInput = Narrow(GInputBox(Nothing, sInput, "", objActive.MinStr & ", " & objActive.MaxStr & ", " & objActive.PointStr, "", sDummy, False))
        ' Empty input cancels, and input with no separating comma asks again.
        If Len(sInput) = 0 Then Exit Sub
        ' SmartComma gives the position of a separating comma, or 0 or less when there is none.
        ' For "0,10,200", MinStr is "0" and the rest "10,200" splits into MaxStr "10" and PointStr
        ' "200". For "0,10", PointStr keeps the active object's value.
        nPos = SmartComma(1, sInput)
        If nPos <= 0 Then GoTo lblInput
        MinStr = Strings.Left(sInput, nPos - 1)
        MaxStr = Mid(sInput, nPos + 1)
        nPos = SmartComma(1, MaxStr)
        If nPos > 0 Then
            PointStr = Mid(MaxStr, nPos + 1)
            MaxStr = Strings.Left(MaxStr, nPos - 1)
        Else
            PointStr = objActive.PointStr
        End If

        ' Every selected top-level function object is compared, so the range is set when any of
        ' them differs from the input, even if the active one already has it.
        Dim bDiffer As Boolean = False
        For Each obj In MfCollection(MfPage)
            With obj
                If (.NoParent And .Selected) And (.FigType = FigTypeConstants.FIG_FUNC1 Or .FigType = FigTypeConstants.FIG_FUNC2) Then
                    If (.MinStr <> MinStr) Or (.MaxStr <> MaxStr) Or (.PointStr <> PointStr) Then bDiffer = True
                End If
            End With
        Next obj
        ' Undo is recorded and objects are changed only when something differs, so an unchanged
        ' entry leaves both the undo buffer and bEditFlag untouched.
        If bDiffer Then

            ' アンドゥバッファにオブジェクトの現在の状態を記録しておく
            Call SetUndo()
            For Each obj In MfCollection(MfPage)
                With obj
                    If (.NoParent And .Selected) Then
                        If (.FigType = FigTypeConstants.FIG_FUNC1 Or .FigType = FigTypeConstants.FIG_FUNC2) Then
                            .MinStr = MinStr
                            .MaxStr = MaxStr
                            .PointStr = PointStr
                            ' Each object's points are recomputed with its new range and count
                            ' before the single redraw.
                            .CalcPoints()
                        End If
                    End If
                End With
            Next obj
            Call Redraw(False)
            bEditFlag = True
        End If
    End Sub

#End Region

#Region "メニュー「ウインドウ」"
    ''' <summary>
    ''' Same pattern as MenuData_CopyParam_Click: any exception from DoCombinePages is discarded and
    ''' EndMenu always runs.
    ''' </summary>
    Private Sub MenuCombinePages_Click(sender As Object, e As EventArgs) Handles MenuCombinePages.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            Call DoCombinePages()
        Catch ex As Exception
        End Try
        Call EndMenu()

    End Sub
#End Region

#Region "複数ファイルの統合"

    ''' <summary>
    ''' DoCombineFilesSub performs the merge. Only when it returns True are sOpeningFile,
    ''' pubCommonFileName and sGetPageList set to empty strings, and the user is told a new file was
    ''' built and should be saved if needed.
    ''' </summary>
    Private Sub DoCombineFiles()
        ' ---------------------------------------------------------------
        '       機能      : 複数のファイルを統合して新しいファイルとする
        '       返り値    : なし 
        '       機能説明  : 
        '       備考      : 
        ' ---------------------------------------------------------------
        If DoCombineFilesSub() Then
            sOpeningFile = ""
            pubCommonFileName = ""
            sGetPageList = ""
            Call GMsgBox("新しいファイルを合成しました。<BR>必要なときはファイルを保存してください。")
        End If
    End Sub
#End Region
End Class
