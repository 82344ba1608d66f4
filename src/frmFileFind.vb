' Searches a chosen folder, and optionally its subfolders, for .mfx files whose lower-cased name
' matches a wildcard and which hold a "CAPTION" line containing the search word, listing each hit
' as "name @ folder". Starting a search locks the inputs and enables abort; PerformFind then walks
' the folders on the UI thread, calling DoEvents so the abort button, Escape or a close request
' can set bAbort. FindEnd unlocks the inputs and reports the result count. Opening a hit either
' leaves its full path in Tag and hides the form, or starts another instance of the application on
' that file.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class frmFileFind
  Inherits DialogForm
  Public Centered As Boolean
  ''' <summary>
  ''' Wildcard tested with Like against each line read, built by wrapping the search word in
  ''' asterisks.
  ''' </summary>
  Private strPattern As String
  ''' <summary>
  ''' Set by the abort button and Escape; PerformFind checks it after each file, after each
  ''' subfolder and every 100 lines.
  ''' </summary>
  Private bAbort As Boolean

  Private Sub cmdAbort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAbort.Click
    bAbort = True
    cmdAbort.Enabled = False
  End Sub

  Private Sub cmdCloseDialog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCloseDialog.Click
    Hide()
  End Sub

  Private Sub cmdFileOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFileOpen.Click
    HideForOpen()
  End Sub

  Private Sub HideForOpen()
    On Error Resume Next
    If ListBox1.SelectedIndex < 0 Then
      Exit Sub
    End If

    Dim strLine As String
    Dim PosStart As Integer
    Dim Path As String
    strLine = CStr(ListBox1.SelectedItem)
    ' List items read "name @ folder". Example: "a.mfx @ /home/doc" gives PosStart 6, Path
    ' "/home/doc", name "a.mfx".
    PosStart = InStr(strLine, " @ ")
    Path = Mid(strLine, PosStart + 3)
    strLine = VB.Left(strLine, PosStart - 1)

    ' Result 0 loads into the current window and result 1 launches a new one; any other result,
    ' including the third choice, does nothing.
    Select Case ChooseBox("ファイルを開く", _
                        "現在のメタファイルコンポーザに読み込む(&O)*", _
                        "新しくメタファイルコンポーザを起動して開く(&N)", _
                        "キャンセル#")

      Case 0
        ' The form only hides, so the chosen path stays readable in Tag afterwards.
        Me.Tag = IO.Path.Combine(Path, strLine)
        Hide()
      Case 1
        RunExeWithDoc(Application.ExecutablePath, IO.Path.Combine(Path, strLine), vbNormalFocus)
    End Select
  End Sub

  Private Sub cmdFindStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFindStart.Click
    On Error Resume Next
    ' The inputs stay locked for the whole run; FindEnd re-enables them.
    txtPath.Enabled = False
    txtPath.BackColor = System.Drawing.SystemColors.Control
    cmdPath.Enabled = False
    cmdFindStart.Enabled = False
    txtName.Enabled = False
    txtWord.Enabled = False
    cmdAbort.Enabled = True
    cmdFileOpen.Enabled = False
    cmdCloseDialog.Enabled = False
    ListBox1.Items.Clear()
    ' Lets the cleared list and locked controls repaint before the long synchronous search starts.
    Application.DoEvents()

    Dim Dir As IO.DirectoryInfo
    Dir = My.Computer.FileSystem.GetDirectoryInfo(txtPath.Text)
    If Dir Is Nothing OrElse Not Dir.Exists Then
      GMsgBox("検索場所が見つかりません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
      ' Passing True skips the "nothing found" message, since no search ran.
      FindEnd(True)
    Else
      ' Example: the word "title" gives "*title*", so any line containing it matches, without
      ' regard to case under Option Compare Text.
      strPattern = "*" & txtWord.Text & "*"
      Cursor = Cursors.WaitCursor
      ' Reset each run, because an earlier abort leaves the flag True.
      bAbort = False
      PerformFind(Dir, False)
      Cursor = Cursors.Default
      FindEnd(False)
    End If
  End Sub

  Private Sub PerformFind(ByVal Folder As IO.DirectoryInfo, ByVal bSkip As Boolean)
    Dim str2 As String
    ' Starts at 0 in each call and runs on across that folder's files, so the 100-line check spans
    ' file boundaries.
    Dim iKeyInCount As Integer
    Dim Path As String
    Dim strFileName As String
    Dim strLine As String
    Dim di2 As IO.DirectoryInfo

    ' Example: "doc*" becomes "doc*.mfx", which matches "Doc1.MFX" once that name is lower-cased.
    strFileName = LCase(txtName.Text)
    If VB.Right(strFileName, 4) <> ".mfx" Then
      strFileName = strFileName & ".mfx"
    End If

    Path = Folder.FullName
    Dim ff As IO.FileInfo
    For Each ff In Folder.GetFiles
      Dim Index As Integer
      Index = ListBox1.Items.Count - 1

      If LCase(ff.Name) Like strFileName Then
        lblResult.Text = ff.Name & " [検索中...]"
        Application.DoEvents()
        ' A file that cannot be opened or read is skipped, and the search goes on.
        Try
          Using sr As New IO.StreamReader(ff.FullName, EncodingShiftJIS())
            While sr.EndOfStream = False
              str2 = sr.ReadLine()
              ' Only lines starting with "CAPTION" in quotes, compared case-sensitively, are
              ' tested; the first match ends the read of that file.
              If str2.StartsWith("""CAPTION""", StringComparison.Ordinal) AndAlso str2 Like strPattern Then
                'ｷｬﾌﾟｼｮﾝを含んでいる
                strLine = ff.Name & " @ " & Path
                ' Prevents a duplicate entry; TopIndex scrolls the newest hit into view.
                If ListBox1.FindStringExact(strLine) < 0 Then
                  ListBox1.Items.Add(strLine)
                  ListBox1.TopIndex = ListBox1.Items.Count - 1
                End If
                Exit While
              End If

              ' Every 100 lines the UI is pumped and abort checked, so a large file does not
              ' freeze the form.
              iKeyInCount = (iKeyInCount + 1) Mod 100
              If iKeyInCount = 0 Then
                Application.DoEvents()
                If bAbort Then
                  '検索中止
                  Exit While
                End If
              End If
            End While
            sr.Close()
          End Using
        Catch ex As UnauthorizedAccessException
        Catch ex As IO.IOException
        End Try
      End If
      Application.DoEvents()
      If bAbort Then
        '検索中止
        Exit Sub
      End If
    Next ff

    If chkSubdir.Checked Then
      For Each di2 In Folder.GetDirectories
        ' A folder that cannot be listed is skipped, and the search goes on.
        Try
          ' Recursion; a subfolder whose listing fails is passed over by the catches below.
          PerformFind(di2, False)
        Catch ex As UnauthorizedAccessException
        Catch ex As IO.IOException
        End Try
        Application.DoEvents()
        ' Leaving the loop after a nested call returns on abort unwinds every level of the
        ' recursion.
        If bAbort Then
          Exit For
        End If
      Next di2
    End If
  End Sub

  Private Sub FindEnd(ByVal bAborted As Boolean)
    Focus()
    lblResult.Text = "検索結果(&R):"
    txtPath.Enabled = True
    txtPath.BackColor = System.Drawing.SystemColors.Window
    cmdPath.Enabled = True
    cmdFindStart.Enabled = True
    cmdCloseDialog.Enabled = True
    txtName.Enabled = True
    txtWord.Enabled = True
    ' Open is only allowed when a hit is selected.
    cmdFileOpen.Enabled = (ListBox1.SelectedIndex >= 0)
    ' The abort button is still enabled only when the search ran to its end, since aborting
    ' disables it; only then does an empty list get a "nothing found" message.
    If cmdAbort.Enabled And Not bAborted Then
      'Ｎｏｔ終了イベント(検索中止以外)
      cmdAbort.Enabled = False
      If ListBox1.Items.Count = 0 Then
        GMsgBox("該当するファイルは見つかりませんでした。", MsgBoxStyle.OkOnly, "", Nothing, 0)
      End If
    End If
    cmdAbort.Enabled = False
    ' The count is shown whenever the list has entries, even after an abort.
    If ListBox1.Items.Count > 0 Then
      GMsgBox(CStr(ListBox1.Items.Count) + "個のファイルが見つかりました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
    End If
  End Sub

  Private Sub cmdPath_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPath.Click
    Dim s As String
    s = BrowseForFolder(Me, "検索ディレクトリを指定してください。", txtPath.Text, False)
    ' An empty result keeps the current path.
    If Len(s) Then
      txtPath.Text = s
    End If
  End Sub

  Private Sub frmFileFind_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' A user close is cancelled: during a search it acts as abort, otherwise the form hides so it
    ' can be shown again. Other close reasons go through.
    If e.CloseReason = CloseReason.UserClosing Then
      e.Cancel = True
      If cmdAbort.Enabled Then
        cmdAbort.PerformClick()
      Else
        Hide()
      End If
    End If
  End Sub

  Private Sub frmFileFind_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    '検索中止状態でESCキーが押されたら検索中止とする
    If e.KeyCode = Keys.Escape Then
      e.Handled = True
      ' Escape sets the flag even when idle; the next search start clears it again.
      bAbort = True
      cmdAbort.Enabled = False
    End If
  End Sub

  Private Sub frmFileFind_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Dim i As Integer
    ' Only an empty path is filled: first with the folder of pubCommonFileName, e.g.
    ' "/home/doc/a.mfx" gives "/home/doc", else the current directory.
    If Len(txtPath.Text) = 0 Then
      If Len(pubCommonFileName) > 0 Then
        i = InStrRev(pubCommonFileName, IO.Path.DirectorySeparatorChar)
        If i > 0 Then
          txtPath.Text = VB.Left(pubCommonFileName, i - 1)
          Exit Sub
        End If
      End If
      txtPath.Text = CurDir()
    End If
  End Sub

  Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox1.DoubleClick
    ' The start button is disabled while searching and while the word box is empty, so a
    ' double-click is ignored in both cases.
    If cmdFindStart.Enabled Then
      HideForOpen()
    End If
  End Sub

  Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
    If e.KeyCode = Keys.Enter Then
      If ListBox1.SelectedIndex >= 0 Then
        e.Handled = True
        HideForOpen()
      End If
    End If
  End Sub

  Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox1.SelectedIndexChanged
    If cmdFindStart.Enabled Then
      cmdFileOpen.Enabled = (ListBox1.SelectedIndex >= 0)
    End If
  End Sub

  Private Sub txtWord_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtWord.TextChanged
    ' Searching needs a non-empty word.
    cmdFindStart.Enabled = (Len(txtWord.Text) > 0)
  End Sub

  Private Sub txtWord_KeyDown(ByVal sender As Object, _
                             ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWord.KeyDown
    If e.KeyCode = Keys.Enter Then
      ' Going through the button means Enter only starts a search while the button is enabled.
      cmdFindStart.PerformClick()
    End If
  End Sub

End Class
