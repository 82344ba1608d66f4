' Checks the axis limit boxes before the dialog closes with OK. There are two limit sets:
' txtLimX1/X2 and txtLimY1/Y2, and the "A"-suffixed boxes. cmdOK_Click rejects limits of zero or
' below for any axis whose log checkbox is set, then rejects equal minimum and maximum. Each
' failure shows a message and focuses the offending box. The copy buttons fill the A boxes from
' the other set, and F1 and the help button open the same help topic.
Option Strict Off
Option Explicit On
Public Class frmMapData
	Inherits System.Windows.Forms.Form

	Public Centered As Boolean

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "mapping", "")
    End Sub

    Private Sub frmMapData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "mapping", "")
            e.Handled = True
        End If
    End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		' A failing Eval does not raise here; the Err.Number check before DialogResult keeps the
		' dialog open instead.
		On Error Resume Next
		Dim xobj As XText


		' Later assignments overwrite xobj, so the last failing box checked gets focus. If
		' txtLimY2A and txtLimX1 both fail, txtLimX1 is focused.
		If chkLogY2.Checked Then
			If Eval(txtLimY2A.Text).Real <= 0 Then
				xobj = txtLimY2A
			End If
			If Eval(txtLimY1A.Text).Real <= 0 Then
				xobj = txtLimY1A
			End If
		End If
		If chkLogY1.Checked Then
			If Eval(txtLimY2.Text).Real <= 0 Then
				xobj = txtLimY2
			End If
			If Eval(txtLimY1.Text).Real <= 0 Then
				xobj = txtLimY1
			End If
		End If
		If chkLogX2.Checked Then
			If Eval(txtLimX2A.Text).Real <= 0 Then
				xobj = txtLimX2A
			End If
			If Eval(txtLimX1A.Text).Real <= 0 Then
				xobj = txtLimX1A
			End If
		End If
		If chkLogX1.Checked Then
			If Eval(txtLimX2.Text).Real <= 0 Then
				xobj = txtLimX2
			End If
			If Eval(txtLimX1.Text).Real <= 0 Then
				xobj = txtLimX1
			End If
		End If

		If Not (xobj Is Nothing) Then
			GMsgBox("対数目盛りでは最小値や最大値に0以下の値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			xobj.Focus()
			Exit Sub
		End If

		' This equality check runs whether or not log scaling is on.
		If Eval(txtLimY1A.Text).Real = Eval(txtLimY2A.Text).Real Then xobj = txtLimY1A
		If Eval(txtLimY1.Text).Real = Eval(txtLimY2.Text).Real Then xobj = txtLimY1
		If Eval(txtLimX1A.Text).Real = Eval(txtLimX2A.Text).Real Then xobj = txtLimX1A
		If Eval(txtLimX1.Text).Real = Eval(txtLimX2.Text).Real Then xobj = txtLimX1

		If Not (xobj Is Nothing) Then
			GMsgBox("軸の最小値と最大値に同じ値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
			xobj.Focus()
			Exit Sub
		End If

		If Err.Number <> 0 Then Exit Sub

		' Reached only when every check passed and no error was recorded.
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub

	Private Sub cmdCopyX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyX.Click
		' Copies the raw text, not the evaluated numbers.
		Me.txtLimX1A.Text = Me.txtLimX1.Text
		Me.txtLimX2A.Text = Me.txtLimX2.Text
	End Sub

	Private Sub cmdCopyY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyY.Click
		Me.txtLimY1A.Text = Me.txtLimY1.Text
		Me.txtLimY2A.Text = Me.txtLimY2.Text
	End Sub
End Class
