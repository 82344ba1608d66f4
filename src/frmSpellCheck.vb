''' <summary>
''' Shows one flagged word and reports the user's choice to the caller through the form's Tag
''' string, with DialogResult set to OK for every choice except Cancel, which only sets Tag. On each
''' activation the trimmed word in txtWord is saved as the original, and a correction must differ
''' from it. Picking a suggestion in ListBox1 fills txtCorrect, and non-empty text there enables
''' both correct buttons. txtWord cannot be edited: it passes focus to txtCorrect and discards
''' keystrokes, though the add-to-dictionary path may rewrite its text for the caller.
''' </summary>
Public Class frmSpellCheck
    Public Centered As Boolean

    ''' <summary>
    ''' Set on every Activated from txtWord. CheckCorrected compares the trimmed correction against
    ''' it.
    ''' </summary>
    Private txtOriginal As String

    Private Sub cmdAddDictionary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddDictionary.Click
        Dim bufWord As String

        bufWord = Trim(txtWord.Text)
        ' A word that is already all lower case is stored as is. Otherwise ChooseBoxEx offers
        ' lower case (0) or the case as typed (1), and any other result leaves the dialog open.
        If LCase(bufWord) = bufWord Then
            txtWord.Text = bufWord
        Else
            Select Case ChooseBoxEx("辞書に登録", "辞書にない単語は大文字を含んでいます。一般名詞で登録するときは小文字で登録してください。", LCase(bufWord) & " で登録*", bufWord & " で登録", "キャンセル#")
                Case 0
                    txtWord.Text = LCase(bufWord)
                Case 1
                    txtWord.Text = bufWord
                Case Else
                    Exit Sub
            End Select
        End If
        ' For this choice, txtWord.Text holds the word to register in the casing that was chosen.
        Me.Tag = "ADDDIC"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIgnore.Click
        Me.Tag = "IGNORE"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdIgnoreAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIgnoreAll.Click
        Me.Tag = "IGNOREALL"
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCorrect.Click
        If CheckCorrected() Then
            Me.Tag = "CORRECT"
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdCorrectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCorrectAll.Click
        If CheckCorrected() Then
            Me.Tag = "CORRECTALL"
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Tag = "CANCEL"
    End Sub

    ''' <summary>
    ''' Returns True only when the trimmed correction is non-empty and differs from the original.
    ''' Otherwise it shows a message and returns the default False. For example, original "teh" and
    ''' correction " teh " are rejected.
    ''' </summary>
    Private Function CheckCorrected() As Boolean
        If Len(Trim(txtCorrect.Text)) = 0 Then
            GMsgBox("単語を修正するには、まず、修正欄に単語を入力するか、修正候補から単語を選ぶかしてください。")
        Else
            If Trim(txtCorrect.Text) = txtOriginal Then
                GMsgBox("単語が修正されていません。")
            Else
                CheckCorrected = True
            End If
        End If
    End Function

    Private Sub frmSpellCheck_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        txtOriginal = Trim(txtWord.Text)
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim ix As Integer
        ix = ListBox1.SelectedIndex
        ' SelectedIndex is -1 when the selection is cleared, so nothing is copied then.
        If ix >= 0 Then
            txtCorrect.Text = ListBox1.Items(ix)
        End If
    End Sub

    Private Sub txtCorrect_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCorrect.TextChanged
        Dim b As Boolean
        ' Text made only of whitespace counts as empty, so "  " disables both buttons.
        b = Len(Trim(txtCorrect.Text)) > 0
        cmdCorrect.Enabled = b
        cmdCorrectAll.Enabled = b
    End Sub

    Private Sub txtWord_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWord.GotFocus
        txtCorrect.Focus()
    End Sub

    Private Sub txtWord_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWord.KeyDown
        e.Handled = True
    End Sub

    Private Sub txtWord_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWord.KeyPress
        e.Handled = True
    End Sub
End Class
