' Options dialog for connecting lines. Its enabled controls follow the selected option button:
' each option click calls Refresh, and the Paint handler then enables the distance-related inputs
' only while optByDistance is checked. Help opens from the button or from F1.
Option Strict Off
Option Explicit On

Public Class frmLineConnect
	Inherits System.Windows.Forms.Form
	
	Public Centered As Boolean
	
	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		Call ShowHelp(0, "lineconnect", "")
	End Sub
	
	Private Sub frmLineConnect_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		' F1 opens the same help topic as the Help button, and marking the key handled stops
		' further processing of it.
		If e.KeyCode = System.Windows.Forms.Keys.F1 Then
			Call ShowHelp(0, "lineconnect", "")
			e.Handled = True
		End If
	End Sub
	
	Private Sub frmLineConnect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Call SetToolTips(Me, ToolTip1)
	End Sub
	
	Private Sub frmLineConnect_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
		Try
			' Enabled state is set during painting, so it refreshes whenever the form repaints;
			' any exception is swallowed and the controls keep their previous state.
			If optByDistance.Checked Then
				txtLimit.Enabled = True
				cmbConnect.Enabled = True
				cmbConnect.BackColor = System.Drawing.SystemColors.Window
				chkSwap.Enabled = True
				chkOneLine.Enabled = True
				chkSameWidth.Enabled = True
			Else
				txtLimit.Enabled = False
				cmbConnect.Enabled = False
				cmbConnect.BackColor = System.Drawing.SystemColors.Control
				chkSwap.Enabled = False
				chkOneLine.Enabled = False
				chkSameWidth.Enabled = False
			End If
		Catch exc As Exception
			
		End Try
	End Sub
	
	Public Sub New()
		
		' この呼び出しは、Windows Form デザイナで必要です。
		InitializeComponent()
		
		With cmbConnect
			.Items.Add("始点を移動して接続")
			.Items.Add("線分を追加して接続")
			' Index 0 makes the first of the two connect modes the default.
			.SelectedIndex = 0
		End With
		
	End Sub
	
	Private Sub optBackToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackToFront.Click
		' Refresh forces a repaint, which makes the Paint handler re-evaluate which controls are
		' enabled.
		Refresh()
	End Sub
	
	Private Sub optByDistance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optByDistance.Click
		Refresh()
	End Sub
End Class
