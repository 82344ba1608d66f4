Imports MetafileComposer

''' <summary>Pages: moving between them, their background and name, printable and master pages.</summary>
<Collection("program")>
Public Class PageJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture

    ''' <summary>A new document of three pages, the last one shown.</summary>
    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        p.Run(Sub() p.Main.Enabled = True)
        NewDocument(p)
        Menu(p, "MenuNewPage")
        Menu(p, "MenuNewPage")
    End Sub

    ' The background dialog's page list is the program's page list: it is emptied again.
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub() p.Main.sGetPageList = "")
    End Sub

    Private Function Page() As Integer
        Return p.Run(Function() MfPage)
    End Function

    ' The next message box is answered with one of its buttons (enabled first: see MenuTests).
    Private Sub Reply(ByVal button As Func(Of frmMsgBox, Button), Optional ByVal after As Action = Nothing)
        p.Answer(Of frmMsgBox)(Sub(m)
                                   m.Enabled = True
                                   If after IsNot Nothing Then after()
                                   button(m).PerformClick()
                               End Sub)
    End Sub

    <Fact>
    Public Sub PagesAreReachedFromTheMenuToolbarAndList()
        Assert.Equal(2, Page())
        Dim seen As New List(Of Integer)
        For Each item In {"MenuTopPage", "MenuPrevPage", "MenuNextPage", "btnPageLast", "MenuNextPage", "btnPagePrev", "btnPageTop", "btnPageNext", "MenuLastPage"}
            p.Run(Sub() CType(p.Field(item), ToolStripItem).PerformClick())
            seen.Add(Page())
        Next
        Assert.Equal({0, 0, 1, 2, 2, 1, 0, 1, 2}, seen)
        ' the page list under the status bar's page panel
        p.Run(Sub() p.Main.pnlPage.PerformClick())
        Assert.Equal({"1ページ", "2ページ", "3ページ"}, p.Run(Function() p.Main.lbPage.Items.Cast(Of String)().ToArray()))
        p.Run(Sub() p.Main.lbPage.SelectedIndex = 1)
        p.CallPrivate("lbPage_Click", p.Main.lbPage, EventArgs.Empty)
        Assert.Equal(1, Page())
        Assert.False(p.Run(Function() p.Main.lbPage.Visible))
    End Sub

    <Fact>
    Public Sub BackgroundOfListedPagesAndPageName()
        ' an empty page list is refused and the dialog stays; then page 1 gets red with an
        ' up-down gradation (option 2) of the second type: 2 + 10 * 1 = 12
        Dim refused As Boolean
        p.Answer(Of frmGradation)(Sub(d)
                                      d.optPageList.Checked = True
                                      d.txtPageList.Text = ""
                                      Reply(Function(b) b.cmdOK, Sub() refused = True)
                                      d.cmdOK.PerformClick()
                                      refused = refused And d.Visible
                                      d.txtPageList.Text = "1"
                                      d.colGrad1.Color = &HFF
                                      d.chkUseGradation.Checked = True
                                      d.optGrad_1.Checked = True
                                      d.cmbType.SelectedIndex = 1
                                      d.cmdOK.PerformClick()
                                  End Sub)
        Menu(p, "MenuPageBkgColor")
        Assert.True(refused)
        Assert.Equal({&HFF, 12, 0}, p.Run(Function() {MfCollection(0).BackColor, MfCollection(0).Gradation, MfCollection(2).Gradation}))
        ' a name that page 3 has is asked about on page 1 (case does not count): "No" gives another
        AnswerInput(p, "Fig1")
        Menu(p, "MenuPageName")
        Menu(p, "MenuTopPage")
        AnswerInput(p, "fig1")
        Reply(Function(b) b.cmdNo, Sub() AnswerInput(p, "Fig2"))
        Menu(p, "MenuPageName")
        Assert.Equal("Fig2,,Fig1", p.Run(Function() MfCollection(0).PageName & "," & MfCollection(1).PageName & "," & MfCollection(2).PageName))
    End Sub

    <Fact>
    Public Sub PrintableAndMasterPages()
        Dim flags = Function() p.Run(Function() String.Join(" ", Enumerable.Range(0, 3).Select(Function(i) If(MfCollection(i).Printable, "P", "-") & If(MfCollection(i).Master, "M", "-"))))
        ' making a page unprintable is confirmed, making it printable is not
        Reply(Function(b) b.cmdOK)
        Menu(p, "MenuThisPagePrintable")
        Assert.Equal("P- P- --", flags())
        p.Run(Sub() p.Main.pnlPrint.PerformClick())
        Assert.Equal("P- P- P-", flags())
        Reply(Function(b) b.cmdOK)
        Menu(p, "PMenuPrintable")
        Menu(p, "MenuTopPage")
        Reply(Function(b) b.cmdOK)
        Menu(p, "PMenuPrintable")
        Assert.Equal("-- P- --", flags())
        Reply(Function(b) b.cmdOK)
        Menu(p, "MenuAllPagePrintable")
        Assert.Equal("P- P- P-", flags())
        ' page 2 made the master page, reached from page 1 and cleared from the status bar
        Menu(p, "MenuNextPage")
        Reply(Function(b) b.cmdOK)
        Menu(p, "MenuThisPageMaster")
        Assert.Equal("P- PM P-", flags())
        Menu(p, "MenuTopPage")
        Menu(p, "MenuGotoMaster")
        Assert.Equal(1, Page())
        p.Run(Sub() p.Main.pnlMaster.PerformClick())
        Assert.Equal("P- P- P-", flags())
        Dim shown As Boolean
        Reply(Function(b) b.cmdOK, Sub() shown = True)
        Menu(p, "MenuGotoMaster")
        Assert.True(shown)
    End Sub

    <Fact>
    Public Sub PagesAddedWithThumbnailsHiddenAreReversed()
        ' a new document with thumbnails shown, then hidden before two pages are added
        Dim shown = CInt(p.Field("nShowThumbnail"))
        Menu(p, "MenuThumbnails_1")
        NewDocument(p)
        Menu(p, "MenuThumbnails_0")
        Menu(p, "MenuNewPage")
        Menu(p, "MenuNewPage")
        Dim pages = p.Run(Function() {MfCollection(0), MfCollection(1), MfCollection(2)})
        Menu(p, "MenuMultiPageEdit")
        p.Run(Sub()
                  Dim d = Application.OpenForms.OfType(Of frmMultiPageEdit)().First()
                  d.txtPages.Text = "1-3"
                  d.MenuReverse.PerformClick()
              End Sub)
        Dim order = p.Run(Function() Enumerable.Range(0, 3).Select(Function(i) Array.IndexOf(pages, MfCollection(i))).ToArray())
        Menu(p, "MenuThumbnails_" & shown)
        Assert.Equal({2, 1, 0}, order)
    End Sub

    <Fact>
    Public Sub PageListDeletesTheLastPageTwice()
        ' in the page list (ページ > 別窓で一覧表示) the last page is selected and Delete pressed
        ' twice: pages 3 and 2 go, and OK to the change leaves page 1
        Dim failed As Exception = Nothing
        p.Answer(Of frmInput)(Sub(d) d.cmdOK.PerformClick())
        p.Answer(Of frmPageView)(Sub(d)
                                     Dim key = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                     Try
                                         For Each k In {Keys.Right, Keys.Right, Keys.Delete, Keys.Delete}
                                             key.Invoke(d, {New KeyEventArgs(k)})
                                         Next
                                     Catch ex As Exception
                                         failed = ex.GetBaseException()
                                     End Try
                                     d.Close()
                                 End Sub)
        Reply(Function(b) b.cmdOK)
        Menu(p, "MenuPageView")
        Dim sw = Stopwatch.StartNew()
        Do While p.Run(Function() MfPageMax) = 2 AndAlso sw.ElapsedMilliseconds < 10000
            Threading.Thread.Sleep(100)
        Loop
        Assert.Null(failed)
        Assert.Equal({0, 0}, p.Run(Function() {MfPageMax, MfPage}))
    End Sub
End Class
