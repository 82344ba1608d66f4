''' <summary>
''' Collects a page list in txtPages and passes it to frmMain for bulk page operations such as cut,
''' copy, delete, keep-only, move, reverse, print and filtering the thumbnail view. Pages are added
''' or removed through AddPage and DelPage, either by outside callers or by the add/delete buttons,
''' which use the current MfPage. Most menu handlers copy the text, clear pubMultiPageEdit, close
''' the form and then call the matching frmMain method. Moving before or after a page takes two
''' steps: the menu saves the source list in txFrom and sets nOperationMode, then the user types one
''' target page and cmdClear acts as OK.
''' </summary>
Public Class frmMultiPageEdit
    Public Centered As Boolean
    Private txFrom As String
    ''' <summary>
    ''' 0 means normal editing, 1 means waiting for a "move before" target, and 2 means waiting for
    ''' a "move after" target; txFrom is meaningful only while this is 1 or 2.
    ''' </summary>
    Private nOperationMode As Long
    Public Sub AddPage(ByVal iPage As Integer)
        'ページリストに追加
        txtPages.Text = IntelligentPageAdd(txtPages.Text, iPage)
        'カーソルを末尾へ
        txtPages.SelectionStart = Len(txtPages.Text)
    End Sub
    Public Sub DelPage(ByVal iPage As Integer)
        'ページリストから削除
        txtPages.Text = IntelligentPageDelete(txtPages.Text, iPage)
        'カーソルを末尾へ
        txtPages.SelectionStart = Len(txtPages.Text)
    End Sub
    ''' <summary>
    ''' Undoes the label and button changes made by MenuMoveBefore/MenuMoveAfter; it leaves
    ''' nOperationMode alone, so every caller resets that itself.
    ''' </summary>
    Private Sub Restore()
        'フォームの状態をもとに戻す
        Label1.Text = "処理対象ページ(&P): サムネイルをクリックして追加できます。"
        cmdEdit.Visible = True
        cmdMove.Visible = True
        cmdClear.Text = "クリア(&C)"
    End Sub


    Private Sub frmMultiPageEdit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            pubMultiPageEdit = False
            nOperationMode = 0
        End If
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        PopupMenuEdit.Show(cmdEdit, CInt2(cmdEdit.Width / 2), 0)
    End Sub

    Private Sub cmdMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMove.Click
        PopupMenuMove.Show(cmdMove, CInt2(cmdMove.Width / 2), 0)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Restoring here means the form starts in the normal layout the next time it is shown,
        ' even if it was cancelled halfway through a move.
        If nOperationMode > 0 Then
            '移動先を指定中の場合、フォームの状態を元に戻す
            Restore()
        End If
        nOperationMode = 0

        pubMultiPageEdit = False
        Close()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Dim txPage As String
        ' In move mode this button is labelled OK, so the entry is taken as the single target
        ' page; a range or list is rejected, and the form stays in move mode so the user can
        ' correct it.
        If nOperationMode = 1 Or nOperationMode = 2 Then
            '移動先のメニューが選択されている場合、
            '入力されたページから移動先を確定する
            txPage = txtPages.Text
            If InStr(txPage, ",") > 0 Or InStr(txPage, "-") > 0 Then
                GMsgBox("移動先に複数のページを指定することはできません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Sub
            End If
            '元の状態にする
            Restore()
        End If

        Select Case nOperationMode
            Case 0
                txtPages.Text = vbNullString
            Case 1
                '指定したページの前に移動
                nOperationMode = 0
                pubMultiPageEdit = False
                Close()
                ' The typed page is converted with Val and reduced by one, so an entry of "5"
                ' reaches frmMain as 4; the visible page numbers start at 1, while the frmMain
                ' call receives that number minus one.
                frmMain.MultiPageMoveBefore(txFrom, CInt2(Val(txPage)) - 1)
            Case 2
                '指定したページの後に移動
                nOperationMode = 0
                pubMultiPageEdit = False
                Close()
                frmMain.MultiPageMoveAfter(txFrom, CInt2(Val(txPage)) - 1)
        End Select
    End Sub

    ''' <summary>
    ''' The list text is copied into s before Close, and every frmMain call is made after the form
    ''' has closed; the delete, cut and copy handlers all follow this order.
    ''' </summary>
    Private Sub MenuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCut.Click
        pubMultiPageEdit = False
        Dim s As String
        s = txtPages.Text
        Close()
        frmMain.MultiPageCut(s)
        '問題のページが削除されたので、リストを一旦クリア
        frmMain.ClearPageList()
    End Sub

    Private Sub MenuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopy.Click
        pubMultiPageEdit = False
        Dim s As String
        s = txtPages.Text
        Close()
        frmMain.MultiPageCopy(s)
    End Sub

    Private Sub MenuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDelete.Click
        ' The form is taken out of the top-most state while the confirmation is open and put back
        ' only on Cancel; on OK the form closes, so it is not restored.
        TopMost = False
        If GMsgBox("指定されたページを削除します。<BR>削除すると元に戻せません。", MsgBoxStyle.OkCancel, "", My.Resources.CUR_TRASH, 0) = vbCancel Then
            TopMost = True
            Exit Sub
        End If
        pubMultiPageEdit = False
        Dim s As String
        s = txtPages.Text
        Close()
        frmMain.MultiPageDelete(s)
        '問題のページが削除されたので、リストを一旦クリア
        frmMain.ClearPageList()
    End Sub

    Private Sub MenuMoveTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMoveTop.Click
        pubMultiPageEdit = False
        Dim s As String
        s = txtPages.Text
        Close()
        frmMain.MultiPageMoveTop(s)
    End Sub

    Private Sub MenuMoveLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMoveLast.Click
        pubMultiPageEdit = False
        Dim s As String
        s = txtPages.Text
        Close()
        frmMain.MultiPageMoveLast(s)
    End Sub

    Private Sub MenuMoveBefore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMoveBefore.Click
        ' This saves the pages to move and empties the box for the target; clearing the text fires
        ' TextChanged, which disables OK until something is typed.
        txFrom = txtPages.Text
        txtPages.Text = vbNullString
        Label1.Text = "処理対象ページ(&P):移動先のページを指定してください。"
        cmdEdit.Visible = False
        cmdMove.Visible = False
        cmdClear.Text = "OK"
        nOperationMode = 1
    End Sub

    Private Sub MenuMoveAfter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMoveAfter.Click
        txFrom = txtPages.Text
        txtPages.Text = vbNullString
        Label1.Text = "処理対象ページ(&P):移動先のページを指定してください。"
        cmdEdit.Visible = False
        cmdMove.Visible = False
        cmdClear.Text = "OK"
        nOperationMode = 2
    End Sub

    Private Sub txtPages_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPages.TextChanged
        Dim flag As Boolean
        '何かページが入力されているか
        flag = (Len(Trim(txtPages.Text)) > 0)
        cmdEdit.Enabled = flag
        cmdMove.Enabled = flag
        cmdClear.Enabled = flag
    End Sub

    Private Sub MenuPageList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPageList.Click
        Dim s As String
        Dim ss() As String

        pubMultiPageEdit = False

        'ページリストの解析
        If Len(Trim(txtPages.Text)) = 0 Then
            ' An empty list is stored as an empty sGetPageList before the thumbnails are redrawn.
            frmMain.sGetPageList = ""
        Else
            ' Mid drops the first and last characters of the AnalyzePage result; for an
            ' n-character result it keeps characters 2 to n-1, and that is split on commas and
            ' rebuilt by CombinePage with the item count UBound+1.
            s = AnalyzePage(txtPages.Text)
            s = Mid(s, 2, Len(s) - 2)
            ss = Split(s, ",")
            '一般化
            frmMain.sGetPageList = CombinePage(ss, UBound(ss) + 1)
        End If

        Close()
        '整形したリストを使用して再描画
        frmMain.ShowThumbnailPages()
    End Sub
    Private Sub MenuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPrint.Click
        pubMultiPageEdit = False
        ' Hide is used here instead of Close, so txtPages.Text can still be read on the next line.
        Hide()
        frmMain.DoMenuPrint(txtPages.Text)
    End Sub

    Private Sub MenuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuRemove.Click
        TopMost = False
        If GMsgBox("指定されたページを残して他のページを削除します。<BR>削除すると元に戻せません。", MsgBoxStyle.OkCancel, "", My.Resources.CUR_TRASH, 0) = vbCancel Then
            TopMost = True
            Exit Sub
        End If
        pubMultiPageEdit = False
        Dim s As String
        s = txtPages.Text
        Close()
        frmMain.MultiOtherPageDelete(s)
    End Sub

    ''' <summary>
    ''' MfPage runs from 0 to MfPageMax: Top and Prev are enabled only above 0, and Next and Last
    ''' only below MfPageMax.
    ''' </summary>
    Public Sub EnableButtons()
        btnTop.Enabled = (MfPage > 0)
        btnPrev.Enabled = (MfPage > 0)
        btnNext.Enabled = (MfPage < MfPageMax)
        btnLast.Enabled = (MfPage < MfPageMax)
    End Sub

    Private Sub btnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTop.Click
        'ナビゲートボタン
        frmMain.PageTo(0, True)
        EnableButtons()
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        ' This repeats the EnableButtons check so the page index never goes below 0, even if the
        ' button state is stale; btnNext does the same at MfPageMax.
        If MfPage <= 0 Then Exit Sub
        frmMain.PageTo(MfPage - 1, True)
        EnableButtons()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If MfPage >= MfPageMax Then Exit Sub
        frmMain.PageTo(MfPage + 1, True)
        EnableButtons()
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        frmMain.PageTo(MfPageMax, True)
        EnableButtons()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' This adds the page currently shown in frmMain, taken from MfPage, rather than a typed
        ' number.
        AddPage(MfPage)
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        DelPage(MfPage)
    End Sub

    Private Sub MenuReverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuReverse.Click
        pubMultiPageEdit = False
        Dim s As String
        s = txtPages.Text
        Close()
        frmMain.MultiPageReverse(s)
    End Sub
End Class
