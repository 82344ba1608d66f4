''' <summary>
''' Sets a canvas width and height, either from fixed presets or by deriving the height from the
''' width and one of eight aspect ratios. Checking the auto box disables the height box and enables
''' the ratio options, and then every width or ratio change recalculates the height through
''' UpdateHeight. The preset buttons turn auto off before writing both sizes. IsAutoCalc runs the
''' other way: it finds the ratio that already produces the current height. The bLoaded flag blocks
''' any recalculation until the form has been shown.
''' </summary>
Public Class frmCanvas
''' <summary>
''' Stays False until the Shown event, so CheckedChanged and TextChanged events raised while the
''' form is being built do not overwrite txtHeight.
''' </summary>
Dim bLoaded As Boolean
Public Centered As Boolean

Private Sub chkAutoCalc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoCalc.CheckedChanged
  Dim A As Boolean
  A = chkAutoCalc.Checked
  txtHeight.Enabled = Not A
  Dim I As Integer
  For I = 0 To 7
      optType(I).Enabled = A
  Next
  ' This recalculates the height on both check and uncheck, because UpdateHeight does not look at
  ' the checkbox.
  UpdateHeight()
End Sub

''' <summary>
''' The height is Int(width × ratio). For example, width 1000 with option 7 (9/16) gives 562.5,
''' which becomes 562. If no option is checked, A stays 0 and the height becomes 0.
''' </summary>
Private Sub UpdateHeight()
  If bLoaded = False Then Exit Sub
  ' If evaluating the width raises an error, the assignment is skipped and txtHeight keeps its old
  ' text.
  On Error Resume Next
  Dim A As Double
  If optType(0).Checked = True Then A = Math.Sqrt(2)
  If optType(1).Checked = True Then A = 1 / Math.Sqrt(2)
  If optType(2).Checked = True Then A = 11 / 8.5
  If optType(3).Checked = True Then A = 8.5 / 11
  If optType(4).Checked = True Then A = 14.8 / 10
  If optType(5).Checked = True Then A = 10 / 14.8
  If optType(6).Checked = True Then A = 3 / 4
  If optType(7).Checked = True Then A = 9 / 16
  txtHeight.Text = Int(Eval(txtWidth.Text).Real * A)
End Sub

Private Sub optType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optType_0.CheckedChanged, optType_1.CheckedChanged, optType_2.CheckedChanged, optType_3.CheckedChanged, optType_4.CheckedChanged, optType_5.CheckedChanged, optType_6.CheckedChanged, optType_7.CheckedChanged
  UpdateHeight()
End Sub

Private Sub cmdSize_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize_0.Click
  ' Auto is cleared before the width is written, so txtWidth_TextChanged does not replace the
  ' preset height with a calculated one.
  chkAutoCalc.Checked = False
  txtWidth.Text = "640"
  txtHeight.Text = "480"
End Sub

Private Sub cmdSize_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize_1.Click
  chkAutoCalc.Checked = False
  txtWidth.Text = "800"
  txtHeight.Text = "600"
End Sub

Private Sub cmdSize_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize_2.Click
  chkAutoCalc.Checked = False
  txtWidth.Text = "1024"
  txtHeight.Text = "768"
End Sub

Private Sub cmdSize_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize_3.Click
  chkAutoCalc.Checked = False
  txtWidth.Text = "1280"
  txtHeight.Text = "720"
End Sub

Private Sub cmdSize_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize_4.Click
  chkAutoCalc.Checked = False
  txtWidth.Text = "1920"
  txtHeight.Text = "1080"
End Sub

Private Sub cmdSize_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize_5.Click
  chkAutoCalc.Checked = False
  txtWidth.Text = "480"
  txtHeight.Text = "640"
End Sub

Private Sub cmdSize_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize_6.Click
  chkAutoCalc.Checked = False
  txtWidth.Text = "600"
  txtHeight.Text = "800"
End Sub

Private Sub cmdSize_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize_7.Click
  chkAutoCalc.Checked = False
  txtWidth.Text = "768"
  txtHeight.Text = "1024"
End Sub

Private Sub txtWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWidth.TextChanged
  If chkAutoCalc.Checked = True Then UpdateHeight()
End Sub

Public Sub DisableOpt()
  Dim I As Integer
  For I = 0 To 7
      optType(I).Enabled = False
  Next
End Sub

''' <summary>
''' The ratios are tried in option order, and the first one whose truncated product equals the
''' height wins. For 800×600, option 0 gives 1131, 1 gives 565, 2 gives 1035, 3 gives 618, 4 gives
''' 1184, 5 gives 540, and 6 gives 600, so option 6 is selected. If nothing matches, the form is
''' left unchanged.
''' </summary>
Public Sub IsAutoCalc()
  On Error Resume Next
  Dim A As Double
  Dim W As Double, H As Double

  W = Eval(txtWidth.Text).Real : H = Eval(txtHeight.Text).Real

  A = Math.Sqrt(2)
  If Int(W * A) = H Then optType(0).Checked = True : chkAutoCalc.Checked = True : Exit Sub

  A = 1 / Math.Sqrt(2)
  If Int(W * A) = H Then optType(1).Checked = True : chkAutoCalc.Checked = True : Exit Sub

  A = 11 / 8.5
  If Int(W * A) = H Then optType(2).Checked = True : chkAutoCalc.Checked = True : Exit Sub

  A = 8.5 / 11
  If Int(W * A) = H Then optType(3).Checked = True : chkAutoCalc.Checked = True : Exit Sub

  A = 14.8 / 10
  If Int(W * A) = H Then optType(4).Checked = True : chkAutoCalc.Checked = True : Exit Sub

  A = 10 / 14.8
  If Int(W * A) = H Then optType(5).Checked = True : chkAutoCalc.Checked = True : Exit Sub

  A = 3 / 4
  If Int(W * A) = H Then optType(6).Checked = True : chkAutoCalc.Checked = True : Exit Sub

  A = 9 / 16
  If Int(W * A) = H Then optType(7).Checked = True : chkAutoCalc.Checked = True : Exit Sub
End Sub

Private ReadOnly Property optType(ByVal Index As Integer) As RadioButton
  Get
      ' The option is found by its control name in the form's own Controls collection, so indexes
      ' run from 0 to 7.
      Return Me.Controls("optType_" & Index)
  End Get
End Property
Private Sub frmCanvas_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
  bLoaded = True
End Sub

End Class
