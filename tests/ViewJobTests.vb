Imports MetafileComposer

''' <summary>
''' The view settings: zoom, grid and snap, guide lines, the full-screen show started
''' and ended from its menu item, and canvas trimming, each run through its menu items.
''' </summary>
<Collection("program")>
Public Class ViewJobTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        NewDocument(p)
    End Sub

    Private Function Ends(ByVal m As MfMake) As String
        Return p.Run(Function() m.StartX & "," & m.StartY & " " & m.TermX & "," & m.TermY)
    End Function

    <Fact>
    Public Sub ZoomScalesTheCanvasAndTheMouse()
        Dim w = p.Run(Function() CanvasWidth), h = p.Run(Function() CanvasHeight)
        Menu(p, "PopupMenuZoom_200")
        Assert.Equal(New Size(2 * w, 2 * h), p.Run(Function() p.Main.picCanvas.Size))
        ' at 200 % the mouse at (100, 60) and (300, 160) draws from (50, 30) to (150, 80)
        DrawLine(p, "MenuToolLine", New Point(100, 60), New Point(300, 160))
        Assert.Equal("50,30 150,80", Ends(Figures(p).Single()))
        ' the whole page: the smaller of the two ratios of the panel (less 4 pixels) to the page
        Menu(p, "PopupMenuZoom_All")
        Dim c = p.Run(Function() p.Main.picHome.ClientSize)
        Assert.Equal(CSng(Math.Min((c.Width - 4) / w, (c.Height - 4) / h)), p.Run(Function() ZoomCanvas))
        Menu(p, "PopupMenuZoom_100")
        Assert.Equal(New Size(w, h), p.Run(Function() p.Main.picCanvas.Size))
    End Sub

    <Fact>
    Public Sub GridUnitColourLinesAndSnap()
        Dim saved = {"nGridSize", "nGridColor", "nGridShow"}.Select(Function(n) p.Field(n)).ToArray()
        Try
            AnswerInput(p, "20")
            Menu(p, "PopupMenuGrid_UserUnit")
            AnswerInput(p, "90")
            Menu(p, "PopupMenuGrid_UserColor")
            Menu(p, "PopupMenuGrid_Line")
            ' grid lines every 20 pixels in grey 90, white between them
            Dim px = Function(x As Integer) p.Run(Function() CType(p.Main.picCanvas.Image, Bitmap).GetPixel(x, 5).ToArgb())
            Assert.Equal({Color.FromArgb(90, 90, 90).ToArgb(), Color.White.ToArgb()}, {px(40), px(30)})
            ' snapped to the nearest grid point: (33, 47) -> (40, 40), (118, 62) -> (120, 60)
            Menu(p, "MenuGridAlign")
            DrawLine(p, "MenuToolLine", New Point(33, 47), New Point(118, 62))
            Menu(p, "MenuGridAlign")
            DrawLine(p, "MenuToolLine", New Point(33, 47), New Point(118, 62))
            Assert.Equal({"40,40 120,60", "33,47 118,62"}, Figures(p).Select(Function(m) Ends(m)).ToArray())
        Finally
            p.Run(Sub()
                      For i = 0 To 2
                          GetType(frmMain).GetField({"nGridSize", "nGridColor", "nGridShow"}(i), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(p.Main, saved(i))
                      Next
                  End Sub)
            p.CallPrivate("CheckGrid")
            p.Run(Sub() p.Main.Redraw(False))
        End Try
    End Sub

    <Fact>
    Public Sub GuideToIntersectionTypedPositionAndActiveCorner()
        Dim saved = p.Run(Function() New Object() {pubGuideShow, pubGuideX, pubGuideY})
        Dim guide = Function() p.Run(Function() pubGuideX & "," & pubGuideY)
        Try
            ' the diagonals of the square (100, 100)-(300, 300) cross at (200, 200)
            DrawLine(p, "MenuToolLine", New Point(100, 100), New Point(300, 300))
            DrawLine(p, "MenuToolLine", New Point(100, 300), New Point(300, 100))
            Menu(p, "MenuSelectAll")
            Menu(p, "PopupMenuGuide_Intersect")
            Assert.Equal("200,200", guide())
            AnswerInput(p, "50, 70")
            Menu(p, "PopupMenuGuide_Position")
            Assert.Equal("50,70", guide())
            AnswerInput(p, ",90")
            Menu(p, "PopupMenuGuide_Position")
            Assert.Equal("50,90", guide())
            ' the lower right corner of the active (second) line
            Menu(p, "PopupMenuGuideActive_LR")
            Assert.Equal("300,300", guide())
            Assert.True(p.Run(Function() pubGuideShow))
        Finally
            p.Run(Sub()
                      pubGuideShow = CBool(saved(0)) : pubGuideX = CSng(saved(1)) : pubGuideY = CSng(saved(2))
                  End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub FullScreenShowStartsFromItsItemAndEscEndsIt()
        Dim w = p.Run(Function() CanvasWidth), h = p.Run(Function() CanvasHeight)
        DrawLine(p, "MenuToolLine", New Point(0, 0), New Point(w, h))
        ' a page that is not printed is not shown: the message, and no show
        p.Run(Sub() MfCollection(MfPage).Printable = False)
        Dim told As Boolean
        Answer(Of frmMsgBox)(p, Sub(m)
                                    told = True
                                    m.cmdOK.PerformClick()
                                End Sub)
        Menu(p, "MenuFullScreen")
        Assert.True(told)
        Assert.Equal(0, Stuck)
        p.Run(Sub() MfCollection(MfPage).Printable = True)
        ' the show covers the screen with the page; Esc closes it and the menu item returns
        Dim bounds As Rectangle, dark As Boolean, open As Boolean
        p.Answer(Of frmDisplay)(Sub(d)
                                    Try
                                        bounds = d.Bounds
                                        Using bm As New Bitmap(d.ClientSize.Width, d.ClientSize.Height)
                                            d.DrawToBitmap(bm, New Rectangle(Point.Empty, d.ClientSize))
                                            dark = Enumerable.Range(-2, 5).Any(Function(i) bm.GetPixel(d.ClientSize.Width \ 2 + i, d.ClientSize.Height \ 2).GetBrightness() < 0.5)
                                        End Using
                                        GetType(frmDisplay).GetMethod("frmDisplay_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, {d, New KeyEventArgs(Keys.Escape)})
                                        open = d.Visible
                                    Finally
                                        If d.Visible Then d.Close()
                                    End Try
                                End Sub)
        Menu(p, "MenuFullScreen")
        Assert.Equal(p.Run(Function() Screen.PrimaryScreen.Bounds), bounds)
        Assert.True(dark, "the line through the middle of the page")
        Assert.False(open)
        Assert.False(p.Run(Function() Application.OpenForms.OfType(Of frmDisplay)().Any(Function(f) f.Visible)))
    End Sub

    ' ReSizeCanvas asks whether to scale the figures to the new size; a trimming answers No.
    Private Sub KeepFigures()
        Answer(Of frmMsgBox)(p, Sub(m) m.cmdNo.PerformClick())
    End Sub

    <Fact>
    Public Sub CanvasTrimmedAtTheGuideWithMarginsUndoneAndByMouse()
        Dim w0 = p.Run(Function() CanvasWidth), h0 = p.Run(Function() CanvasHeight)
        Dim saved = p.Run(Function() New Object() {pubGuideShow, pubGuideX, pubGuideY})
        Dim state = Function() p.Run(Function() CanvasWidth & "x" & CanvasHeight & " " & Ends(Figures(p).Single()))
        Try
            DrawLine(p, "MenuToolLine", New Point(100, 100), New Point(200, 150))
            AnswerInput(p, "50,40")
            Menu(p, "PopupMenuGuide_Position")
            ' left and above the guide cut off: everything moves by (-50, -40)
            KeepFigures()
            Menu(p, "MenuCanvasTrim2")
            Assert.Equal((w0 - 50) & "x" & (h0 - 40) & " 50,60 150,110", state())
            ' margins of 10 (left, right) and 20 (top, bottom)
            AnswerInput(p, "10,20")
            KeepFigures()
            Menu(p, "MenuCanvasTrim8")
            Assert.Equal((w0 - 30) & "x" & h0 & " 60,80 160,130", state())
            ' undo the last trimming, from the opened menu as a user does
            KeepFigures()
            p.Run(Sub()
                      p.Main.MenuCanvasTrim.ShowDropDown()
                      p.Main.MenuCanvasTrim9.PerformClick()
                      p.Main.MenuCanvasTrim.HideDropDown()
                  End Sub)
            Assert.Equal((w0 - 50) & "x" & (h0 - 40) & " 50,60 150,110", state())
            ' a range dragged with the mouse
            Menu(p, "MenuCanvasTrim1")
            KeepFigures()
            Drag(p, 20, 30, 220, 130)
            Assert.Equal("200x100 30,30 130,80", state())
            Assert.Equal(0, Stuck)
        Finally
            NewDocument(p)
            p.CallPrivate("ReSizeCanvas", w0, h0, 0)
            p.Run(Sub()
                      pubGuideShow = CBool(saved(0)) : pubGuideX = CSng(saved(1)) : pubGuideY = CSng(saved(2))
                  End Sub)
        End Try
    End Sub
End Class
