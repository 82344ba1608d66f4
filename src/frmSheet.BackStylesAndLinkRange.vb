' Menu handlers for the table dialog: they manage the sheet's background-colour ranges (add or
' replace, clear, edit as text), re-point the active graph's linked cell ranges held in pubRange,
' and push edited cells back to graph vertices. Background ranges live in XSheet1.cBkStyle, with
' XSheet1.nBkStyle as the count of live entries. Each handler changes that array and then calls
' UpdateSheet. Ranges are stored with imax and jmax one past the last selected index. DoUpdate
' relies on ToDataY setting bSkipUpdate when a value cannot be plotted.
Imports Microsoft.VisualBasic.Constants
Partial Public Class frmSheet
    Inherits DialogForm


    ''' <summary>
    ''' Adds a background colour for the current selection. If an entry already has exactly the same
    ''' bounds, later entries are shifted down and the last slot is re-initialised, so the range
    ''' moves to the end with the new colour.
    ''' </summary>
    Private Sub MenuBackStyleSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBackStyleSet.Click
        Dim i As Integer
        Dim k As Integer
        Dim imin As Integer, jmin As Integer, imax As Integer, jmax As Integer
        Dim c As Integer
        Dim color0 As Integer
        Dim sBuff As String
        Dim bLogic As Boolean
        ' GetRange returns inclusive bounds. Both maxima are then bumped so they match the
        ' exclusive form that cBkStyle entries use, which the equality tests below depend on.
        XSheet1.GetRange(imin, jmin, imax, jmax, False)
        imax = imax + 1
        jmax = jmax + 1
        k = XSheet1.nBkStyle
        ' The count is checked before the colour prompt, so a full table never opens the input
        ' box; 100 is the capacity the message states.
        If k = 100 Then
            frmMsgBox.SetHtmlHelp("cellbkcolor")
            GMsgBox("1つのテーブルに設定できる背景色の個数は100個までです。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        color0 = frmMain.MfTemplate.FillColor
        sBuff = ToRGB(color0)
        frmInput.ColButton1.Visible = True
        frmInput.ColButton1.Color = color0
        ' The colour button is shown only while the input box is open. An empty reply, including a
        ' cancelled one, leaves the styles untouched.
        sBuff = Narrow(GInputBox(Nothing, "背景色を入力してください。", "", sBuff, "", "", False))
        frmInput.ColButton1.Visible = False
        If Len(sBuff) = 0 Then Exit Sub
        color0 = ToColor(sBuff)
        If k > 0 Then
            For i = 0 To k - 1
                With XSheet1.cBkStyle(i)
                    If .imin = imin Then
                        If .jmin = jmin Then
                            If .imax = imax Then
                                If .jmax = jmax Then
                                    bLogic = True
                                    ' Closing the gap keeps entries 0..k-1 contiguous, so slot k-1
                                    ' becomes free for the re-added range and the count stays at
                                    ' k.
                                    If i < k - 1 Then
                                        For c = i To k - 2
                                            XSheet1.cBkStyle(c) = XSheet1.cBkStyle(c + 1)
                                        Next c
                                    End If
                                    XSheet1.cBkStyle(k - 1).Init(imin, jmin, imax, jmax, color0)
                                End If
                            End If
                        End If
                    End If
                End With
            Next i
        End If
        ' Only a new range takes slot k and raises the count; a replaced range keeps nBkStyle
        ' unchanged.
        If bLogic = False Then
            XSheet1.cBkStyle(k).Init(imin, jmin, imax, jmax, color0)
            XSheet1.nBkStyle = k + 1
        End If
        XSheet1.UpdateSheet()
    End Sub

    ''' <summary>
    ''' Clears background colour settings. With a single stored entry that matches the selection, it
    ''' is dropped without a prompt.
    ''' </summary>
    Private Sub MenuBackStyleClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBackStyleClear.Click
        With XSheet1
            Dim i As Integer
            Dim j As Integer
            Dim imin As Integer, jmin As Integer, imax As Integer, jmax As Integer
            If .nBkStyle = 0 Then Exit Sub
            .GetRange(imin, jmin, imax, jmax, False)
            ' Same exclusive upper bounds as the add handler, so Match compares like with like.
            imax = imax + 1
            jmax = jmax + 1
            j = -1
            For i = 0 To .nBkStyle - 1
                ' Only the first matching entry is used, and j stays -1 when none matches.
                If .cBkStyle(i).Match(imin, jmin, imax, jmax) Then j = i : Exit For
            Next i
            If j = 0 AndAlso .nBkStyle = 1 Then
                .nBkStyle = 0
            ElseIf j >= 0 Then
                frmChoose.SetHtmlHelp("cellbkcolor#clear")
                ' ChooseBox returns 0 for clearing just the matched range, 1 for clearing
                ' everything, and any other value cancels without redrawing.
                Select Case ChooseBox("背景色", "選択範囲の背景色の設定をクリア(&S)*", "すべての背景色の設定をクリア(&A)", "キャンセル#")
                    Case 0
                        ' Removes entry j by shifting later entries down one place, which keeps
                        ' the order of the rest.
                        If j < .nBkStyle - 1 Then
                            For i = j To .nBkStyle - 2
                                .cBkStyle(i) = .cBkStyle(i + 1)
                            Next i
                        End If
                        .nBkStyle -= 1
                    Case 1
                        .nBkStyle = 0
                    Case Else
                        Exit Sub
                End Select
            Else
                frmMsgBox.SetHtmlHelp("cellbkcolor#clear")
                ' With no match, the only offer is to clear every setting; Cancel leaves them
                ' unchanged.
                If GMsgBox("選択範囲に一致する背景色の設定がありません。<BR>すべての背景色の設定をクリアします。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
                .nBkStyle = 0
            End If
            .UpdateSheet()
        End With
    End Sub

    ''' <summary>
    ''' Lists each background range as a bracketed range line followed by a colour-name line. After
    ''' the dialog closes, the edited text is parsed back and replaces the whole style table.
    ''' </summary>
    Private Sub MenuBackStyleView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBackStyleView.Click
        Dim range As String
        Dim i As Integer
        Dim k As Integer
        Dim posi As Integer
        Dim imin As Integer, imax As Integer, jmin As Integer, jmax As Integer
        Dim Lines() As String
        Dim Line1 As String
        Dim s2 As String
        Dim n As Integer
        frmInfoText.Text = "セルの背景色"
        frmInfoText.Clear()
        n = XSheet1.nBkStyle
        With XSheet1
            For i = 0 To n - 1
                frmInfoText.Add("[" & .cBkStyle(i).Range & "]")
                frmInfoText.Add(ColorToName(.cBkStyle(i).c))
            Next i
        End With
        CenterAlign(frmInfoText, DLG_VERTPOS.DVP_Center)
        frmInfoText.ShowDialog()
        Lines = Split(frmInfoText.InfoText, vbCrLf)
        i = 0
        k = 0
        ' The final pair is read whether or not a line break follows it. Parsing stops at the
        ' first malformed pair, and only the pairs read so far are kept.
        Do While i + 1 <= UBound(Lines)
            Line1 = Lines(i)
            If Microsoft.VisualBasic.Left(Line1, 1) <> "[" Then Exit Do
            If Microsoft.VisualBasic.Right(Line1, 1) <> "]" Then Exit Do
            Line1 = Mid(Line1, 2, Len(Line1) - 2)
            posi = InStr(Line1, ",")
            If posi = 0 Then Exit Do
            range = Microsoft.VisualBasic.Left(Line1, posi - 1)
            s2 = Mid(Line1, posi + 1)
            posi = InStr(range, ":")
            If posi = 0 Then
                ' Ranges are read as 1-based and inclusive, then stored as 0-based min and
                ' exclusive max. For "[2:4,3]", jmin=1 and jmax=4, imin=2 and imax=3; a lone "3"
                ' gives min 2 and max 3. The part before the comma sets j and the part after sets
                ' i.
                jmax = CInt2(Val(range))
                jmin = jmax - 1
            Else
                jmin = CInt2(Val(Microsoft.VisualBasic.Left(range, posi - 1))) - 1
                jmax = CInt2(Val(Mid(range, posi + 1)))
            End If
            posi = InStr(s2, ":")
            If posi = 0 Then
                imax = CInt2(Val(s2))
                imin = imax - 1
            Else
                imin = CInt2(Val(Microsoft.VisualBasic.Left(s2, posi - 1))) - 1
                imax = CInt2(Val(Mid(s2, posi + 1)))
            End If
            With XSheet1.cBkStyle(k)
                .jmin = jmin
                .jmax = jmax
                .imin = imin
                .imax = imax
                ' The colour is always taken from the line right after its range line.
                .c = ColorByName(Lines(i + 1))
            End With
            k = k + 1
            i = i + 2
        Loop
        ' The count becomes the number of pairs parsed, so deleting lines in the dialog deletes
        ' those styles.
        XSheet1.nBkStyle = k
        XSheet1.UpdateSheet()
    End Sub

    ''' <summary>
    ''' Maps a data value y linearly from the value span vyMin..vyMax onto pyMin..pyMax, with vyMax
    ''' landing on pyMin. In log mode log10(y) is mapped instead. Example: vyMin=0, vyMax=10,
    ''' pyMin=0, pyMax=200; y=5 gives 0+(5-10)*200/(0-10)=100.
    ''' </summary>
    Private Function ToDataY(ByVal y As Double) As Single
        If bLogY Then
            If y > 0 Then
                ToDataY = pyMin + (Math.Log10(y) - vyMax) * (pyMax - pyMin) / (vyMin - vyMax)
            Else
                ' A non-positive value has no logarithm, so the flag tells DoUpdate not to move
                ' the vertex; the 0 returned is not used for plotting.
                bSkipUpdate = True
                ToDataY = 0
            End If
        Else
            ToDataY = pyMin + (y - vyMax) * (pyMax - pyMin) / (vyMin - vyMax)
        End If
    End Function

    Private Sub MenuOutliers_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOutliers_0.Click
        DoOutlier(0)
    End Sub

    Private Sub MenuOutliers_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOutliers_1.Click
        DoOutlier(1)
    End Sub

    ''' <summary>
    ''' Polls until the sheet has finished its work, so the dialog is hidden only after that work
    ''' ends, and the wait cursor is restored at that point.
    ''' </summary>
    Private Sub timHide_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timHide.Tick
        If XSheet1.Working = False Then
            timHide.Enabled = False
            Me.Cursor = Cursors.Default
            Me.Hide()
        End If
    End Sub

    Private Sub MenuPasteFromRow_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPasteFromRow_0.Click
        XSheet1.PasteFromRow(0)
    End Sub

    Private Sub MenuPasteFromRow_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPasteFromRow_1.Click
        XSheet1.PasteFromRow(1)
    End Sub

    Private Sub MenuPasteFromCol_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPasteFromCol_0.Click
        XSheet1.PasteFromCol(0)
    End Sub

    Private Sub MenuPasteFromCol_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPasteFromCol_1.Click
        XSheet1.PasteFromCol(1)
    End Sub

    ''' <summary>
    ''' Re-points the cells linked to the active graph at the current sheet selection. Each pubRange
    ''' entry is a "|"-separated record whose fields 1 to 4 hold left, top, right and bottom.
    ''' Grouped bar and distribution graphs have one record per member, laid out across consecutive
    ''' positions; other graphs use only record 0.
    ''' </summary>
    Private Sub MenuLinkRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuLinkRange.Click
        Dim r1 As RECTL
        Dim r2 As RECTL
        Dim rAcc As RECTL
        Dim g1Col As Boolean
        Dim bMatchError As Boolean
        Dim i As Integer
        Dim k As Integer
        Dim imin As Integer
        Dim jmin As Integer
        Dim imax As Integer
        Dim jmax As Integer
        Dim bNoWarn As Boolean
        If pubRange Is Nothing Then Exit Sub
        If MfActive Is Nothing Then
            GMsgBox("リンク範囲の変更はアクティブなグラフをダブルクリックして、[データの編集]コマンドから実行してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        Dim sMsg As String = "リンク範囲の変更は棒グラフまたは分布グラフでのみ有効です。"
        If MfActive.IsGroupLine Then GMsgBox(sMsg, MsgBoxStyle.OkOnly, "", Nothing, 0) : Exit Sub
        ' Bounds here stay inclusive, unlike in the background-style handlers.
        XSheet1.GetRange(imin, jmin, imax, jmax, False)
        Dim buf() As String
        If MfActive.IsGroupOf("bargraph") OrElse MfActive.IsGroupOf("bunpu") Then
            Dim cBuff As List(Of String)
            If pubRange.Count > 1 Then
                For i = 0 To pubRange.Count - 1
                    buf = Split(pubRange(i), "|")
                    r1.Left = Val(buf(1))
                    r1.Top = Val(buf(2))
                    r1.Right = Val(buf(3))
                    r1.Bottom = Val(buf(4))
                    If i = 0 Then
                        ' The first record decides the layout: when left equals right, each member
                        ' occupies one position along the left/right axis. Every other record must
                        ' have the same shape, or the change is rejected.
                        If r1.Left = r1.Right Then g1Col = True
                    Else
                        If (r1.Left = r1.Right) <> g1Col Then bMatchError = True
                    End If
                    ' Right and bottom are made exclusive before r2 accumulates the union of all
                    ' records.
                    r1.Right += 1
                    r1.Bottom += 1
                    UnionRect(r2, r1, rAcc)
                    rAcc = r2
                Next i
            End If
            If bMatchError = False Then
                If g1Col Then
                    ' The selection must span as many positions as the union covers. Example:
                    ' members at left 2, 3 and 4 give r2.Left=2 and r2.Right=5, so 5-2-1=2 and
                    ' imax-imin must also be 2.
                    If imax - imin <> r2.Right - r2.Left - 1 Then bMatchError = True
                Else
                    If jmax - jmin <> r2.Bottom - r2.Top - 1 Then bMatchError = True
                End If
            End If
            If bMatchError Then
                GMsgBox("このリンク範囲の変更は無効です。<BR>リンク範囲を変更するにはグループ解除してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            ' For a grouped bar graph whose first child's LoopStr does not start with "1,", the
            ' selection may span at most two cells across the other axis.
            If MfActive.Children.First.FundType = "bargraph" AndAlso Microsoft.VisualBasic.Left(MfActive.Children.First.LoopStr, 2) <> "1," Then
                If g1Col Then
                    If Math.Abs(jmax - jmin) > 1 Then bNoWarn = True
                Else
                    If Math.Abs(imax - imin) > 1 Then bNoWarn = True
                End If
                If bNoWarn Then
                    GMsgBox("値と誤差の棒グラフでは、1つまたは2つのセル範囲を指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            End If
            If g1Col Then
                ' A zero span across the other axis is rejected, since each member needs at least
                ' two cells.
                If Math.Abs(jmax - jmin) = 0 Then bNoWarn = True
            Else
                If Math.Abs(imax - imin) = 0 Then bNoWarn = True
            End If
            If bNoWarn Then
                GMsgBox("1つのグラフに少なくとも2つのセル範囲が必要です。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            cBuff = New List(Of String)
            If g1Col Then
                ' Rebuilds the records in position order: the record at offset i from the union's
                ' edge is moved to selected position imin+i (or jmin+i) and stretched across the
                ' selection's full extent on the other axis. Its other fields are kept.
                For i = 0 To pubRange.Count - 1
                    For k = 0 To pubRange.Count - 1
                        buf = Split(pubRange(k), "|")
                        If Val(buf(1)) - r2.Left = i Then
                            buf(1) = imin + i
                            buf(2) = jmin
                            buf(3) = imin + i
                            buf(4) = jmax
                            cBuff.Add(Join(buf, "|"))
                            Exit For
                        End If
                    Next k
                Next i
            Else
                For i = 0 To pubRange.Count - 1
                    For k = 0 To pubRange.Count - 1
                        buf = Split(pubRange(k), "|")
                        If Val(buf(2)) - r2.Top = i Then
                            buf(1) = imin
                            buf(2) = jmin + i
                            buf(3) = imax
                            buf(4) = jmin + i
                            cBuff.Add(Join(buf, "|"))
                            Exit For
                        End If
                    Next k
                Next i
            End If
            pubRange = cBuff
        Else
            ' A non-grouped graph links one strip, so a selection spanning both several rows and
            ' several columns is refused.
            If jmin <> jmax AndAlso imin <> imax Then
                GMsgBox("リンク範囲は1行または1列のセル範囲で指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            If MfActive.FundType = "bargraph" AndAlso Microsoft.VisualBasic.Left(MfActive.LoopStr, 2) <> "1," Then
                If jmin = jmax Then
                    If Math.Abs(imax - imin) > 1 Then bNoWarn = True
                ElseIf imin = imax Then
                    If Math.Abs(jmax - jmin) > 1 Then bNoWarn = True
                Else
                    bNoWarn = True
                End If
                If bNoWarn Then
                    GMsgBox("値と誤差の棒グラフでは、1つまたは2つのセル範囲を指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            End If
            If jmin = jmax AndAlso imin = imax Then
                GMsgBox("少なくとも2つのセルを選択してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            buf = Split(pubRange(0), "|")
            ' An unchanged range exits quietly, without the confirmation message.
            If imin = Val(buf(1)) AndAlso jmin = Val(buf(2)) AndAlso imax = Val(buf(3)) AndAlso jmax = Val(buf(4)) Then Exit Sub
            buf(1) = imin
            buf(2) = jmin
            buf(3) = imax
            buf(4) = jmax
            pubRange(0) = Join(buf, "|")
        End If
        XSheet1.UpdateSheet()
        GMsgBox("リンク範囲を変更しました。<BR>[テーブルの編集]ダイアログを閉じるとグラフに反映されます。", MsgBoxStyle.OkOnly, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Edits reach the graph only while the sync menu item is checked.
    ''' </summary>
    Private Sub XSheet1_CellChanged() Handles XSheet1.CellChanged
        If MenuSyncGuide.Checked = False Then Exit Sub
        DoUpdate()
    End Sub

    ''' <summary>
    ''' Converts the edited row back into a vertex of the series that the changed column belongs to.
    ''' The flag is reset first so that a failure left over from an earlier edit cannot block this
    ''' one.
    ''' </summary>
    Private Sub DoUpdate()
        Dim x As Single
        Dim y As Single
        Dim k As Integer
        bSkipUpdate = False
        With XSheet1
            k = .ChangedColIndex
            ' Two columns are taken as one series, with X in column 0 and Y in column 1.
            If .ColCount = 2 Then
                x = ToDataX(.CellValue(.ChangedRowIndex, 0))
                y = ToDataY(.CellValue(.ChangedRowIndex, 1))
                If bSkipUpdate = False Then frmMain.UpdateVertex(1, .ChangedRowIndex, x, y)
            ElseIf .ColCount > 2 Then
                If .ColStrs(0) = "系列1X座標" Then
                    ' Paired layout (X,Y per series): column c belongs to series 1+c\2. Example:
                    ' c=5 gives series 3, read from columns 4 and 5.
                    k = 1 + k \ 2
                    x = ToDataX(.CellValue(.ChangedRowIndex, 2 * (k - 1)))
                    y = ToDataY(.CellValue(.ChangedRowIndex, 2 * (k - 1) + 1))
                    If bSkipUpdate = False Then frmMain.UpdateVertex(k, .ChangedRowIndex, x, y)
                ElseIf .ColStrs(1) = "系列1Y座標" Then
                    ' Shared-X layout: the column index is the series number, and an edit to the X
                    ' column is applied to series 1.
                    If k = 0 Then k = 1
                    x = ToDataX(.CellValue(.ChangedRowIndex, 0))
                    y = ToDataY(.CellValue(.ChangedRowIndex, k))
                    If bSkipUpdate = False Then frmMain.UpdateVertex(k, .ChangedRowIndex, x, y)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Moves the graph guide to the current cell's row, choosing the series with the same
    ''' column-to-series mapping that DoUpdate uses.
    ''' </summary>
    Private Sub DoSyncGuide()
        Dim k As Integer
        With XSheet1
            k = .ColIndex
            If .ColCount = 2 Then
                frmMain.MoveGuideToIndex(1, .RowIndex)
            ElseIf .ColCount > 2 Then
                If .ColStrs(0) = "系列1X座標" Then
                    frmMain.MoveGuideToIndex(1 + k \ 2, .RowIndex)
                ElseIf .ColStrs(1) = "系列1Y座標" Then
                    If k = 0 Then k = 1
                    frmMain.MoveGuideToIndex(k, .RowIndex)
                End If
            End If
        End With
    End Sub

    Private Sub MenuCopyEven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyEven.Click
        Dim rc As Integer
        Dim cc As Integer
        rc = XSheet1.RowCount
        cc = XSheet1.ColCount
        ' Sets the sheet range from the row and column counts before the copy; this handler passes
        ' 1 where the next one passes 0.
        XSheet1.SetRange(0, rc - 1, 1, cc - 1)
        XSheet1.CopyBothColsAsValue(1)
    End Sub

    Private Sub MenuCopyOdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyOdd.Click
        Dim rc As Integer
        Dim cc As Integer
        rc = XSheet1.RowCount
        cc = XSheet1.ColCount
        XSheet1.SetRange(0, rc - 1, 0, cc - 1)
        XSheet1.CopyBothColsAsValue(1)
    End Sub

    Private Sub MenuCopyColInfo_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyColInfo_2.Click
        XSheet1.CopyColInfo(2)
    End Sub

    ''' <summary>
    ''' Clear and View are offered only when at least one style exists, so their handlers never see
    ''' an empty list from these menus.
    ''' </summary>
    Private Sub MenuStyle_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStyle.DropDownOpening
        MenuStyleClear.Enabled = XSheet1.nStyle > 0
        MenuStyleView.Enabled = XSheet1.nStyle > 0
    End Sub

    Private Sub MenuBackStyle_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBackStyle.DropDownOpening
        MenuBackStyleClear.Enabled = XSheet1.nBkStyle > 0
        MenuBackStyleView.Enabled = XSheet1.nBkStyle > 0
    End Sub

End Class
