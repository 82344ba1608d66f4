' Handles several main-form menu commands on the objects of the current page. The Y-conversion
' command applies an entered expression to selected line groups that sit on an axis. The find
' command selects a top-level object by its list number or name, and the hatch command toggles
' hatched display of non-output objects. ConvertBunpuGraphValue edits a group of distribution
' graphs. It reads each child's comma-separated values into columns ordered top to bottom, then
' left to right. The user edits them through a linked source table, supplied tab/CRLF text or a
' data sheet, and the values are written back to the children in the same order.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
#Region "フォームの設定値"
#End Region

    ''' <summary>
    ''' Its Checked state is kept equal to bDrawShadow by MenuFigHatched_Click.
    ''' </summary>
    Friend WithEvents MenuFigHatched As ToolStripMenuItem

    ''' <summary>
    ''' Static locals keep the last expression and option between calls, so the input box offers the
    ''' previous entry as its default.
    ''' </summary>
    Private Sub DoMenuConvY()
        Static sLastConvY As String
        Static sLastConvYOption As String
        Dim bCantConvertY As Boolean
        ' Each selected top-level object must be a line group with an axis; such objects are
        ' skipped, and the first one that fails sets the flag and ends the scan. With nothing
        ' selected the flag stays False and the input box still appears.
        For Each MF As MfMake In MfCollection(MfPage)
            If MF.NoParent AndAlso MF.Selected Then
                If MF.IsGroupLine Then '直線グループ
                    If FindAxis(MF) IsNot Nothing Then
                        Continue For
                    Else
                        bCantConvertY = True
                    End If
                Else
                    bCantConvertY = True
                End If
                Exit For
            End If
        Next
        If bCantConvertY Then
            frmMsgBox.SetHtmlHelp("convertx")
            GMsgBox("このコマンドは座標軸上に配置された直線オブジェクトのY値を変換します。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        frmInput.SetHtmlHelp("convertx")
        ' An empty result from the input box leaves every object untouched.
        Dim s As String = Narrow(GInputBox(Nothing, "Yの変換式を入力してください。<BR><BR>＜例＞<BR>10*Y<LTEXT 15>Y値を10倍する<BR>if(X<GT>5,10*Y,Y)<LTEXT 15>X<GT>5のときY値を10倍する", "", sLastConvY, "", sLastConvYOption, True))
        If Len(s) <> 0 Then
            sLastConvY = s
            ' The undo point is recorded before any object is converted, so the whole conversion
            ' can be undone together.
            SetUndo(Nothing)
            For Each MF As MfMake In MfCollection(MfPage)
                If MF.NoParent AndAlso MF.Selected Then
                    ' The same selection filter as the check above, so only objects that passed it
                    ' are converted.
                    MF.ConvertXY(s, True)
                End If
            Next
            Redraw(False)
            bEditFlag = True
        End If
    End Sub


#Region "オブジェクト名を探す"
    Private Sub MenuFindObjectName_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles MenuFindObjectName.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            DoMenuFindObjectName()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Lists named top-level objects in collection order, numbered from 1, and lets the user pick
    ''' one by number or by name. The later search repeats the same filter and counting, so number i
    ''' maps to the same object as in the list.
    ''' </summary>
    Private Sub DoMenuFindObjectName()
        Dim MFND As MfMake = Nothing
        Dim s As String
        Dim sItemList As String
        Dim i As Integer
        Dim MF As MfMake

        Dim nCount As Integer
        For Each MF In MfCollection(MfPage)
            If Len(MF.ObjectName) > 0 Then
                If MF.NoParent Then
                    nCount += 1
                    sItemList &= nCount & ". " & MF.ObjectName & vbCrLf
                End If
            End If
        Next MF
        If nCount = 0 Then
            GMsgBox("オブジェクト名が設定されたトップレベルのオブジェクトはありません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        sItemList &= vbCrLf & "番号を入力またはマウスでクリックして選択してください。"
        ' These settings configure frmInput for numeric entry from 1 to nCount; IsNumInput is
        ' reset right after the dialog so later input boxes are not affected.
        frmInput.NumCount = nCount
        frmInput.NumBaseIndex = 1
        frmInput.IsNumInput = True
        s = Narrow(GInputBox(Nothing, sItemList, "", "1", "", "", False))
        frmInput.IsNumInput = False
        If Len(s) = 0 Then
            Exit Sub
        End If

        ' A numeric entry selects by position. A number outside 1..nCount matches nothing, so MFND
        ' stays Nothing and the selection is left unchanged.
        If IsNumeric(s) Then
            nCount = 0
            i = CInt2(Eval(s).Real)
            For Each MF In MfCollection(MfPage)
                If Len(MF.ObjectName) > 0 Then
                    If MF.NoParent Then
                        nCount += 1
                        If nCount = i Then
                            MFND = MF
                            Exit For
                        End If
                    End If
                End If
            Next MF
        Else
            ' A name match ignores case and surrounding spaces; with duplicate names the first
            ' object in collection order wins.
            s = (s & "").Trim.ToUpper
            For Each MF In MfCollection(MfPage)
                If Len(MF.ObjectName) > 0 Then
                    If MF.NoParent Then
                        If MF.ObjectName.ToUpper = s Then
                            MFND = MF
                            Exit For
                        End If
                    End If
                End If
            Next MF
        End If
        '選択オブジェクトを変更
        If Not MFND Is Nothing Then
            ' The previous selection is cleared first so that only the found object ends up
            ' active.
            ClearSelection()
            SetMfActive(MFND, False)
            Redraw(False)
        End If
    End Sub
#End Region

    '非表示オブジェクトを表示
    Private Sub MenuFigInvisible_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles MenuFigInvisible.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            DoMenuInvisible()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub

    '非出力オブジェクトを網掛け表示
    Private Sub MenuFigHatched_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFigHatched.Click
        Dim InputValue As MsgBoxResult
        Dim mStyle As MsgBoxStyle
        ' When hatching is currently off, the second button becomes the default, so pressing Enter
        ' keeps the current setting.
        If Not bDrawShadow Then mStyle = MsgBoxStyle.DefaultButton2
        frmMsgBox.YesNo_CheckUnCheck()
        InputValue = GMsgBox("このチェックボックスをオンにすると、非出力オブジェクトを網掛け表示します。<BR>このチェックボックスをオフにすると、非出力オブジェクトを通常のオブジェクトと区別せずに表示します。" & CurrentSetting(bDrawShadow), MsgBoxStyle.YesNoCancel Or mStyle, "", Nothing, 0)
        frmMsgBox.CaptionRevert()
        ' Cancel leaves the setting alone; Yes turns hatching on and No turns it off.
        If InputValue <> MsgBoxResult.Cancel Then
            bDrawShadow = (InputValue = MsgBoxResult.Yes)
            MenuFigHatched.Checked = bDrawShadow
            Redraw(False)
        End If
    End Sub

    ''' <summary>
    ''' Exceptions from the conversion are discarded, and unlike the other handlers here this one
    ''' does not call EndMenu.
    ''' </summary>
    Private Sub MenuData_ConvY_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles MenuData_ConvY.Click
        Try
            DoMenuConvY()
        Catch ex As Exception
        End Try
    End Sub

#Region "分布グラフのデータを設定"
    ''' <summary>
    ''' Static sheet bounds remember where the data sheet window was last closed in normal state.
    ''' With sGivenValues empty, the data sheet dialog is used; otherwise the text supplies the new
    ''' values.
    ''' </summary>
    Private Sub ConvertBunpuGraphValue(ByVal bgg As MfMake, Optional ByVal sGivenValues As String = "")
        Static nSheetLeft As Integer
        Static nSheetTop As Integer
        Static nSheetWidth As Integer
        Static nSheetHeight As Integer
        Dim bChanged As Boolean
        Dim bDiffSource As Boolean
        Dim bNoLink As Boolean
        Dim bUndoSet As Boolean
        Dim bRangeChanged As Boolean
        Dim MF As MfMake
        Dim MFMin As MfMake
        Dim sValues() As String
        Dim sItems() As String
        Dim s As String
        Dim i As Integer
        Dim j As Integer
        Dim nCol As Integer
        Dim nCount As Integer
        Dim nMaxRow As Integer
        Dim nColCount As Integer
        Dim sSource As String
        Dim sMsg As String = "分布グラフを同時に編集することはできません。<BR>グループ解除して個別に編集してください。"

        ' An empty group has nothing to edit.
        nCount = bgg.ChildrenCount()
        If nCount = 0 Then Exit Sub

        ' Every child must share the first child's link source. A mix of linked and unlinked
        ' children and a mix of different sources produce different messages. If all children are
        ' unlinked, sSource is empty and the direct edit path is taken.
        sSource = bgg.Children.First.LinkSource()
        For Each MF In bgg.Children
            If Len(MF.LinkSource()) = 0 Then
                bNoLink = True
            End If
            If MF.LinkSource() <> sSource Then
                bDiffSource = True
            End If
        Next MF
        If bDiffSource Then
            If bNoLink Then
                GMsgBox("リンクされていない分布グラフとリンクされた" & sMsg, MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            GMsgBox("リンク元が異なる" & sMsg, MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        'リンク元テーブルで編集
        If Len(sSource) > 0 Then
            ' Each pubRange entry is the child's LimZ1Str followed by its Key. After a split on
            ' "|", fields 0–4 form the range and field 5 is the key used to look the child up
            ' again.
            Dim MFTable As MfMake = FindSourceTable(MfPage, sSource)
            If MFTable IsNot Nothing Then
                pubRange = New List(Of String)
                For Each MF In bgg.Children
                    AddRange(MF.LimZ1Str & "|" & MF.Key)
                Next MF
                HilightTable(MFTable)
                EditTable(MFTable, ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0.0F, 0.0F)
                ' With the child count unchanged, any entry that now differs from its child's
                ' current range triggers an update. In that case every child gets the range from
                ' its entry and is redrawn under a single undo point.
                If bgg.ChildrenCount() = nCount Then
                    For i = 0 To pubRange.Count - 1
                        sItems = Split(pubRange(i), "|")
                        MF = MfCollection(MfPage)(sItems(5))
                        If MF IsNot Nothing AndAlso MF.LimZ1Str & "|" & MF.Key <> pubRange(i) Then
                            bRangeChanged = True
                            Exit For
                        End If
                    Next
                    If bRangeChanged Then
                        SetUndo(Nothing)
                        For i = 0 To pubRange.Count - 1
                            sItems = Split(pubRange(i), "|")
                            MF = MfCollection(MfPage)(sItems(5))
                            If MF IsNot Nothing Then
                                MF.LimZ1Str = sItems(0) & "|" & sItems(1) & "|" & sItems(2) & "|" & sItems(3) & "|" & sItems(4)
                                UpdateBunpuGraph(MF, False, 0, 0)
                            End If
                        Next
                        pubRange = Nothing
                        bEditFlag = True
                        Redraw(False)
                        Exit Sub
                    End If
                    pubRange = Nothing
                    Exit Sub
                End If
                ' The child count changed during table editing. Per the message, graphs with fewer
                ' than two values were deleted there, so only a notice is shown.
                pubRange = Nothing
                If bgg.ChildrenCount() < nCount Then
                    GMsgBox("データが2つ未満の分布グラフは削除しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                End If
                Exit Sub
            End If
            ' Without the source table on this page, the user may unlink and edit directly.
            ' Clearing LimZ1Str removes the link. The undo point is set here, and bUndoSet
            ' prevents a second one later. An exit further below still leaves the links cleared.
            If GMsgBox("リンク元テーブル（" & sSource & "）が同じページ内に存在しません。<BR>リンクを解除してデータを編集します。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then
                Exit Sub
            End If
            SetUndo(Nothing)
            bUndoSet = True
            For Each MF In bgg.Children
                MF.LimZ1Str = ""
            Next MF
        End If

        '現在のデータを取得
        nMaxRow = -1
        ' nMaxRow becomes the largest upper bound among the children's value lists. For example,
        ' "1,2,3" and "4,5" give 2, so sData has rows 0–2.
        For Each MF In bgg.Children
            MF.Operated = False
            s = MF.BGValue
            sValues = Split(s, ",")
            If nMaxRow = -1 Then
                nMaxRow = UBound(sValues)
            Else
                i = UBound(sValues)
                If i > nMaxRow Then
                    nMaxRow = i
                End If
            End If
        Next MF
        Dim sData(nMaxRow, nCount - 1) As String
        Dim nUBound(nCount - 1) As Integer
        Dim sNewValues(nCount - 1) As String
        Dim nDataCount(nCount - 1) As Integer
        Dim nData As Integer
        Dim bMismatch As Boolean
        Dim nMinX As Integer
        Dim nMinY As Integer
        Dim DelObjs As MfPageObj

        '上から、同じ高さなら左から順に並べる
        nCol = 0
        ' Selection by repeated minimum: each pass picks the unprocessed child with the smallest
        ' rounded MinY, breaking ties by smaller MinX, and marks it Operated. For example,
        ' children at (x,y) (20,50), (10,50) and (5,80) become columns 0, 1 and 2 in the order
        ' (10,50), (20,50), (5,80).
        Do
            nMinX = 1000000
            nMinY = 1000000
            MFMin = Nothing
            For Each MF In bgg.Children
                If Not MF.Operated Then
                    If CInt2(MF.MinY()) < nMinY Then
                        nMinY = CInt2(MF.MinY())
                        nMinX = CInt2(MF.MinX())
                        MFMin = MF
                    ElseIf CInt2(MF.MinY()) = nMinY AndAlso CInt2(MF.MinX()) < nMinX Then
                        nMinX = CInt2(MF.MinX())
                        MFMin = MF
                    End If
                End If
            Next MF
            If MFMin Is Nothing Then Exit Do
            MFMin.Operated = True
            sValues = Split(MFMin.BGValue, ",")
            nUBound(nCol) = UBound(sValues)
            For i = 0 To nUBound(nCol)
                sData(i, nCol) = sValues(i)
            Next
            nCol += 1
        Loop

        ' Rows are split on CRLF and columns on tabs, and the first row's column count must equal
        ' the number of graphs. The exception is one graph with a single tab-separated line. For
        ' example, "1<tab>2<tab>3" is taken as one column holding 1, 2 and 3.
        If Len(sGivenValues) > 0 Then
            '与えられた値を使う
            sGivenValues = RTrimCrLf(sGivenValues)
            sValues = Split(sGivenValues, vbCrLf)
            sItems = Split(sValues(0), vbTab)
            nColCount = UBound(sItems) + 1
            bMismatch = False
            If nCol <> nColCount Then
                If nCol = 1 Then
                    If UBound(sValues) = 0 Then
                        sValues = Split(sGivenValues, vbTab)
                        nColCount = 1
                    Else
                        bMismatch = True
                    End If
                Else
                    bMismatch = True
                End If
            End If
            If bMismatch Then
                GMsgBox("クリップボードの列数と選択されている分布グラフの個数が一致しません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            ' Blank entries are kept in the joined string but not counted, so "5, ,7" counts as
            ' two values.
            If nCol = 1 Then
                For i = 0 To UBound(sValues)
                    sValues(i) = Trim(sValues(i))
                    If Len(sValues(i)) > 0 Then
                        nDataCount(0) += 1
                    End If
                    If i = 0 Then
                        sNewValues(0) = sValues(i)
                    Else
                        sNewValues(0) &= "," & sValues(i)
                    End If
                Next
            Else
                ' A row with fewer cells than there are graphs is skipped entirely; extra cells
                ' beyond nCol are ignored.
                For i = 0 To UBound(sValues)
                    sItems = Split(sValues(i), vbTab)
                    If UBound(sItems) >= nCol - 1 Then
                        For j = 0 To nCol - 1
                            sItems(j) = Trim(sItems(j))
                            If Len(sItems(j)) > 0 Then
                                nDataCount(j) += 1
                            End If
                            If i = 0 Then
                                sNewValues(j) = sItems(j)
                            Else
                                sNewValues(j) &= "," & sItems(j)
                            End If
                        Next
                    End If
                Next
            End If
        Else
            'データシートで編集
            Dim frm As New frmSheet
            ' Saved bounds exist only after an earlier sheet was closed in normal window state;
            ' until then the dialog uses its default placement.
            If nSheetWidth > 0 Then
                frm.StartPosition = FormStartPosition.Manual
                frm.SetBounds(nSheetLeft, nSheetTop, nSheetWidth, nSheetHeight)
                frm.Centered = True
            End If
            CenterAlign(frm, DLG_VERTPOS.DVP_Center)
            frm.Text = "分布グラフのデータシート"
            frm.MenuProcess.Visible = False
            Dim xs As XSheet = frm.XSheet1
            xs.TextMode = True
            ' The sheet gets nMaxRow+1 rows and one column per graph. Each column is filled in the
            ' same order as sData, so sheet column n is the nth child in top-left order.
            xs.Clear(nMaxRow + 1, nCount, False)
            For nCol = 0 To nCount - 1
                For i = 0 To nUBound(nCol)
                    xs(i, nCol) = sData(i, nCol)
                Next
            Next
            xs = Nothing
            frm.MenuModify.Visible = False
            frm.MenuMark.Visible = False
            frm.ShowDialog(Me)
            If frm.WindowState = FormWindowState.Normal Then
                nSheetLeft = frm.Left
                nSheetTop = frm.Top
                nSheetWidth = frm.Width
                nSheetHeight = frm.Height
            End If
            xs = frm.XSheet1
            ' All sheet rows are read back, including rows the user added. A change is flagged
            ' when a cell differs from its original value, or when a cell beyond the child's
            ' original length is non-empty.
            nMaxRow = xs.RowCount - 1
            For nCol = 0 To nCount - 1
                nData = 0
                For i = 0 To nMaxRow
                    s = xs(i, nCol)
                    If Len(Trim(s)) > 0 Then
                        nData += 1
                    End If
                    If i = 0 Then
                        sNewValues(nCol) = s
                    Else
                        sNewValues(nCol) &= "," & s
                    End If
                    If i <= nUBound(nCol) Then
                        If s <> sData(i, nCol) Then
                            bChanged = True
                        End If
                    ElseIf Len(s) > 0 Then
                        bChanged = True
                    End If
                Next
                nDataCount(nCol) = nData
            Next
            xs = Nothing
            frm.Dispose()
            frm = Nothing
            ' If no sheet cell changed, the routine ends without recording undo.
            If Not bChanged Then
                Exit Sub
            End If
        End If

        ' One confirmation covers every column with fewer than two values. OK continues for all of
        ' them, and Cancel stops before anything is modified.
        For nCol = 0 To nCount - 1
            If nDataCount(nCol) < 2 Then
                If GMsgBox("データが2つ未満の分布グラフは削除されます。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Ok Then
                    Exit For
                End If
                Exit Sub
            End If
        Next
        If Not bUndoSet Then
            SetUndo(Nothing)
        End If

        '新しいデータを設定
        For Each MF In bgg.Children
            MF.Operated = False
        Next MF
        DelObjs = New MfPageObj
        nCol = 0
        Do
            nMinX = 1000000
            nMinY = 1000000
            MFMin = Nothing
            For Each MF In bgg.Children
                If Not MF.Operated Then
                    If CInt2(MF.MinY()) < nMinY Then
                        nMinY = CInt2(MF.MinY())
                        nMinX = CInt2(MF.MinX())
                        MFMin = MF
                    ElseIf CInt2(MF.MinY()) = nMinY AndAlso CInt2(MF.MinX()) < nMinX Then
                        nMinX = CInt2(MF.MinX())
                        MFMin = MF
                    End If
                End If
            Next MF
            If MFMin Is Nothing Then Exit Do
            MFMin.Operated = True
            If nDataCount(nCol) >= 2 Then
                s = sNewValues(nCol)
                ' Trailing commas are stripped, so "1,2,," becomes "1,2".
                Do While s Like "*,"
                    s = Strings.Left(s, Len(s) - 1)
                Loop
                MFMin.BGValue = s
                UpdateBunpuGraph(MFMin, False, 0, 0)
            Else
                ' Graphs with fewer than two values are collected and deleted after the loop, so
                ' the ordering scan still sees every child and column indexes stay aligned.
                DelObjs.Add(MFMin, Nothing, Nothing, Nothing)
            End If
            nCol += 1
        Loop

        'データが2つ未満の分布グラフを削除
        If DelObjs.Count() > 0 Then
            For Each MF In DelObjs
                bgg.DeleteChild(MF)
                RemoveMfItem(MF, True)
            Next MF
        End If
        ' An emptied group is removed. A group left with one child is dissolved: the child is
        ' detached and kept, and it becomes active if the group was active.
        If bgg.ChildrenCount() = 0 Then
            RemoveMfItem(bgg, False)
            If bgg Is MfActive Then
                SetMfActive(Nothing, False)
            End If
        ElseIf bgg.ChildrenCount() = 1 Then
            Dim MFLast As MfMake = bgg.Children.First
            bgg.DeleteChild(MFLast)
            RemoveMfItem(bgg, False)
            If bgg Is MfActive Then
                SetMfActive(MFLast, False)
            End If
        End If
        Redraw(False)
        bEditFlag = True
    End Sub
#End Region

End Class
