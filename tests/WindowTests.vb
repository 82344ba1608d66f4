Imports MetafileComposer

''' <summary>
''' The main window and the dialogs that end themselves with Hide(): after each the main
''' window takes input again, the table tool's format dialog gives OK back, and the marker button
''' follows its setting from the start.
''' The table's worksheet: its display format shows on the page's table, and its colour picker
''' closed with the close box changes nothing.
''' </summary>
<Collection("program")>
Public Class WindowTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        NewDocument(p)
    End Sub

    Private Function MainEnabled() As Boolean
        Return p.Run(Function() p.Main.Enabled)
    End Function

    ''' <summary>The table tool dragged over the page; the format dialog is answered with OK and the
    ''' worksheet with the cells given (rows of tab-separated text), then closed with its menu.</summary>
    Private Sub MakeTable(ByVal r As Rectangle, ByVal cells As String, Optional ByVal format As Action(Of frmTableFormat) = Nothing, Optional ByVal sheet As Action(Of frmSheet) = Nothing)
        Menu(p, "MenuToolTable")
        p.Answer(Of frmTableFormat)(Sub(d)
                                        If format IsNot Nothing Then format(d)
                                        If d.Visible Then d.cmdOK.PerformClick()
                                    End Sub)
        p.Answer(Of frmSheet)(Sub(s)
                                  Dim rows = Split(cells, vbLf)
                                  For i = 0 To rows.Length - 1
                                      Dim c = Split(rows(i), vbTab)
                                      For j = 0 To c.Length - 1
                                          s.XSheet1(i, j) = c(j)
                                      Next
                                  Next
                                  If sheet IsNot Nothing Then sheet(s)
                                  s.MenuClose.PerformClick()
                              End Sub)
        Drag(p, r.Left, r.Top, r.Right, r.Bottom)
    End Sub

    <Fact>
    Public Sub EpsFontSetIsStoredAndTheMainWindowTakesInputAgain()
        Dim old As String = Nothing
        p.Answer(Of frmFontSet)(Sub(d)
                                    old = d.txtTimesRoman.Text
                                    d.txtTimesRoman.Text = " Times-Test "
                                    d.cmdOK.PerformClick()
                                End Sub)
        p.Run(Sub() p.Main.MenuSaveEPS_FontSet.PerformClick())
        Assert.Equal("Times-Test", GetSetting("メタファイル コンポーザ", "EpsFont", "tr"))
        Assert.True(MainEnabled())
        ' Shown again, it puts the name back.
        p.Answer(Of frmFontSet)(Sub(d)
                                    d.txtTimesRoman.Text = old
                                    d.cmdOK.PerformClick()
                                End Sub)
        p.Run(Sub() p.Main.MenuSaveEPS_FontSet.PerformClick())
        Assert.True(MainEnabled())
    End Sub

    <Fact>
    Public Sub BackgroundPicturePositionIsTakenWhenTheDialogIsClosed()
        ' The picture is given directly: a second use of Mono's file dialog in one run can hang
        ' on its thumbnail thread.
        p.Run(Sub() GetType(frmMain).GetField("imgBackground", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(p.Main, New Bitmap(40, 20)))
        Dim old As String = Nothing
        p.Answer(Of frmBitmap)(Sub(d)
                                   old = d.txtLeft.Text
                                   d.txtLeft.Text = "30"
                                   d.Close()
                               End Sub)
        p.Run(Sub() p.Main.MenuBkgPicture_PosSize.PerformClick())
        Assert.Equal(30, CInt(p.Field("bmpLeft")))
        Assert.True(MainEnabled())
        ' Shown again after that close, it puts the position back.
        p.Answer(Of frmBitmap)(Sub(d)
                                   d.txtLeft.Text = old
                                   d.Close()
                               End Sub)
        p.Run(Sub() p.Main.MenuBkgPicture_PosSize.PerformClick())
        Assert.True(MainEnabled())
        p.Run(Sub() p.Main.MenuBkgPicture_Clear.PerformClick())
    End Sub

    <Fact>
    Public Sub TableToolMakesATableWithTheFormatDialogsValues()
        Dim dlg As frmTableFormat = Nothing, old As String = Nothing
        MakeTable(New Rectangle(60, 60, 200, 100), "1" & vbTab & "2",
                  Sub(d)
                      dlg = d : old = d.XFuncStr
                      d.txtHeight.Text = "30"
                      d.colCellBack.Color2 = &HFF
                  End Sub)
        ' The dialog keeps its values for the next table: they are put back.
        p.Run(Sub() dlg.XFuncStr = old)
        Dim t = Figures(p).Single(Function(m) m.FundType = "table")
        Menu(p, "MenuToolPointer")
        Click(p, 400, 400)
        ' Three rows 30 high and three columns of the minimum width 30, their cells drawn red.
        Assert.Equal({60.0F, 60.0F, 150.0F, 150.0F}, p.Run(Function() {t.MinX, t.MinY, t.MaxX, t.MaxY}))
        Dim px = p.Run(Function() {CType(p.Main.picCanvas.Image, Bitmap).GetPixel(65, 140), CType(p.Main.picCanvas.Image, Bitmap).GetPixel(140, 100), CType(p.Main.picCanvas.Image, Bitmap).GetPixel(65, 160)})
        Assert.Equal({Color.Red.ToArgb(), Color.Red.ToArgb(), Color.White.ToArgb()}, px.Select(Function(c) c.ToArgb()).ToArray())
        Assert.True(MainEnabled())
    End Sub

    <Fact>
    Public Sub LinkPasteDrawsTheCopiedTableColumnsOnTheAxis()
        Menu(p, "MenuToolAxis")
        p.Answer(Of frmAxis)(Sub(d) d.cmdOK.PerformClick())
        Drag(p, 40, 40, 300, 240)
        Dim axis = Active(p)
        MakeTable(New Rectangle(320, 40, 120, 80), "1" & vbTab & "2" & vbLf & "2" & vbTab & "4" & vbLf & "3" & vbTab & "6", Nothing,
                  Sub(s)
                      s.MenuSelectAll.PerformClick()
                      s.MenuCopy.PerformClick()
                  End Sub)
        Assert.True(MainEnabled())
        p.Run(Sub() p.Main.SetMfActive(axis, False))
        p.Answer(Of frmInput)(Sub(d)
                                  d.txtInput.Text = "t1"
                                  d.cmdOK.PerformClick()
                              End Sub)
        p.Answer(Of frmLinkedLine)(Sub(d) d.cmdOK.PerformClick())
        p.Run(Sub() p.Main.MenuData_Link.PerformClick())
        Dim ln = Figures(p).Single(Function(m) m.FigType = FigTypeConstants.FIG_LINE AndAlso Len(m.LinkSource()) > 0)
        Assert.Equal("T1|0|0|0|2", ln.XFuncStr)
        Assert.Equal("T1|1|0|1|2", ln.YFuncStr)
        Assert.Equal(3, ln.DataCount())
    End Sub

    <Fact>
    Public Sub MarkerButtonTurnsTheMarkersOffOnItsFirstPress()
        ' a line not selected: its start shows a yellow marker while the markers are on
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(120, 40))
        Menu(p, "MenuToolPointer")
        Click(p, 400, 400)
        Dim yellow = Function() p.Run(Function()
                                          Dim bm = CType(p.Main.picCanvas.Image, Bitmap)
                                          Return Enumerable.Range(0, 49).Select(Function(k) bm.GetPixel(17 + k Mod 7, 17 + k \ 7)).Any(Function(c) c.R > 200 AndAlso c.G > 200 AndAlso c.B < 100)
                                      End Function)
        Assert.True(yellow())
        p.Run(Sub() p.Main.btnStartEnd.PerformClick())
        Assert.False(yellow())
        p.Run(Sub() p.Main.btnStartEnd.PerformClick())
        Assert.True(yellow())
    End Sub

    <Fact>
    Public Sub DisplayFormatOfTheWorksheetShowsOnThePagesTable()
        MakeTable(New Rectangle(60, 60, 200, 100), "45000" & vbLf & "45000" & vbLf & "45000", Nothing,
                  Sub(s)
                      Dim own = Sub(row As Integer, f As String)
                                    s.XSheet1.SetRange(row, row, 0, 0)
                                    p.Answer(Of frmInput)(Sub(d)
                                                              d.txtInput.Text = f
                                                              d.cmbInput.Text = f
                                                              d.cmdOK.PerformClick()
                                                          End Sub)
                                    s.MenuDisps_Last.PerformClick()
                                End Sub
                      ' a date format of the user's own, with Japanese text in it, on a number
                      own(0, "yyyy年m月d日")
                      ' the menu's 0.0E+, and a number format of the user's own with a unit after it
                      s.XSheet1.SetRange(1, 1, 0, 0)
                      s.MenuDisps_5.PerformClick()
                      own(2, "0.0 mm")
                  End Sub)
        ' the table's text as drawn, its cells one after another, copied by the main menu's item; the
        ' page's table takes the format upper-cased, and MM after a number placeholder is plain text
        Menu(p, "MenuCopyTextCR")
        Assert.Equal("2023年3月15日" & "4.5E+4" & "45000.0 MM", p.Run(Function() Clipboard.GetText()).Trim())
        p.Run(Sub() Clipboard.Clear())
    End Sub

    <Fact>
    Public Sub ClosingTheColourPickerKeepsTheCellsColour()
        Dim kept As String = Nothing
        MakeTable(New Rectangle(60, 60, 200, 100), "1", Nothing,
                  Sub(s)
                      s.XSheet1.SetRange(0, 0, 0, 0)
                      ' a colour picked with the picker, then green from the menu
                      p.Answer(Of frmColor)(Sub(c) c.btnColor(2).PerformClick())
                      s.MenuColors_10.PerformClick()
                      s.MenuColors_3.PerformClick()
                      p.Answer(Of frmColor)(Sub(c) c.Close())
                      s.MenuColors_10.PerformClick()
                      kept = s.XSheet1.SelColor
                  End Sub)
        Assert.Equal("GREEN", kept)
    End Sub

    <Fact>
    Public Sub TableFormatMenuOfTheWorksheetChangesTheTablesRowHeight()
        MakeTable(New Rectangle(60, 60, 200, 100), "1" & vbTab & "2")
        p.Answer(Of frmSheet)(Sub(s)
                                  s.MenuFormat.PerformClick()
                                  s.MenuClose.PerformClick()
                              End Sub)
        p.Answer(Of frmTableFormat)(Sub(d)
                                        d.txtHeight.Text = "15"
                                        d.cmdOK.PerformClick()
                                    End Sub)
        p.Run(Sub() p.Main.MenuConvert.PerformClick())
        Assert.Equal("15", Split(Active(p).XFuncStr, "|")(1))
        Assert.True(MainEnabled())
    End Sub
End Class
