' Dialog for choosing a fill alpha setting: either one constant alpha (mode 0) or one of sixteen
' numbered modes with a minimum and maximum alpha. Seventeen radio buttons pick the mode, and any
' change to them repaints the form. The Paint handler reads the checked button back into Mode and
' enables the matching text boxes. FillAlpha packs or unpacks the whole setting as one integer, so
' a caller can set it before showing the form and read it back after OK.
Imports System.ComponentModel

Public Class frmAlphaFill
    Public Centered As Boolean
    Public Mode As Integer
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "gradalpha", "")
    End Sub

    Default Public ReadOnly Property optMode(ByVal nIndex As Integer) As RadioButton
        Get
            ' The index is zero-based while the button names start at 1, so index 0 returns
            ' RadioButton1.
            Return Controls("RadioButton" & nIndex + 1)
        End Get
    End Property

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, _
    RadioButton3.CheckedChanged, RadioButton4.CheckedChanged, RadioButton5.CheckedChanged, _
    RadioButton6.CheckedChanged, RadioButton7.CheckedChanged, RadioButton8.CheckedChanged, _
    RadioButton9.CheckedChanged, RadioButton10.CheckedChanged, RadioButton11.CheckedChanged, _
    RadioButton12.CheckedChanged, RadioButton13.CheckedChanged, RadioButton14.CheckedChanged, _
    RadioButton15.CheckedChanged, RadioButton16.CheckedChanged, RadioButton17.CheckedChanged

        Refresh()
    End Sub

    Private Sub frmAlphaFill_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim sName As String
        For Each ctlCurrent As Control In Controls
            If TypeOf ctlCurrent Is RadioButton Then
                If DirectCast(ctlCurrent, RadioButton).Checked Then
                    sName = ctlCurrent.Name
                    ' Characters from position 12 onward are the digits after "RadioButton", so
                    ' RadioButton5 gives Mode 4.
                    Mode = CInt2(Val(Mid(sName, 12)) - 1)
                End If
            End If
        Next ctlCurrent
        txtAlpha.Enabled = Mode = 0
        txtMinAlpha.Enabled = Mode <> 0
        txtMaxAlpha.Enabled = Mode <> 0
    End Sub

    Public Property FillAlpha() As Integer
        Get
            ' Non-zero modes pack the mode, maximum and minimum into bits 16-23, 8-15 and 0-7, so
            ' mode 3 with max 200 and min 50 gives 196608 + 51200 + 50 = 247858.
            Return If(Mode = 0, CInt2(Val(txtAlpha.Text)), CInt2(Mode * 65536 + Val(txtMaxAlpha.Text) * 256 + Val(txtMinAlpha.Text)))
        End Get
        Set(ByVal nNewValue As Integer)
            Mode = (nNewValue And &HFF0000) >> 16
            If Mode < 0 Then Mode = 0
            ' No button exists past RadioButton17, so larger mode values are clamped to 16.
            If Mode > 16 Then Mode = 16
            ' Checking the button raises CheckedChanged, which repaints the form and re-derives
            ' Mode from the buttons.
            optMode(Mode).Checked = True
            If Mode = 0 Then
                txtAlpha.Text = CStr(nNewValue And &HFF)
            Else
                txtMinAlpha.Text = CStr(nNewValue And &HFF)
                txtMaxAlpha.Text = CStr((nNewValue And &HFF00) >> 8)
            End If
        End Set
    End Property

    Private Sub txtAlpha_Validating(ByVal sender As Object, ByVal e As CancelEventArgs)
        Dim nValue As Integer
        nValue = CInt2(Val(CType(sender, TextBox).Text))
        ' Out-of-range input shows a message and cancels validation, so focus stays in the box.
        If nValue < 0 Or 255 < nValue Then
            GMsgBox("アルファ値は0から255の範囲で設定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            e.Cancel = True
        End If
    End Sub

    Private Sub btnNoAlpha_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNoAlpha.Click
        ' This handler only marks Tag and does not set DialogResult.
        Tag = "NA"
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' A range mode needs distinct minimum and maximum values; mode 0 uses only txtAlpha, so it
        ' skips this check.
        If Not RadioButton1.Checked AndAlso _
            Val(txtMaxAlpha.Text) = Val(txtMinAlpha.Text) Then
            GMsgBox("アルファ値の最小値と最大値には違う値を設定してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Return
        Else
            ' Setting DialogResult closes a modally shown form with OK.
            DialogResult = DialogResult.OK
        End If
    End Sub
End Class
