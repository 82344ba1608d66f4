Imports MetafileComposer

''' <summary>Vertex tools on a selected line, and the per-page and EPS exports.</summary>
<Collection("program")>
Public Class VertexTests
    Private ReadOnly p As ProgramFixture
    ''' <summary>
    ''' Each test class instance gets its own copy of this temp folder path, and all files the
    ''' exports write land in it.
    ''' </summary>
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-vertextests")

    ''' <summary>
    ''' The folder is deleted and made again here, so the file list checked in
    ''' PagesExportsWriteOneFilePerPage holds only that test's exports.
    ''' </summary>
    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        IO.Directory.CreateDirectory(dir)
    End Sub

    <Fact>
    Public Sub VertexAddThenDelete()
        NewDocument(p)
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(120, 20))
        Menu(p, "MenuToolPointer")
        Click(p, 70, 20)
        Menu(p, "MenuTool_VertexAdd")
        Click(p, 70, 20)
        ' The line from (20,20) to (120,20) gets a vertex at the click, so its first three values
        ' are expected to be 20, 70 and 120, with the clicked 70 between the two ends.
        Assert.Equal({20.0F, 70.0F, 120.0F}, p.Run(Function() {MfActive(0), MfActive(1), MfActive(2)}))
        Menu(p, "MenuTool_VertexDelete")
        ' The flag is cleared just before the click, so the check after the click shows that the
        ' vertex deletion itself set it.
        p.Run(Sub() p.Main.bEditFlag = False)
        Click(p, 70, 20)
        Assert.Equal(2, p.Run(Function() MfActive.DataCount))
        Assert.True(p.Main.bEditFlag)
    End Sub

    <Fact>
    Public Sub VertexBindThenSeparate()
        NewDocument(p)
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(60, 20), New Point(100, 20))
        DrawLine(p, "MenuToolLine", New Point(107, 20), New Point(180, 60))
        Menu(p, "MenuToolPointer")
        Click(p, 40, 20)
        Dim f = Figures(p)
        Menu(p, "MenuTool_VertexBind")
        ' The click at (103,20) lies between the first line's end (100,20) and the second line's
        ' start (107,20). Binding there links the two lines and moves the second line's start onto
        ' (100,20).
        Click(p, 103, 20)
        Assert.True(p.Run(Function() f(0).MfNext Is f(1) AndAlso f(1).StartX = 100 AndAlso f(1).StartY = 20))
        ' separate at the join, then split the first line at its middle vertex after confirmation
        Menu(p, "MenuTool_VertexSeparate")
        Click(p, 100, 20)
        Assert.True(p.Run(Function() f(0).MfNext Is Nothing AndAlso f(1).MfPrev Is Nothing))
        ' Clicking at (40,20) selects the first line again. Separating at its middle vertex
        ' (60,20) then asks for confirmation. It is expected to leave three figures of two points
        ' each.
        Click(p, 40, 20)
        Menu(p, "MenuTool_VertexSeparate")
        p.Answer(Of frmMsgBox)(Sub(d) d.cmdOK.PerformClick())
        Click(p, 60, 20)
        Assert.Equal("1 1 1", Kinds(p))
        Assert.Equal({2, 2}, p.Run(Function() {f(0).DataCount, Figures(p)(1).DataCount}))
    End Sub

    <Fact>
    Public Sub VertexBindAtAClosedHead()
        ' three lines bound into a closed chain; binding its joint again and cancelling keeps the links
        NewDocument(p)
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(100, 20))
        DrawLine(p, "MenuToolLine", New Point(106, 20), New Point(60, 80))
        DrawLine(p, "MenuToolLine", New Point(60, 86), New Point(26, 24))
        Menu(p, "MenuToolPointer")
        Click(p, 40, 20)
        Dim f = Figures(p)
        ' Each click lies between one line's end and the next line's start: (100,20)/(106,20),
        ' (60,80)/(60,86) and (26,24)/(20,20). The third bind closes the chain back to its head.
        For Each pt In {New Point(103, 20), New Point(60, 83), New Point(23, 22)}
            Menu(p, "MenuTool_VertexBind")
            Click(p, pt.X, pt.Y)
        Next
        Assert.True(p.Run(Function() f(0).Closed AndAlso f(2).MfNext Is Nothing))
        Menu(p, "MenuTool_VertexBind")
        p.Answer(Of frmMsgBox)(Sub(d)
                                   d.Enabled = True
                                   d.cmdCancel.PerformClick()
                               End Sub)
        Click(p, 26, 24)
        Assert.True(p.Run(Function() f(0).MfPrev Is Nothing AndAlso f(0).MfNext Is f(1) AndAlso f(1).MfNext Is f(2) AndAlso f(2).MfNext Is Nothing AndAlso Not f(1).Closed))
        ' a closed single line whose start another line ends at is joined after that line
        NewDocument(p)
        ' The last point (206,104) lies close to the start (200,100). Binding at (203,102) joins
        ' them and sets the edit flag.
        DrawLine(p, "MenuToolLine", New Point(200, 100), New Point(300, 100), New Point(300, 200), New Point(206, 104))
        Menu(p, "MenuToolPointer")
        Click(p, 250, 100)
        Menu(p, "MenuTool_VertexBind")
        p.Run(Sub() p.Main.bEditFlag = False)
        Click(p, 203, 102)
        Assert.True(p.Main.bEditFlag)
        DrawLine(p, "MenuToolLine", New Point(150, 150), New Point(199, 99))
        Menu(p, "MenuToolPointer")
        Click(p, 250, 100)
        Menu(p, "MenuTool_VertexBind")
        p.Answer(Of frmMsgBox)(Sub(d)
                                   d.Enabled = True
                                   d.cmdOK.PerformClick()
                               End Sub)
        p.Run(Sub() p.Main.bEditFlag = False)
        ' The new line ends at (199,99), beside the closed line's start. After the confirmation,
        ' binding there is expected to leave one figure holding 5 points.
        Click(p, 200, 100)
        Dim g = Figures(p)
        Assert.Equal(5, p.Run(Function() g.Single().DataCount))
        Assert.True(p.Main.bEditFlag)
    End Sub

    ''' <summary>A two-page document: a line on page 1, a rectangle on page 2.</summary>
    Private Sub TwoPages()
        NewDocument(p)
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(120, 40))
        Menu(p, "MenuNewPage")
        DrawShape(p, "rect", "", New Rectangle(150, 20, 80, 50))
        Menu(p, "MenuToolPointer")
        ' With two pages, MfPageMax is expected to be 1.
        Assert.Equal(1, p.Run(Function() MfPageMax))
    End Sub

    <Fact>
    Public Sub PagesExportsWriteOneFilePerPage()
        TwoPages()
        p.Run(Sub() pubOutEMF = True)
        p.Answer(Of frmSelPage)(Sub(d)
                                    d.optPage_1.Checked = True
                                    d.cmdOK.PerformClick()
                                End Sub)
        ' The single name "mf.emf" becomes one file per page, mf-001.emf and mf-002.emf, as the
        ' listing below checks. The bitmap base "bm" likewise gives bm-001.png and bm-002.png.
        AnswerFile(p, p.Main.SaveFileDialog1, IO.Path.Combine(dir, "mf.emf"))
        Menu(p, "MenuSaveMetafile_Pages")
        p.Answer(Of frmSelPage)(Sub(d)
                                    d.optPage_1.Checked = True
                                    d.cmdOK.PerformClick()
                                End Sub)
        p.Answer(Of frmOutSize)(Sub(d) d.cmdOK.PerformClick())
        AnswerFile(p, p.Main.SaveFileDialog1, IO.Path.Combine(dir, "bm"), 2)
        Menu(p, "MenuSaveBitmap_Pages")
        Dim files = IO.Directory.GetFiles(dir).Select(Function(x) IO.Path.GetFileName(x)).OrderBy(Function(x) x)
        Assert.Equal({"bm-001.png", "bm-002.png", "mf-001.emf", "mf-002.emf"}, files)
        ' page 2's bitmap shows the rectangle's left edge, page 1's does not
        For Each pg In {New With {.File = "bm-001.png", .Dark = False}, New With {.File = "bm-002.png", .Dark = True}}
            Using bm As New Bitmap(IO.Path.Combine(dir, pg.File))
                ' Page points are scaled by the bitmap's width over 640. For example, a 1280-wide
                ' bitmap gives s = 2, so the point checked is (300, 90). At x = 150 this point
                ' sits on the rectangle's left edge, which runs from y 20 to 70; page 1's line
                ' ends at x 120 and never reaches it.
                Dim s = bm.Width / 640.0
                Assert.Equal(pg.Dark, bm.GetPixel(CInt(150 * s), CInt(45 * s)).GetBrightness() < 0.5)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub EpsOfCanvasHoldsTheFigures()
        DrawFive(p)
        DrawShape(p, "string", "<Times>Roman", New Rectangle(250, 100, 100, 40))
        Menu(p, "MenuToolPointer")
        ' the font set names the font that the Times text is drawn with (put back afterwards)
        Dim setTimes = Sub(name As String)
                           p.Answer(Of frmFontSet)(Sub(d)
                                                       d.txtTimesRoman.Text = name
                                                       d.cmdOK.PerformClick()
                                                   End Sub)
                           Menu(p, "MenuSaveEPS_FontSet")
                       End Sub
        ' The Times font name is swapped only for this export. It is set back to "Times-Roman"
        ' right after the save, at the call further down.
        setTimes("NimbusRoman-Regular")
        p.Answer(Of frmMsgBox)(Sub(d) d.cmdOK.PerformClick())
        p.Answer(Of frmOutSize)(Sub(d) d.cmdOK.PerformClick())
        Dim eps = IO.Path.Combine(dir, "c.eps")
        AnswerFile(p, p.Main.SaveFileDialog1, eps)
        Menu(p, "MenuSaveEPS_Canvas")
        setTimes("Times-Roman")
        Dim ps = IO.File.ReadAllText(eps)
        Assert.StartsWith("%!PS-Adobe-3.0 EPSF-3.0", ps)
        ' the line from (20,20) to (120,40), at the output scale with y upwards, and the text
        Dim box = System.Text.RegularExpressions.Regex.Match(ps, "%%BoundingBox: 0 0 (\d+) (\d+)")
        ' f is the bounding box width over 640. For example, a width of 1280 gives f = 2, so the
        ' height must be 960.
        Dim f = CInt(box.Groups(1).Value) \ 640
        Assert.Equal(480 * f, CInt(box.Groups(2).Value))
        ' The y values are flipped as 480 - y, so 20 becomes 460 and 40 becomes 440. With f = 2
        ' the expected text is "40 920 moveto" and "240 880 lineto". Carriage returns are stripped
        ' so that only LF line ends are compared.
        Assert.Contains($"newpath{vbLf}{20 * f} {460 * f} moveto{vbLf}{120 * f} {440 * f} lineto", ps.Replace(vbCr, ""))
        Assert.Contains("(Hello) show", ps)
        Assert.Contains("/Times-MfComp /NimbusRoman-Regular MfCompReencode", ps)
        ' [^/]* lets no other font name come between the findfont and the show of "Roman".
        Assert.Matches("/Times-MfComp findfont[^/]*\(Roman\) show", ps)
    End Sub
End Class
