' Gives indexed access to three radio buttons and checks the interval count and range values
' before the dialog returns OK; F1 presses the help button.
Option Strict Off
Option Explicit On

Partial Public Class frmHistogram
	Public Centered As Boolean
	
	Default Public ReadOnly Property optHist(ByVal Index As Integer) As System.Windows.Forms.RadioButton
		Get
			' Any index outside 0–2 returns Nothing, so callers must check the result.
			Select Case Index
				Case 0
                    optHist = optHistOnly
				Case 1
                    optHist = optHistY
				Case 2
                    optHist = optHistX
                Case Else
                    optHist = Nothing
			End Select
		End Get
	End Property
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Min As Single
		Dim Max As Single
		Dim NumBins As Single
		
		'値が正しいか調べる
		Min = txtMin.Value
		Max = txtMax.Value
		NumBins = txtNumBins.Value
		
		' NumBins is a Single, so a value such as 9999.5 passes.
		If NumBins < 2 Or 10000 <= NumBins Then
			txtNumBins.Focus()
			GMsgBox("区間の数は2以上10000未満で設定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
			Exit Sub
		End If
		' Only equal values are rejected; a Min greater than Max still passes.
		If Min = Max Then
			txtMax.Focus()
			GMsgBox("全区間の最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "", Nothing, 0)
			Exit Sub
		End If
		
		' Setting DialogResult closes a modal dialog; the early exits above leave it open with
		' focus on the failing box.
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub
	
	Private Sub frmHistogram_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            cmdHelp.PerformClick()
        End If
    End Sub
End Class
