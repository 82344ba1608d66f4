' Hosts three text boxes (inner, loop and outer) that share one edit context menu; a mouse-down on
' a box records it in txtTarget, and the menu's Opening and Click handlers then act on that box.
' Most commands simply forward to the recorded box. The value commands work only on txtOuter,
' whose text is a colon-separated list of NAME=expression assignments. Copying evaluates each
' right-hand side with Eval and puts the numbers on the clipboard, and pasting writes clipboard
' values back into the right-hand sides. Resize keeps the form height fixed at the height captured
' on first activation and widens the boxes to keep a captured right margin.
Option Strict Off
Option Explicit On

Public Class frmLoop
  Public Centered As Boolean

  ''' <summary>
  ''' Set only by the MouseDown handlers; it stays Nothing until a box has been clicked, so until
  ''' then every menu command does nothing.
  ''' </summary>
  Private txtTarget As XText
  ''' <summary>
  ''' MyHeight = 0 means nothing has been captured yet; Resize does no layout until Activated fills
  ''' both fields.
  ''' </summary>
  Private MyHeight As Integer, RightMargin As Integer

  Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    ShowHelp(0, "functionextra", "")
  End Sub

  Private Sub frmLoop_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    ' F1 opens the same help topic as the Help button.
    If e.KeyCode = Keys.F1 Then
      ShowHelp(0, "functionextra", "")
      e.Handled = True
    End If
  End Sub

  Private Sub PopupMenuUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuUndo.Click
    If txtTarget IsNot Nothing Then
      txtTarget.Undo()
    End If
  End Sub

  Private Sub PopupMenuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCut.Click
    If txtTarget IsNot Nothing Then
      txtTarget.Cut()
    End If
  End Sub

  Private Sub PopupMenuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCopy.Click
    If txtTarget IsNot Nothing Then
      txtTarget.Copy()
    End If
  End Sub

  Private Sub PopupMenuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuPaste.Click
    If txtTarget IsNot Nothing Then
      txtTarget.Paste()
    End If
  End Sub

  Private Sub PopupMenuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuDelete.Click
    If txtTarget IsNot Nothing Then
      ApiTextDelete(txtTarget.Handle.ToInt32())
    End If
  End Sub

  Private Sub PopupMenuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuSelectAll.Click
    If txtTarget IsNot Nothing Then
      txtTarget.SelectAll()
    End If
  End Sub

  Private Sub PopupMenuPasteValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuPasteValues.Click
    ' Any runtime error jumps to ErrHandler, which only shows the error description.
    On Error GoTo ErrHandler
    Dim name As String, name0 As String, buf As String, pos As Integer
    Dim force As Boolean
    Dim cb As String = Clipboard.GetText()
    If Len(cb) = 0 Then
      GMsgBox("クリップボードにデータがありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
      Return
    End If
    ' Trailing CR/LF are stripped so that a copied column's final line break does not add an empty
    ' last value.
    cb = cb.TrimEnd(ControlChars.Cr, ControlChars.Lf)
    Dim values() As String
    ' Tab separators take precedence over line breaks; text with neither becomes a single value.
    If InStr(cb, vbTab) > 0 Then
      values = Split(cb, vbTab)
    ElseIf InStr(cb, vbCrLf) > 0 Then
      values = Split(cb, vbCrLf)
    Else
      ReDim values(0)
      values(0) = cb
    End If
    Dim i As Integer, count As Integer
    ' count ends at the index of the first blank value, or at UBound+1 if none is blank; for
    ' example "1","2","","4" gives 2.
    For count = 0 To UBound(values)
      If Len(Trim(values(count))) = 0 Then
        Exit For
      End If
    Next
    Dim buf0 As String = txtOuter.Text
    If Len(buf0) > 0 Then
      ' j0 counts colon-separated segments up to the first blank one, so "P1=100: P2=0.1" gives 2.
      Dim names() As String = Split(buf0, ":")
      Dim j0 As Integer
      For j0 = 0 To UBound(names)
        If Len(Trim(names(j0))) = 0 Then
          Exit For
        End If
      Next
      ' No is the default button. When the counts differ, count is reduced only if there are more
      ' values than names.
      If j0 <> count Then
        If GMsgBox("クリップボードに格納された数値の個数と変数の個数が一致しません。<BR>" &
               "可能な範囲で読み込みますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.No Then
          Return
        End If
        If count > j0 Then
          count = j0
        End If
      End If
      ' Only segments containing "=" are rewritten. buf keeps the segment's original text through
      ' "=", including leading spaces. A clipboard value with no "=" is appended as is. A value
      ' written as NAME=x is matched to the existing name case-insensitively, so " p2=0.1" with
      ' "P2= 5" becomes " p2=5".
      For i = 0 To count - 1
        buf = names(i)
        pos = InStr(buf, "=")
        If pos > 0 Then
          name0 = UCase(Trim(Strings.Left(buf, pos - 1)))
          buf = Strings.Left(buf, pos)
          pos = InStr(values(i), "=")
          If pos = 0 Then
            buf &= values(i)
          Else
            name = UCase(Trim(Strings.Left(values(i), pos - 1)))
            ' Once the user accepts one name mismatch, force makes later mismatches in the same
            ' paste go through without asking again.
            If name0 = name Or force Then
              buf &= Trim(Mid(values(i), pos + 1))
            Else
              If GMsgBox("クリップボードに格納された変数名と既存の変数名が一致しません。<BR>" &
                     "クリップボードの変数名を無視して値だけを貼り付けますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.No Then
                Return
              End If
              force = True
              buf &= Trim(Mid(values(i), pos + 1))
            End If
          End If
          names(i) = buf
        End If
      Next
      ' Rejoining with ":" restores the original spacing, because each buf kept the text after the
      ' colon.
      txtOuter.Text = Join(names, ":")
    Else
      ' When txtOuter is empty, a usage explanation is shown instead.
      GMsgBox("このコマンドはループ前処理に、たとえば<BR 2>" &
              "P1=100: P2=0.1: P3=150: P4=20<BR 2>" &
              "が設定されているとき、クリップボードから4つの数値を読み込んで各変数に設定します。", MsgBoxStyle.Information, "", Nothing, 0)
    End If
    Return
ErrHandler:
    GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
  End Sub

  Private Sub PopupMenuCopyValuesTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCopyValuesTab.Click
    On Error Resume Next
    ' The clipboard is cleared first, so an evaluation error leaves it empty.
    Clipboard.Clear()
    Application.DoEvents()
    Dim buf0 As String = txtOuter.Text
    Dim buf As String, result As String
    ' Each pass takes one colon-separated segment, and a segment with no "=" is evaluated whole;
    ' for example "P1=100: P2=0.1" yields "100", a tab, then "0.1".
    Do
      Dim pos As Integer = InStr(buf0, ":")
      If pos = 0 Then
        buf = buf0
        buf0 = ""
      Else
        buf = Strings.Left(buf0, pos - 1)
        buf0 = Mid(buf0, pos + 1)
      End If
      pos = InStr(buf, "=")
      Dim value As Double
      ' The error is cleared before each Eval, so Err.Number reflects only this segment's
      ' evaluation under Resume Next.
      Err.Clear()
      If pos = 0 Then
        value = Eval(buf).Real
      Else
        value = Eval(Mid(buf, pos + 1)).Real
      End If
      If Err.Number <> 0 Then
        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        Return
      End If
      If Len(result) > 0 Then
        result &= vbTab & value
      Else
        result = CType(value, String)
      End If
    Loop While Len(buf0) > 0
    Clipboard.SetText(result)
  End Sub

  ''' <summary>
  ''' Same as the tab variant except that values are joined with CRLF; this is one of the two
  ''' separators the paste command splits on.
  ''' </summary>
  Private Sub PopupMenuCopyValuesCrLf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCopyValuesCrLf.Click
    On Error Resume Next
    Clipboard.Clear()
    Application.DoEvents()
    Dim buf0 As String = txtOuter.Text
    Dim buf As String, result As String
    Do
      Dim pos As Integer = InStr(buf0, ":")
      If pos = 0 Then
        buf = buf0
        buf0 = ""
      Else
        buf = Strings.Left(buf0, pos - 1)
        buf0 = Mid(buf0, pos + 1)
      End If
      pos = InStr(buf, "=")
      Dim value As Double
      Err.Clear()
      If pos = 0 Then
        value = Eval(buf).Real
      Else
        value = Eval(Mid(buf, pos + 1)).Real
      End If
      If Err.Number <> 0 Then
        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        Return
      End If
      If Len(result) > 0 Then
        result &= vbCrLf & value
      Else
        result = CType(value, String)
      End If
    Loop While Len(buf0) > 0
    Clipboard.SetText(result)
  End Sub

  Private Sub PopupMenuEdit_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PopupMenuEdit.Opening
    On Error Resume Next
    ' Undo is enabled only when there is a target box and it can undo.
    PopupMenuUndo.Enabled = txtTarget IsNot Nothing AndAlso txtTarget.CanUndo

    Dim selected As Boolean, TextLength As Boolean
    If txtTarget IsNot Nothing Then
      selected = txtTarget.SelectionLength > 0
      TextLength = txtTarget.TextLength > 0
    End If
    PopupMenuCut.Enabled = selected
    PopupMenuCopy.Enabled = selected
    PopupMenuDelete.Enabled = selected

    ' Paste needs non-empty text on the clipboard, not just the text format.
    Dim clipbord As Boolean = Clipboard.ContainsText
    If clipbord Then
      clipbord = Clipboard.GetText.Length > 0
    End If
    PopupMenuPaste.Enabled = clipbord
    PopupMenuSelectAll.Enabled = TextLength
    PopupMenuClear.Enabled = TextLength

    ' The value commands apply only to txtOuter, so for the other boxes they are disabled even if
    ' text or clipboard data exists.
    If txtTarget IsNot txtOuter Then
      TextLength = False
      clipbord = False
    End If
    PopupMenuPasteValues.Enabled = clipbord
    PopupMenuCopyValuesCrLf.Enabled = TextLength
    PopupMenuCopyValuesTab.Enabled = TextLength
  End Sub

  Private Sub PopupMenuClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuClear.Click
    If txtTarget IsNot Nothing Then
      ApiTextClear(txtTarget.Handle.ToInt32())
    End If
  End Sub

  Private Sub txtInner_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtInner.MouseDown
    txtTarget = txtInner
  End Sub

  Private Sub txtLoop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtLoop.MouseDown
    txtTarget = txtLoop
  End Sub

  Private Sub txtOuter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtOuter.MouseDown
    txtTarget = txtOuter
  End Sub

  Private Sub frmLoop_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    ' Layout is skipped until Activated has captured MyHeight. The height is forced back to
    ' MyHeight, so the form effectively resizes only horizontally. All three boxes take the client
    ' width minus RightMargin and keep txtOuter's height. Any exception is swallowed.
    If MyHeight > 0 Then
      Try
        Dim Width As Integer = ClientSize.Width - RightMargin
        Dim Height As Integer = txtOuter.Size.Height
        Me.Size = New Size(Me.Size.Width, MyHeight)
        txtInner.Size = New Size(Width, Height)
        txtLoop.Size = New Size(Width, Height)
        txtOuter.Size = New Size(Width, Height)
        Panel1.Left = CInt2((Me.Size.Width - Panel1.Size.Width) / 2)
      Catch ex As Exception
      End Try
    End If
  End Sub

  Private Sub frmLoop_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    ' This runs once, on first activation: it records the form height and the gap between
    ' txtLoop's right edge and the client area.
    If MyHeight = 0 Then
      MyHeight = Me.Height
      RightMargin = ClientSize.Width - txtLoop.Size.Width
    End If
  End Sub

  Private Sub frmLoop_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Panel1 is centered horizontally at load; Resize re-centers it whenever the width changes.
    Panel1.Left = CInt2((Me.Size.Width - Panel1.Size.Width) / 2)
  End Sub
End Class
