' Runs a dialog that switches between find and replace layouts, keeps history lists of search and
' replacement strings, and can check a search condition typed as an expression over S.
' SetAsFindDialog and SetAsReplaceDialog set bFocus, which the Activated handler uses once to
' focus the find box. On OK, the expression is checked when chkEval is on, new strings go into the
' history lists, and the dialog closes with OK. Find walks the current page's MfMake objects and
' activates the first one whose caption contains the text.
Option Strict Off
Option Explicit On
Public Class frmFind
	Inherits System.Windows.Forms.Form
	
	Public Centered As Boolean
	Private bFocus As Boolean

	'[C]全てのオブジェクトを検索する
	'bStart  True なら現在見ているオブジェクトから検索
	'        False なら先頭から検索
	Public Function Find(ByVal tx As String, ByVal bStart As Boolean) As Boolean
		Dim mf As MfMake
		
		' When bStart is False, objects up to and including MfActive are skipped and matching
		' starts after it. If MfActive is not on this page, nothing matches and Find returns
		' False.
		For	Each mf In modMain.MfCollection(modMain.MfPage)
            If bStart = True Then
                If Len(mf.Caption) > 0 Then
                    ' Wildcard characters in tx keep their Like meaning inside the surrounding "*"
                    ' pattern.
                    If mf.Caption Like "*" & tx & "*" Then
                        frmMain.SetMfActive(mf, False)
                        Find = True
                        Exit For
                    End If
                End If
            Else
                If mf Is modMain.MfActive Then
                    bStart = True
                End If
            End If
		Next mf
	End Function
	
	Public Function FindStr(ByRef strTarget As String, ByRef strPattern As String) As Boolean
        If strTarget Like strPattern Then
            FindStr = True
            Exit Function
        Else
            FindStr = False
        End If
	End Function
	
	Public Sub SetAsFindDialog() '"置換" から "検索" へ
		' Find mode hides the replace row, so the check boxes move up 24 and the height shrinks
		' from 172 to 148; SetAsReplaceDialog reverses both.
		chkCompare.Top = 56
        chkComplete.Top = 76
		chkFindAll.Top = 96
		chkEval.Top = 116

		Label3.Visible = False
		txtReplace.Visible = False
        ClientSize = New Size(ClientSize.Width, 148)
		Text = "文字列の検索"
		bFocus = True
	End Sub
	Public Sub SetAsReplaceDialog() '"検索" から "置換" へ
		Label3.Visible = True
		txtReplace.Visible = True
		chkCompare.Top = 80
        chkComplete.Top = 100
		chkFindAll.Top = 120
		chkEval.Top = 140

        ClientSize = New Size(ClientSize.Width, 172)
		Text = "文字列の置換"
		bFocus = True
	End Sub

	Private Sub frmFind_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' The find box gets focus only on the first activation after a mode switch, not each time
		' the dialog regains focus.
		If bFocus Then
			txtFind.Focus()
			bFocus = False
		End If
		cmdOK.Enabled = (Len(txtFind.Text) > 0)
	End Sub
	
	Public Function JpnFontTag(ByVal s As String) As Boolean
		'日本語版特有のフォントタグならTrueを返す
        If s Like "*<MIN>*" Or s Like "*<MINP>*" Then
            JpnFontTag = True
        ElseIf s Like "*<GOT>*" Or s Like "*<GOTP>*" Then
            JpnFontTag = True
        ElseIf s Like "*<MEIRYO>*" Then
            JpnFontTag = True
        End If
	End Function
	
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		'変数を用いた計算が行えるので、その確認
        Dim f As String = txtFind.Text

        If chkEval.Checked = True Then
            VarClear()
            Eval(f)
            ' Leaving out S only shows a hint; only an evaluation error keeps the dialog open.
            If IsVarUsed("S") = 0 Then
                frmMsgBox.SetHtmlHelp("findstring")
                GMsgBox("検索対象文字列を S として、検索文字列に検索条件を数式で入力してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            End If
            If EvalError() Then Exit Sub
        End If

        Dim i As Object
        ' Clearing f marks a duplicate, so a string already in the history is not added twice.
        For Each i In txtFind.Items
            If f = CStr(i) Then
                f = ""
                Exit For
            End If
        Next
        If Len(f) > 0 Then txtFind.Items.Add(f)

        f = txtReplace.Text
        If Len(f) > 0 Then
            For Each i In txtReplace.Items
                If f = CStr(i) Then
                    f = ""
                    Exit For
                End If
            Next
            If Len(f) > 0 Then txtReplace.Items.Add(f)
        End If

        DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub
	
	Private Sub txtFind_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFind.TextChanged
		cmdOK.Enabled = (Len(txtFind.Text) > 0)
	End Sub
	
	Private Sub chkEval_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEval.CheckedChanged
        If chkEval.Checked = True Then
            ' Checking the box overwrites both fields with a sample condition and replacement;
            ' unchecking it leaves the text as it is.
            txtFind.Text = "S < 0.01"
            txtReplace.Text = " ** "
        End If
	End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "findstring", "")
    End Sub
End Class
