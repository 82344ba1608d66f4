Imports MetafileComposer

''' <summary>
''' Analyses of a graph made in the test (an axis drawn with its tool, the data pasted onto it):
''' Levene's test and the power spectrum, whose results go to the clipboard.
''' </summary>
<Collection("program")>
Public Class StatisticsJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub() Clipboard.Clear())
    End Sub

    ' GMsgBox shown with no active form comes up disabled under Mono (see MenuTests).
    Private Sub Box(ByVal button As Func(Of frmMsgBox, Button))
        p.Answer(Of frmMsgBox)(Sub(d)
                                   d.Enabled = True
                                   button(d).PerformClick()
                               End Sub)
    End Sub

    ''' <summary>
    ''' A graph as a user makes one: the axis tool dragged over (60,60)-(300,240), then the rows
    ''' pasted with Data > Paste over the same area (its scale taken over), the first column as X.
    ''' </summary>
    Private Sub Graph(ByVal rows As String)
        NewDocument(p)
        Menu(p, "MenuToolAxis")
        p.Answer(Of frmAxis)(Sub(d) d.cmdOK.PerformClick())
        Drag(p, 60, 60, 300, 240)
        p.Run(Sub() Clipboard.SetText(rows))
        Menu(p, "MenuData_Paste")
        Box(Function(d) d.cmdYes)
        p.Answer(Of frmFile)(Sub(d)
                                 d.chkXYPlot.Checked = True
                                 d.cmdOK.PerformClick()
                             End Sub)
        p.Answer(Of frmChoose)(Sub(d) CType(d.Controls("cmd0"), Button).PerformClick())
        Drag(p, 60, 60, 300, 240)
        Assert.True(p.Run(Function() MfActive.IsGroupLine() AndAlso FindAxis(MfActive) IsNot Nothing))
    End Sub

    <Fact>
    Public Sub LeveneTestByMedianAndByMean()
        ' groups 4 5 6 5 and 2 8 4 14. By the median (5; 6): deviations 1 0 1 0 and 4 2 2 8,
        ' SS between 24.5 (df 1), within 1 + 24 = 25 (df 6), F = 24.5 / (25 / 6) = 5.88.
        ' By the mean (5; 7): 4 × (0.5 - 2.25)² × 2 = 24.5, within 1 + 20, F = 7.
        Graph("1" & vbTab & "4" & vbTab & "2" & vbCrLf & "2" & vbTab & "5" & vbTab & "8" & vbCrLf &
              "3" & vbTab & "6" & vbTab & "4" & vbCrLf & "4" & vbTab & "5" & vbTab & "14" & vbCrLf)
        For Each t In {New With {.Item = "MenuLevene_0", .F = 5.88}, New With {.Item = "MenuLevene_1", .F = 7.0}}
            Box(Function(d) d.cmdOK)
            Menu(p, t.Item)
            Dim rows = Split(p.Run(Function() Clipboard.GetText()), vbCrLf)
            Assert.Equal({"groups" & vbTab & "2", "df1" & vbTab & "1", "df2" & vbTab & "6"}, {rows(1), rows(3), rows(4)})
            Assert.Equal(t.F, Val(Split(rows(2), vbTab)(1)), 4)
        Next
    End Sub

    <Fact>
    Public Sub PowerSpectrumOfOneSeries()
        ' 5 + 2 cos(2π · 2n / 8) over 8 samples at 8 Hz: after the mean is taken off, all the
        ' power is at 2 Hz, (2 / 2)² = 1 with the forward transform divided by N
        Graph(String.Join(vbCrLf, Enumerable.Range(0, 8).Select(Function(n) (n + 1) & vbTab & (5 + 2 * Math.Round(Math.Cos(Math.PI * n / 2))))))
        p.Answer(Of frmCalcTF)(Sub(d)
                                   d.txtSegLen.Text = "3"
                                   d.txtEnsemble.Text = "1"
                                   d.txtSampling.Text = "8"
                                   d.cmbDetrend.SelectedIndex = 1
                                   d.cmbWindow.SelectedIndex = 2
                                   d.cmdOK.PerformClick()
                               End Sub)
        Menu(p, "MenuCalcTF")
        Dim rows = p.Run(Function() Clipboard.GetText()).Replace(vbCr, "").Trim().Split(CChar(vbLf))
        Assert.Equal({1.0, 2.0, 3.0, 4.0}, rows.Select(Function(r) Val(r.Split(CChar(vbTab))(0))))
        Assert.Equal({0.0, 1.0, 0.0, 0.0}, rows.Select(Function(r) Math.Round(Val(r.Split(CChar(vbTab))(1)), 4)))
    End Sub
End Class
