''' <summary>
''' A dialog for the options of a linked line plot. The OK button first runs CheckSwap, which reads
''' the range text in lblRange and keeps the dialog open unless swapping X and Y is possible. The
''' series and error-bar buttons open frmSeries and frmErrorBar modally, between paired AlphaHide
''' calls, and copy the results back into this form's checkboxes. The checkbox handlers keep error
''' bars apart from the last-series and swap options. Turning XY plot on or off enables or clears
''' the options that depend on it.
''' </summary>
Public Class frmLinkedLine

    Public Centered As Boolean

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' CheckSwap returns True only after it has shown its message, so the dialog result stays
        ' unset and the form stays open.
        If CheckSwap() Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Function CheckSwap() As Boolean
        If chkSwapXandY.Checked AndAlso chkLast.Checked = False Then
            ' The range text after its first three characters is split on ":" into two cell
            ' references, each then split on "C". For example, "R1C2:R5C3" gives C0 = {"R1","2"}
            ' and C1 = {"R5","3"}.
            Dim Rngs() As String = Split(Trim$(Mid$(lblRange.Text, 4)), ":")
            Dim C0() As String = Split(Rngs(0), "C")
            Dim C1() As String = Split(Rngs(1), "C")
            ' With optColRow_0 checked, the two numbers after "C" must differ by exactly 1; in the
            ' example, |2-3| = 1 passes. Otherwise the numbers after the leading letter, 1 and 5,
            ' are compared and fail.
            If optColRow_0.Checked Then
                If Math.Abs(Val(C0(1)) - Val(C1(1))) <> 1 Then GoTo Err
            Else
                If Math.Abs(Val(Mid$(C0(0), 2)) - Val(Mid$(C1(0), 2))) <> 1 Then GoTo Err
            End If
            ' Leaving here returns the default False, so OK goes ahead.
            Exit Function
Err:
            GMsgBox("XデータとYデータを交換するには、選択範囲の系列数が2であるか、[最後の系列だけをYデータとしてXYプロットする]がチェックされている必要があります。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Return True
        End If
    End Function

    Private Sub cmdSeries_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSeries.Click
        With frmSeries
            .LoadRegistry()
            .SetMaxSeries(10)
            .GroupBox3.Enabled = False  'プロットの種類の設定はしないので、選択不可にしておく
            .UpdateSeries()
            AlphaHide(Me.Handle.ToInt32, True)
            .ShowDialog()
            AlphaHide(Me.Handle.ToInt32, False)
            If .DialogResult = Windows.Forms.DialogResult.OK Then
                .SaveRegistry()
                ' Saving the series settings also switches on chkUseSettings.
                chkUseSettings.Checked = True
            End If
        End With
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "linkpaste", "")
    End Sub

    Private Sub frmLinkedLine_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "linkpaste", "")
            e.Handled = True
        ElseIf e.KeyCode = Keys.F5 AndAlso e.Shift Then
            frmMain.AlphaHide()
        End If
    End Sub

    Private Sub chkXYPlot_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkXYPlot.CheckedChanged
        Dim b As Boolean = chkXYPlot.Checked
        chkSwapXandY.Enabled = b
        chkLast.Enabled = b
        ' Turning off XY plot also clears both dependent options, so none stays checked while
        ' disabled.
        If b = False Then
            chkSwapXandY.Checked = False
            chkLast.Checked = False
        End If
    End Sub

    Private Sub cmdError_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdError.Click
        With frmErrorBar
            .Centered = False
            CenterAlign(frmErrorBar, DLG_VERTPOS.DVP_Center)
            .chkXYPlot.Checked = chkXYPlot.Checked
            AlphaHide(Me.Handle.ToInt32, True)
            .ShowDialog()
            AlphaHide(Me.Handle.ToInt32, False)
            If .DialogResult = Windows.Forms.DialogResult.OK Then
                If (.optBarY(0).Checked And .optBarX(0).Checked) Then
                    'なし
                    chkErrBars.Checked = False
                Else
                    chkErrBars.Checked = True
                End If
                ' Setting this value raises chkXYPlot_CheckedChanged, which updates the dependent
                ' checkboxes.
                chkXYPlot.Checked = .chkXYPlot.Checked
            End If
        End With
    End Sub

    Private Sub chkLast_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkLast.CheckedChanged
        CannotSelect(chkLast, chkErrBars)
    End Sub

    ''' <summary>
    ''' If both boxes are checked, c2 is cleared and both labels are named in the message, cut
    ''' before any "(". Clearing c2 re-enters its handler with c2 unchecked, so nothing loops.
    ''' </summary>
    Private Sub CannotSelect(ByVal c1 As CheckBox, ByVal c2 As CheckBox)
        If c1.Checked AndAlso c2.Checked Then
            c2.Checked = False
            Dim s As String = c1.Text, Msg As String
            Dim F As Integer = InStr(s, "(")
            If F > 0 Then s = Strings.Left(s, F - 1)
            Msg = c2.Text
            'Msgを編集する
            F = InStr(Msg, "(")
            If F > 0 Then Msg = Strings.Left(Msg, F - 1)
            GMsgBox("[" & s & "]を選択したときは、[" & Msg & "]は選択できません。", vbInformation, "", Nothing, 0)
        End If
    End Sub

    Private Sub chkErrBars_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkErrBars.CheckedChanged
        ' Error bars rule out both the last-series option and the swap option.
        CannotSelect(chkErrBars, chkLast)
        CannotSelect(chkErrBars, chkSwapXandY)
    End Sub

    Private Sub chkSwapXandY_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSwapXandY.CheckedChanged
        CannotSelect(chkSwapXandY, chkErrBars)
    End Sub
End Class
