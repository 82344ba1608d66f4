' Two font combo boxes each end in a "指定..." item that opens FontDialog1 instead of being a font
' itself. The index saved when a list drops down lets a cancelled dialog restore the earlier
' choice. A chosen font already in the list is simply selected; otherwise it takes the sentinel's
' place and the sentinel is appended again.
Option Explicit On

Public Class frmChgFont

	Public Centered As Boolean

	Private cmb1Index As Integer
	Private cmb2Index As Integer

	Private Sub cmbFont1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFont1.DropDown
		' Saved before the user picks, so a cancelled dialog can return to it.
		cmb1Index = cmbFont1.SelectedIndex
	End Sub

	Private Sub cmbFont1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFont1.SelectedIndexChanged
		With cmbFont1
			If CStr(.SelectedItem) = "指定..." Then
				If FontDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
					' SelectedIndex is -1 when nothing was selected before the drop-down, so the
					' first item is used instead.
					If cmb1Index >= 0 Then
						.SelectedIndex = cmb1Index
					Else
						.SelectedIndex = 0
					End If
				Else
					Dim fName As String = FontDialog1.Font.Name
					Dim i As Integer
					For i = 0 To .Items.Count - 1
						If CStr(.Items(i)) = fName Then
							.SelectedIndex = i : Exit Sub
						End If
					Next
					' Example: items A, B, 指定... with the sentinel at index 2 become A, B,
					' NewFont, 指定..., with NewFont selected at index 2; reselecting a font name
					' does not reopen the dialog.
					.Items.RemoveAt(.SelectedIndex)
					.SelectedIndex = .Items.Add(fName)
					.Items.Add("指定...")
				End If
			End If
		End With
	End Sub

	Private Sub cmbFont2_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFont2.DropDown
		cmb2Index = cmbFont2.SelectedIndex
	End Sub

	''' <summary>
	''' Same steps as cmbFont1, using cmb2Index.
	''' </summary>
	Private Sub cmbFont2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFont2.SelectedIndexChanged
		With cmbFont2
			If CStr(.SelectedItem) = "指定..." Then
				If FontDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
					If cmb2Index >= 0 Then
						.SelectedIndex = cmb2Index
					Else
						.SelectedIndex = 0
					End If
				Else
					Dim fName As String = FontDialog1.Font.Name
					Dim i As Integer
					For i = 0 To .Items.Count - 1
						If CStr(.Items(i)) = fName Then
							.SelectedIndex = i : Exit Sub
						End If
					Next
					.Items.RemoveAt(.SelectedIndex)
					.SelectedIndex = .Items.Add(fName)
					.Items.Add("指定...")
				End If
			End If
		End With
	End Sub
End Class
