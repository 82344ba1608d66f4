' A choice dialog that reports the pressed button through the form's Tag, taken from the button's
' name after its first three characters. The Button_* handlers carry no Handles clause, so the
' creating code must attach them to each button. Button MouseDown and MouseUp set the button's own
' Tag, which Button_Paint reads to pick the pressed image. Clicking the form toggles its opacity;
' F1 or the "ヘルプ" button opens the help topic in hstr.
Option Explicit On

Public Class frmChoose

	Public Centered As Boolean
	Public hstr As String
	Private bTransparent As Boolean

	Private Sub frmChoose_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.F1 AndAlso Len(hstr) > 0 Then
			ShowHelp(0, hstr, "")
		End If
	End Sub

	Public Sub SetHtmlHelp(ByVal s As String)
		hstr = s
	End Sub

	Public Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim bt As Button = CType(sender, Button)
		If bt.Text = "ヘルプ" Then
			ShowHelp(0, hstr, "")
		Else
			' Example: a button named "cmd2" leaves "2" in Tag, which FormClosing then keeps.
			Me.Tag = Mid(bt.Name, 4)
			hstr = ""
			Me.Close()
		End If
	End Sub

	Public Sub Button_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
		' This is the button's Tag, separate from the form's Tag that holds the result.
		With CType(sender, Button)
			.Tag = "DOWN"
		End With
	End Sub

	Public Sub Button_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
		With CType(sender, Button)
			.Tag = Nothing
		End With
	End Sub

	''' <summary>
	''' Text beginning with "[" is drawn as a check box. For "[*]Yes" it draws "[", then a tick
	''' because the second character is not a space, then "]Yes" from the third character. The text
	''' is measured without its "&amp;" marker so the focus rectangle matches the visible text.
	''' </summary>
	Public Sub Button_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		Dim g As Graphics = e.Graphics
		Dim textX As Integer = 22
		Dim w As Integer = e.ClipRectangle.Width
		Dim ht As Integer = e.ClipRectangle.Height
		g.Clear(SystemColors.Control)

		Dim tstr As String = CType(sender, Button).Text
		Dim p As Integer = InStr(tstr, "&")
		Dim srec As SizeF
		If p > 0 Then
			srec = g.MeasureString(Strings.Left(tstr, p - 1) & Mid(tstr, p + 1), CType(sender, Button).Font)
		Else
			srec = g.MeasureString(tstr, CType(sender, Button).Font)
		End If
		' Only the width and height of rc are used; the focus rectangle adds textX, 22 or 27 for
		' the check-box form.
		Dim rc As New Rectangle(20, 0, 2 + CInt2(srec.Width), CInt2(srec.Height))

		If Strings.Left(tstr, 1) = "[" Then
			textX = textX + 5
			TextRenderer.DrawText(g, Strings.Left(tstr, 1), CType(sender, Button).Font, New Point(18, 2), Color.Black)
			If Mid(tstr, 2, 1) <> " " Then
				Using pn As New Pen(Color.Black, 2)
					g.DrawLine(pn, 25, 7, 28, 10)
					g.DrawLine(pn, 28, 10, 34, 4)
				End Using
			End If
			TextRenderer.DrawText(g, Mid(tstr, 3), CType(sender, Button).Font, New Point(32, 2), Color.Black)
		Else
			TextRenderer.DrawText(g, tstr, CType(sender, Button).Font, New Point(18, 2), Color.Black)
		End If

		If CType(sender, Button).Focused Then
			If CStr(CType(sender, Button).Tag) = "DOWN" Then
				g.DrawImage(My.Resources.CMD_PRESSED, 2, 2)
				ControlPaint.DrawFocusRectangle(g, New Rectangle(0, 0, CInt2(rc.Width + textX), CInt2(rc.Height + 2)))
			Else
				g.DrawImage(My.Resources.CMD_FOCUS, 2, 2)
				ControlPaint.DrawFocusRectangle(g, New Rectangle(0, 0, CInt2(rc.Width + textX), CInt2(rc.Height + 2)))
			End If
		Else
			g.DrawImage(My.Resources.CMD_NORMAL, 2, 2)
		End If
	End Sub

	''' <summary>
	''' pubDialogAlpha is on a 0 to 255 scale, so 128 gives an opacity of about 0.5; bTransparent
	''' records the state so that a click on the form can toggle it.
	''' </summary>
	Public Sub Alpha(ByVal bTrans As Boolean)
		On Error Resume Next
		If pubDialogAlpha = 255 Or bTrans = False Then
			bTransparent = False
			Me.Opacity = 1
		Else
			bTransparent = True
			Me.Opacity = pubDialogAlpha / 255
		End If

	End Sub

	Private Sub frmChoose_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Try
			' Focus returns to the default button each time the form is activated; any exception
			' here is ignored.
			If Me.AcceptButton IsNot Nothing Then
				CType(Me.AcceptButton, Button).Focus()
			End If
		Catch ex As Exception

		End Try
	End Sub

	Private Sub frmChoose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
		Alpha(Not (bTransparent))
	End Sub

	Private Sub frmChoose_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Button_Click sets Tag before calling Close, so this default applies only when the user
		' closes without picking, giving the cancel button's suffix or "-1".
		If e.CloseReason = CloseReason.UserClosing Then
			If Len(Me.Tag) = 0 Then
				If Me.CancelButton IsNot Nothing Then
					Dim s As String = CType(Me.CancelButton, Button).Name
					Me.Tag = Mid(s, 4)
				Else
					Me.Tag = "-1"
				End If
			End If
		End If
		hstr = ""
	End Sub

	Private Sub frmChoose_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
		' Once the dialog loses focus it no longer stays above other windows.
		If Me.TopMost Then
			Me.TopMost = False
		End If
	End Sub

End Class
