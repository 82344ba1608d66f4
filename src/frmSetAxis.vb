' Checks the axis limits typed into this dialog and closes it with OK only when they pass:
' log-scaled axes need positive limits, and each axis needs different minimum and maximum values.
' On failure it warns and focuses the offending box.
Option Strict Off
Option Explicit On
Public Class frmSetAxis
    Inherits System.Windows.Forms.Form

    Public Centered As Boolean

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        Dim x As XText
        ' Later matches overwrite x, so focus goes to the first failing box in X1, X2, Y1, Y2
        ' order.
        If chkLogY.Checked = True Then
            If Eval(txtLimY2.Text).Real <= 0 Then x = txtLimY2
            If Eval(txtLimY1.Text).Real <= 0 Then x = txtLimY1
        End If
        If chkLogX.Checked = True Then
            If Eval(txtLimX2.Text).Real <= 0 Then x = txtLimX2
            If Eval(txtLimX1.Text).Real <= 0 Then x = txtLimX1
        End If

        If Not x Is Nothing Then
            GMsgBox("対数目盛りでは最小値や最大値に0以下の値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            x.Focus()
        Else
            If Eval(txtLimY1.Text).Real = Eval(txtLimY2.Text).Real Then x = txtLimY1
            If Eval(txtLimX1.Text).Real = Eval(txtLimX2.Text).Real Then x = txtLimX1

            If Not x Is Nothing Then
                GMsgBox("軸の最小値と最大値に同じ値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                x.Focus()
            Else

                ' An error raised by any earlier Eval call leaves Err set, so the dialog stays
                ' open without OK.
                If Err.Number <> 0 Then Exit Sub

                Me.DialogResult = Windows.Forms.DialogResult.OK

            End If
        End If
    End Sub

End Class
