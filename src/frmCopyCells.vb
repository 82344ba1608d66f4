''' <summary>
''' Collects and checks options for copying cells from other pages, and closes with OK only when
''' they are consistent. The edge-column and edge-row checkboxes exclude each other through their
''' change handlers. OK checks three rules in turn: pages must be given, swap needs one edge option,
''' and column and row search can't both be set. Each failure shows a message and leaves the dialog
''' open.
''' </summary>
Public Class frmCopyCells
    Public Centered As Boolean  '中央寄せ指定フラグ(主に「上下寄せ」を指定)
    '---------------------------------------------------------------------------
    'ヘルプ
    '---------------------------------------------------------------------------
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "copyfrompages", "")
    End Sub
    '---------------------------------------------------------------------------
    '「左端と右端の列をコピー」にチェックがついたとき、
    '「上端と下端の行をコピーする」を解除
    '---------------------------------------------------------------------------
    Private Sub chkLeftRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLeftRight.CheckedChanged
        ' Clearing the other box fires its handler too, but that box is then unchecked, so nothing
        ' more happens and there is no loop.
        If chkLeftRight.Checked Then chkTopBottom.Checked = False
    End Sub
    '---------------------------------------------------------------------------
    '「上端と下端の行をコピー」にチェックがついたとき、
    '「左端と右端の列をコピーする」を解除
    '---------------------------------------------------------------------------
    Private Sub chkTopBottom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTopBottom.CheckedChanged
        If chkTopBottom.Checked Then chkLeftRight.Checked = False
    End Sub
    '---------------------------------------------------------------------------
    '「OK」ボタン押下
    '---------------------------------------------------------------------------
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        '対象ページが未入力の場合、エラーメッセージを表示
        If Len(Trim(txtPages.Text)) = 0 Then
            ' Whitespace-only input also lands here, because Trim runs before Len.
            GMsgBox("コピー元のページ番号を指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        '「交換してコピー」を指定したにも関わらず、開始と終了が指定されていないとき、エラー
        If chkSwap.Checked AndAlso (chkLeftRight.Checked = False And chkTopBottom.Checked = False) Then
            ' Checks run in order, so only the first failing rule is reported per click.
            GMsgBox("左端と右端または上端と下端を交換してコピーするときは、[左端と右端の列をコピー]または[上端と下端の行をコピー]をチェックしてください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        If chkColMatch.Checked And chkRowMatch.Checked Then
            GMsgBox("先頭セル検索を行と列に対して同時に指定することはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        ' With ShowDialog, setting DialogResult closes the form and returns OK; each failing check
        ' exits before this line.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
