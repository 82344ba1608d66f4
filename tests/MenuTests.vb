Imports MetafileComposer

''' <summary>
''' The main window's menu items (edit, analysis, vertex, align, copy, save,
''' page list) and the object and page commands beside them, each run through its menu item.
''' </summary>
<Collection("program")>
Public Class MenuTests
    Implements IDisposable
    ''' <summary>
    ''' The shared program fixture; every read or change of the program's state in this class goes
    ''' through its Run, including each call of Add.
    ''' </summary>
    Private ReadOnly p As ProgramFixture

    ''' <summary>
    ''' Each test starts from a new document made by the New menu item, with bEditFlag set False
    ''' just before it runs.
    ''' </summary>
    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        p.Run(Sub()
                  p.Main.bEditFlag = False
                  p.Main.MenuNew.PerformClick()
              End Sub)
    End Sub

    ' The tests that follow in other classes start with an empty clipboard: Mono's and the one
    ' the Windows API stand-in keeps for the metafile formats.
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub()
                  Clipboard.Clear()
                  ' The Windows clipboard calls go in the order open, empty, close, since
                  ' EmptyClipboard needs the clipboard open.
                  modMain.OpenClipboard(0) : modMain.EmptyClipboard() : modMain.CloseClipboard()
              End Sub)
    End Sub

    ' A figure put on the current page as the program's own code adds one (AddMfItem).
    Private Function Add(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal text As String = "") As MfMake
        ' Every caller runs this inside p.Run; the figure gets its two data points and its points
        ' calculated before AddMfItem puts it on the current page.
        Dim m As New MfMake
        ' Len gives 0 for both an empty and a Nothing text, so the default makes a line and any
        ' text makes a captioned rectangle.
        If Len(text) > 0 Then
            m.FigType = FigTypeConstants.FIG_FUNDAMENTAL
            m.FundType = "rect"
            m.Caption = text
        Else
            m.FigType = FigTypeConstants.FIG_LINE
        End If
        m.AddData(x1, y1)
        m.AddData(x2, y2)
        m.CalcPoints(False)
        AddMfItem(m)
        Return m
    End Function

    ''' <summary>
    ''' Every menu item in this class is clicked after UserComesToTheMainWindow, and the click
    ''' itself runs through p.Run.
    ''' </summary>
    Private Sub Click(ByVal m As ToolStripItem)
        UserComesToTheMainWindow(p)
        p.Run(Sub() m.PerformClick())
    End Sub

    <Fact>
    Public Sub FindFindNextAndReplaceGoThroughTheTextBoxes()
        Dim a As MfMake = Nothing, b As MfMake = Nothing, c As MfMake = Nothing
        p.Run(Sub()
                  a = Add(10, 10, 100, 40, "apple")
                  b = Add(10, 60, 100, 90, "banana")
                  c = Add(10, 110, 100, 140, "Apple pie")
              End Sub)
        ' The answer is set up before the menu click that shows the dialog.
        p.Answer(Of frmFind)(Sub(f)
                                 f.txtFind.Text = "apple"
                                 f.cmdOK.PerformClick()
                             End Sub)
        Click(p.Main.MenuFind_Find)
        ' Find stops on "apple", then FindNext skips "banana" and stops on "Apple pie": the search
        ' ignores case, and so does Replace, which turns c into "pear pie".
        Assert.Same(a, p.Run(Function() MfActive))
        Click(p.Main.MenuFind_FindNext)
        Assert.Same(c, p.Run(Function() MfActive))
        p.Answer(Of frmFind)(Sub(f)
                                 f.txtFind.Text = "apple"
                                 f.txtReplace.Text = "pear"
                                 f.cmdOK.PerformClick()
                             End Sub)
        ' GMsgBox shown with no active form (Xvfb has no window manager) comes up disabled under
        ' Mono; it is enabled here so that its OK button can be clicked.
        p.Answer(Of frmMsgBox)(Sub(m)
                                   m.Enabled = True
                                   m.cmdOK.PerformClick()
                               End Sub)
        Click(p.Main.MenuFind_Replace)
        Assert.Equal({"pear", "banana", "pear pie"}, p.Run(Function() {a.Caption, b.Caption, c.Caption}))
    End Sub

    <Fact>
    Public Sub OneWayAnovaGivesTheTableOfTheTypedData()
        ' Groups 4 5 6 / 6 7 8 / 8 9 10: SS between 24 (df 2), within 6 (df 6), F 12, P 0.008.
        p.Run(Sub() Clipboard.SetText("A" & vbTab & "B" & vbTab & "C" & vbCrLf & "4" & vbTab & "6" & vbTab & "8" & vbCrLf & "5" & vbTab & "7" & vbTab & "9" & vbCrLf & "6" & vbTab & "8" & vbTab & "10" & vbCrLf))
        Dim shown As String = Nothing
        p.Answer(Of frmInfoText)(Sub(f)
                                     shown = f.TextBox1.Text
                                     f.Close()
                                 End Sub)
        Click(p.Main.MenuAnova1)
        ' The table is read back from the clipboard, and row 0 is its header.
        Dim rows = Split(p.Run(Function() Clipboard.GetText()), vbCrLf)
        ' After the label come SS, df, mean square, F and P: group means 5, 7, 9 about 7 give 3 *
        ' (4 + 0 + 4) = 24, and 24 / 2 = 12 is both the mean square and F, since the within mean
        ' square is 6 / 6 = 1.
        Assert.Equal("群間" & vbTab & "24" & vbTab & "2" & vbTab & "12" & vbTab & "12" & vbTab & "0.008", rows(1))
        Assert.StartsWith("群内(誤差)" & vbTab & "6" & vbTab & "6" & vbTab & "1", rows(2))
        Assert.Contains("群間", shown)
    End Sub

    <Fact>
    Public Sub PageListAndCopyFromSeveralPages()
        p.Run(Sub() p.Main.MenuPageListAdd.PerformClick())
        ' Add lists the current page as 1; Delete, and Clear after another Add, each leave the
        ' list empty.
        Assert.Equal("1", p.Run(Function() p.Main.sGetPageList))
        p.Run(Sub() p.Main.MenuPageListDelete.PerformClick())
        Assert.Equal("", p.Run(Function() p.Main.sGetPageList))
        p.Run(Sub()
                  p.Main.MenuPageListAdd.PerformClick()
                  p.Main.MenuPageListClear.PerformClick()
              End Sub)
        Assert.Equal("", p.Run(Function() p.Main.sGetPageList))
        ' the same line on pages 1 and 2 (the active one), copied from both and pasted on page 3,
        ' without a question, though page 2 was copied as a page before
        p.Run(Sub() Add(10, 10, 50, 20))
        Click(p.Main.MenuNewPage)
        p.Run(Sub() p.Main.SetMfActive(Add(10, 10, 50, 20), False))
        Click(p.Main.MenuCopyPage)
        p.Answer(Of frmMultiCopy)(Sub(d) d.cmdOK.PerformClick())
        Click(p.Main.MenuMultiCopy)
        Click(p.Main.MenuNewPage)
        p.Run(Sub() Clipboard.SetText("older text"))
        Click(p.Main.MenuPaste)
        ' MfPage counts from 0, so the third page is 2; the text put on the clipboard after the
        ' copy does not keep Paste from bringing both copied lines.
        Assert.Equal({2, 2}, p.Run(Function() {MfPage, MfCollection(MfPage).Cast(Of MfMake)().Count(Function(m) m.FigType = FigTypeConstants.FIG_LINE)}))
    End Sub

    ' Two selected lines, the second one active.
    Private Function TwoSelected() As MfMake()
        ' Made in a single Run, so both figures are selected and b is active before any menu item
        ' runs.
        Return p.Run(Function()
                         Dim a = Add(10, 10, 50, 20)
                         Dim b = Add(100, 60, 200, 100)
                         a.Selected = True
                         b.Selected = True
                         p.Main.SetMfActive(b, False)
                         Return {a, b}
                     End Function)
    End Function

    <Fact>
    Public Sub AlignItemsMoveTheSelectedFigures()
        Dim m = TwoSelected()
        Dim edges = Function() p.Run(Function() String.Join(" ", m.Select(Function(x) x.MinX & "," & x.MaxX & "," & x.MinY & "," & x.MaxY)))
        ' Each item moves a figure without changing its size: left to the smallest MinX (10),
        ' right to the largest MaxX (110), and the centres to 60 across and 30 down.
        Click(p.Main.MenuAlignLeft)
        Assert.Equal("10,50,10,20 10,110,60,100", edges())
        Click(p.Main.MenuAlignRight)
        Assert.Equal("70,110,10,20 10,110,60,100", edges())
        Click(p.Main.MenuAlignHorzCenter)
        Assert.Equal("40,80,10,20 10,110,60,100", edges())
        Click(p.Main.MenuAlignTop)
        Assert.Equal("40,80,10,20 10,110,10,50", edges())
        Click(p.Main.MenuAlignBottom)
        Assert.Equal("40,80,40,50 10,110,10,50", edges())
        Click(p.Main.MenuAlignVertCenter)
        Assert.Equal("40,80,25,35 10,110,10,50", edges())
    End Sub

    <Fact>
    Public Sub GroupUngroupZOrderAndFlip()
        Dim m = TwoSelected()
        ' Top-level figures of the current page in drawing order, so index 0 is the back one.
        Dim page = Function() p.Run(Function() MfCollection(MfPage).Cast(Of MfMake)().Where(Function(x) x.NoParent).ToList())
        Click(p.Main.MenuGroup_Group)
        Assert.Equal(FigTypeConstants.FIG_GROUP, page().Single().FigType)
        Click(p.Main.MenuGroup_Separate)
        Assert.Equal(2, page().Count)
        p.Run(Sub()
                  ' Only the second line stays selected and active, so the order and flip items
                  ' act on it alone.
                  ClearSelection()
                  m(1).Selected = True
                  p.Main.SetMfActive(m(1), False)
              End Sub)
        Click(p.Main.MenuOrder_BackMost)
        Assert.Same(m(1), page()(0))
        Click(p.Main.MenuOrder_FrontMost)
        Assert.Same(m(1), page()(1))
        Click(p.Main.MenuFlip_LeftRight)
        ' Its box, x 100 to 200, is mirrored in place: the start goes from x 100 to 200 and the
        ' end from 200 to 100, while y stays.
        Assert.Equal("200,60 100,100", p.Run(Function() m(1).StartX & "," & m(1).StartY & " " & m(1).TermX & "," & m(1).TermY))
    End Sub

    <Fact>
    Public Sub PagesAreAddedMovedAndDeleted()
        Dim n0 = p.Run(Function() MfPageMax)
        Click(p.Main.MenuNewPage)
        Assert.Equal(n0 + 1, p.Run(Function() MfPageMax))
        Dim pg = p.Run(Function() MfCollection(MfPage))
        ' The current page moves to index 0 and MfPage follows it there.
        Click(p.Main.MenuMovePage_Top)
        Assert.True(p.Run(Function() MfPage = 0 AndAlso MfCollection(0) Is pg))
        ' Deleting the page brings the count back to n0, and index 0 then holds another page.
        Click(p.Main.MenuDeletePage)
        Assert.Equal(n0, p.Run(Function() MfPageMax))
        Assert.False(p.Run(Function() MfCollection(0) Is pg))
    End Sub

End Class
