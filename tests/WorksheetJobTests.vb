Imports MetafileComposer

''' <summary>
''' The worksheet's analysis menus: statistics of the selection, the histogram, the
''' Savitzky-Golay filter and outliers, each on a range selected in the worksheet.
''' </summary>
<Collection("program")>
Public Class WorksheetJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    ' The worksheet is closed again (hidden, as its menu does): left open, it would be answered in
    ' place of a later test's sheet (the table tool's, WindowTests).
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub() CType(p.Field("frmDataSheet"), frmSheet)?.MenuClose.PerformClick())
    End Sub

    <Fact>
    Public Sub StatisticsHistogramFilterAndOutliersOfTheSelection()
        ' worksheet mode, column 1: 2 4 4 4 5 5 7 9
        Dim sh As frmSheet = Nothing, x As XSheet = Nothing
        Dim col1 = {2, 4, 4, 4, 5, 5, 7, 9}
        p.Run(Sub()
                  p.Main.MenuWorkSheet.PerformClick()
                  sh = CType(p.Field("frmDataSheet"), frmSheet)
                  x = sh.XSheet1
                  Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
                  sh.MenuModes_1.PerformClick()
                  x.Clear(100, 10, False)
                  For i = 0 To 7
                      x.CellText(i, 0) = CStr(col1(i))
                  Next
                  x.UpdateSheet()
                  x.SetRange(0, 7, 0, 0)
              End Sub)
        Dim click = Sub(m As ToolStripMenuItem) p.Run(Sub() m.PerformClick())
        ' n 8, mean 5, sum 40, population deviation 2 (variance 4), sample variance 32/7
        Dim stat As String = Nothing
        p.Answer(Of frmInfoText)(Sub(f)
                                     stat = f.TextBox1.Text
                                     f.Close()
                                 End Sub)
        click(sh.MenuCalcStat)
        Assert.Contains("選択セル数 = 8", stat)
        Assert.Contains("平 均 値 = 5" & vbCrLf, stat)
        Assert.Contains("合　　計 = 40", stat)
        Assert.Contains("標準偏差（分母:n）= 2" & vbCrLf, stat)
        Assert.Contains("分散（分母:n-1）= 4.571428", stat)
        ' numeric mode: column 1 again, column 2: i^2 (i = 0..9), column 3: 1..20 with 1000 in row 10
        p.Run(Sub()
                  Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
                  sh.MenuModes_0.PerformClick()
                  x.Clear(100, 10, False)
                  For i = 0 To 19
                      If i < 8 Then x.CellValue(i, 0) = col1(i)
                      If i < 10 Then x.CellValue(i, 1) = i * i
                      x.CellValue(i, 2) = If(i = 9, 1000, i + 1)
                  Next
                  x.UpdateSheet()
                  x.SetRange(0, 7, 0, 0)
              End Sub)
        ' 5 bins over 0..10 (counts only): [0,2) 0, [2,4) 1, [4,6) 5, [6,8) 1, [8,10) 1
        p.Answer(Of frmHistogram)(Sub(d)
                                      d.txtMin.Text = "0" : d.txtMax.Text = "10" : d.txtNumBins.Text = "5"
                                      d.optHistOnly.Checked = True
                                      d.chkInclusive.Checked = False
                                      Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
                                      d.cmdOK.PerformClick()
                                  End Sub)
        click(sh.MenuHistogram)
        Assert.Equal("0" & vbCrLf & "1" & vbCrLf & "5" & vbCrLf & "1" & vbCrLf & "1" & vbCrLf, p.Run(Function() Clipboard.GetText()))
        ' 5-point quadratic smoothing keeps a parabola inside the column
        p.Run(Sub() x.SetRange(0, 9, 1, 1))
        p.Answer(Of frmInput)(Sub(d)
                                  d.txtInput.Text = "5,2,0"
                                  d.cmdOK.PerformClick()
                              End Sub)
        click(sh.MenuSGolay)
        For i = 2 To 7
            Assert.Equal(i * i, p.Run(Function() x.CellValue(i, 1)), 3)
        Next
        ' 1000 is beyond mean 60 + 3 x 215.7 (population deviation): interpolated to (9 + 11) / 2
        p.Run(Sub() x.SetRange(0, 19, 2, 2))
        p.Answer(Of frmChoose)(Sub(d) CType(d.Controls("cmd0"), Button).PerformClick())
        click(sh.MenuOutliers_0)
        Assert.Equal(Enumerable.Range(1, 20).Select(Function(i) CSng(i)).ToArray(), p.Run(Function() Enumerable.Range(0, 20).Select(Function(i) x.CellValue(i, 2)).ToArray()))
        Assert.Equal(0, Stuck)
        p.Run(Sub() Clipboard.Clear())
    End Sub

    <Fact>
    Public Sub OutliersDeletedColumnByColumnTakeOnlyTheirOwnRows()
        ' column 1: 1..20 with 1000 in row 10, column 2: 1..20 with 1000 in row 5; both are deleted
        Dim sh As frmSheet = Nothing, x As XSheet = Nothing
        p.Run(Sub()
                  p.Main.MenuWorkSheet.PerformClick()
                  sh = CType(p.Field("frmDataSheet"), frmSheet)
                  x = sh.XSheet1
                  Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
                  sh.MenuModes_0.PerformClick()
                  x.Clear(100, 10, False)
                  For i = 0 To 19
                      x.CellValue(i, 0) = If(i = 9, 1000, i + 1)
                      x.CellValue(i, 1) = If(i = 4, 1000, i + 1)
                  Next
                  x.UpdateSheet()
                  x.SetRange(0, 19, 0, 1)
              End Sub)
        Dim delete = Sub(d As frmChoose) CType(d.Controls("cmd1"), Button).PerformClick()
        p.Answer(Of frmChoose)(Sub(d)
                                   p.Answer(Of frmChoose)(delete)
                                   delete(d)
                               End Sub)
        p.Run(Sub() sh.MenuOutliers_0.PerformClick())
        ' rows 5 and 10 go, and the 11 that moved up into row 10 stays
        Dim kept = {1, 2, 3, 4, 6, 7, 8, 9}.Concat(Enumerable.Range(11, 10)).Select(Function(i) CSng(i)).ToArray()
        Assert.Equal(kept, p.Run(Function() Enumerable.Range(0, 18).Select(Function(i) x.CellValue(i, 1)).ToArray()))
        Assert.Equal(0, Stuck)
    End Sub
End Class
