' Lets the user pick a folder and filename wildcard, lists the matching files, and select two or
' more of them plus a page choice before confirming. UpdateFolder refills ListBox1 from txtPath
' and txtFile. Load seeds the folder from the open file's directory, or else the current
' directory. While either text box has focus, AcceptButton is cleared, so Enter refreshes the list
' instead of confirming. OK only sets DialogResult once every check passes.
Option Strict Off
Option Explicit On
Public Class frmFileCombine
    Public Centered As Boolean

    '直線オブジェクトで座標がまったく同じオブジェクトがある場合、
    '区別しないときは１つのグループに統合する。
    '区別するが、線の種類や頂点のマーカーを区別しないときは、
    '線の色ごとに１つのグループに統合する。
    '線の種類や頂点のマーカーも区別するときは、そのまま合成する。
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' breakLoop turns True as soon as a selected name matches the open file's title.
        Dim breakLoop As Boolean
        Dim Page As String
        Dim sFile As String
        Dim result As MsgBoxResult

        ' Page text is required only for the second page option, and blank or spaces-only text
        ' counts as empty. Every failed check exits without setting DialogResult, so the dialog
        ' stays open.
        If optPage_2.Checked Then
            If Len(Trim(txtPages.Text)) = 0 Then
                GMsgBox("処理するページをカンマで区切って羅列するか、ページ範囲を指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
        End If
        ' Fewer than two selected files stops here.
        If ListBox1.SelectedItems.Count <= 1 Then
            GMsgBox("合成対象ファイルを2つ以上選択してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        ' 現在開いているファイルが含まれていなければ確認する
        If Len(pubCommonFileName) > 0 Then
            breakLoop = False
            ' Both sides are upper-cased, so "A.MFX" matches "a.mfx". The check runs only when a
            ' file is open, since pubCommonFileName must be non-empty.
            sFile = UCase(GetTitle(pubCommonFileName))
            For Each Page In ListBox1.SelectedItems
                If UCase(Page) = sFile Then
                    breakLoop = True
                    Exit For
                End If
            Next
            If breakLoop = False Then
                ' The shared message box's OK caption is replaced for this prompt and restored by
                ' CaptionRevert before the result is tested. Cancel leaves the dialog open.
                frmMsgBox.cmdOK.Text = "続行"
                result = GMsgBox("選択されたファイルに現在のファイルが含まれていません。", MsgBoxStyle.OkCancel, "", Nothing, 0)
                frmMsgBox.CaptionRevert()
                If result <> MsgBoxResult.Ok Then Exit Sub
            End If
        End If

        'OK
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub optPage_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPage_1.Click, optPage_2.Click
        ' This handler serves both optPage_1 and optPage_2, and the page text box is enabled only
        ' for optPage_2.
        txtPages.Enabled = (eventSender Is optPage_2)
    End Sub

    Private Sub cmdPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPath.Click
        Dim sPath As String

        sPath = BrowseForFolder(Me, "ファイルの場所を指定してください。", txtPath.Text, False)
        ' An empty result is treated as a cancelled browse, leaving the path and list unchanged.
        If Len(sPath) = 0 Then
            Exit Sub
        End If
        txtPath.Text = sPath
        UpdateFolder()
    End Sub

    Private Sub frmFileCombine_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Only an empty path is filled, so a path already set before loading is kept.
        If Len(txtPath.Text) = 0 Then
            If Len(pubCommonFileName) > 0 Then
                Dim nPos As Integer = InStrRev(pubCommonFileName, IO.Path.DirectorySeparatorChar)
                If nPos > 0 Then
                    ' Drops the trailing separator, e.g. "C:\a\b.mfx" gives "C:\a". A name without
                    ' a separator falls back to the current directory.
                    txtPath.Text = Strings.Left(pubCommonFileName, nPos - 1)
                    Exit Sub
                End If
            End If
            txtPath.Text = CurDir()
        End If
    End Sub

    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click
        ' Focus moves to the list first so that the keystrokes land there. Ctrl+End followed by
        ' Shift+Ctrl+Home extends the selection from the last item back to the first.
        ListBox1.Select()
        System.Windows.Forms.SendKeys.Send("^{END}+^{HOME}")
    End Sub

    Private Sub optLineGroup_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optLineGroup_1.CheckedChanged
        ' The vertex-marker option can only be changed while optLineGroup_1 is checked.
        chkVertexMarker.Enabled = optLineGroup_1.Checked
    End Sub

    Private Sub UpdateFolder()
        Try
            Dim sWildcard As String
            Dim fi As System.IO.FileInfo
            Dim objItem As System.Windows.Forms.ListBox.ObjectCollection

            Dim di As System.IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(txtPath.Text)

            sWildcard = Trim(txtFile.Text)
            ' A blank wildcard lists every file in the folder.
            If Len(sWildcard) = 0 Then sWildcard = "*.*"
            objItem = ListBox1.Items
            objItem.Clear()
            For Each fi In di.EnumerateFiles(sWildcard)
                objItem.Add(fi.Name)
            Next
            objItem = Nothing
        Catch ex As Exception
            ' Any error while reading the folder or its files is reported as a missing location.
            GMsgBox("場所が見つかりません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
    End Sub

    Private Sub cmdUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdate.Click
        UpdateFolder()
    End Sub

    Private Sub txtPath_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtPath.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Enter refreshes the list. This works together with the GotFocus handler, which removes
        ' the default button so that Enter does not also confirm the dialog.
        If KeyCode = System.Windows.Forms.Keys.Return Then
            eventArgs.Handled = True
            UpdateFolder()
        End If
    End Sub

    Private Sub txtPath_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPath.GotFocus
        ' cmdOK becomes the default button again when focus leaves, through the LostFocus handler.
        Me.AcceptButton = Nothing
    End Sub

    Private Sub txtPath_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPath.LostFocus
        Me.AcceptButton = cmdOK
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' The help topic is opened against this form's window handle.
        ShowHelp(Handle.ToInt32, "combinefiles", "")
    End Sub

    Private Sub txtFile_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtFile.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Return Then
            eventArgs.Handled = True
            UpdateFolder()
        End If
    End Sub

    Private Sub txtFile_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFile.GotFocus
        Me.AcceptButton = Nothing
    End Sub

    Private Sub txtFile_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFile.LostFocus
        Me.AcceptButton = cmdOK
    End Sub

    Private Sub frmFileCombine_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 is routed through the help button so it behaves like a click.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F1 Then
            cmdHelp.PerformClick()
        End If
    End Sub

    Private Sub txtFile_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFile.KeyPress
        ' The carriage-return character that follows an Enter already handled in KeyDown is
        ' swallowed here.
        If (eventArgs.KeyChar = Chr(13)) Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtPath_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPath.KeyPress
        ' Same suppression as for txtFile, for Enter in the path box.
        If (eventArgs.KeyChar = Chr(13)) Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
