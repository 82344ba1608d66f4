Imports MetafileComposer

''' <summary>
''' Pages and the full-screen show: thumbnails turned on after pages were added, the
''' slide transition effects, and the show's build steps (with their animations), pointer,
''' panel fit and timer bar.
''' </summary>
<Collection("program")>
Public Class ShowTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    ' The show's own mouse handlers and its transition timer (frmDisplay is answered as a dialog).
    Private Shared Sub Fire(ByVal d As frmDisplay, ByVal name As String, Optional ByVal e As EventArgs = Nothing)
        GetType(frmDisplay).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, {d, If(e, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))})
    End Sub

    Private Shared Function Frame(ByVal d As frmDisplay) As Bitmap
        Dim bm As New Bitmap(d.ClientSize.Width, d.ClientSize.Height)
        d.DrawToBitmap(bm, New Rectangle(Point.Empty, d.ClientSize))
        Return bm
    End Function

    <Fact>
    Public Sub ThumbnailsTurnedOnAfterAddingPagesShowEveryPage()
        NewDocument(p)
        Menu(p, "MenuThumbnails_0")
        For i = 1 To 3
            Menu(p, "MenuNewPage")
        Next
        Menu(p, "MenuThumbnails_2")
        Dim t = CType(p.Field("bmpThumbnail"), Bitmap())
        Assert.Equal(4, t.Count(Function(b) b IsNot Nothing))
        Assert.Equal(2, CInt(p.Field("nShowThumbnail")))
        Menu(p, "MenuThumbnails_0")
    End Sub

    <Fact>
    Public Sub EachTransitionEffectDrawsItsOwnFrames()
        NewDocument(p)
        DrawLine(p, "MenuToolLine", New Point(0, 0), New Point(640, 480))
        Menu(p, "MenuNewPage")
        DrawLine(p, "MenuToolLine", New Point(0, 480), New Point(640, 0))
        Menu(p, "MenuToolPointer")
        Dim names() As String = {"SlideIn", "Push", "RightWipe", "LeftWipe", "HorzWipe", "VertWipe", "BoxWipe", "CircleWipe", "HorzSplit", "VertSplit", "VertStripe", "HorzStripe", "Cube", "FallDown", "BlackTurn", "WhiteTurn", "ZoomBlend", "ZoomBlur", "SlideBlend", "SlideBlur", "AlphaBlend"}
        Dim frames As New List(Of String)
        For Each n In names
            Menu(p, "MenuLastPage")
            Menu(p, "PMenuFlipEffect_" & n)
            Menu(p, "MenuTopPage")
            ' the first click moves to page 2; four ticks of the effect's timer are half of it
            p.Answer(Of frmDisplay)(Sub(d)
                                        Try
                                            Fire(d, "frmDisplay_MouseUp")
                                            For i = 1 To 4
                                                Fire(d, "timFade_Tick", EventArgs.Empty)
                                            Next
                                            Using bm = Frame(d), ms As New IO.MemoryStream
                                                bm.Save(ms, Imaging.ImageFormat.Bmp)
                                                frames.Add(Convert.ToBase64String(ms.ToArray()))
                                            End Using
                                        Finally
                                            d.Close()
                                        End Try
                                    End Sub)
            Menu(p, "MenuFullScreen")
        Next
        Assert.Equal(21, p.Run(Function() MfCollection(1).FlipMode))
        Assert.Equal(names.Length, frames.Distinct().Count())
    End Sub

    <Fact>
    Public Sub ShowStepsByClicksWithThePointerFitAndTimerChosen()
        NewDocument(p)
        Dim w0 = p.Run(Function() CanvasWidth), h0 = p.Run(Function() CanvasHeight)
        p.Answer(Of frmCanvas)(Sub(d)
                                   d.chkAutoCalc.Checked = False
                                   d.txtWidth.Text = "640"
                                   d.txtHeight.Text = "240"
                                   d.cmdOK.PerformClick()
                               End Sub)
        Menu(p, "MenuCanvasSize")
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(600, 200))
        Menu(p, "MenuToolPointer")
        Click(p, 310, 110)
        ' 表示までのキー押下回数 > 1回, 右ワイプ（→） over 4000 ms
        p.Answer(Of frmAnimation)(Sub(d)
                                      d.cmbAnim.SelectedIndex = 1
                                      d.txtTime.Text = "4000"
                                      d.cmdOK.PerformClick()
                                  End Sub)
        p.Run(Sub()
                  p.Main.MenuShowCount.ShowDropDown()
                  p.Main.MenuShowCount.DropDownItems(1).PerformClick()
                  p.Main.MenuShowCount.HideDropDown()
              End Sub)
        Assert.Equal(1, Figures(p)(0).ClickCount)
        ' a line shown from the start at the right end, where the page is wider than the screen
        DrawLine(p, "MenuToolLine", New Point(600, 20), New Point(600, 220))
        Menu(p, "MenuToolPointer")
        ' a one-minute timer bar at the bottom right on lime; the red pointer; fit to the screen
        p.Answer(Of frmTimeKeeper)(Sub(d)
                                       d.txtTime.Text = "1"
                                       d(3).Checked = True
                                       d.colBack.Color2 = &HFF00
                                       d.cmdOK.PerformClick()
                                   End Sub)
        p.Answer(Of frmMsgBox)(Sub(d) d.cmdNo.PerformClick())
        Menu(p, "MenuFullScreenTimer")
        Menu(p, "MenuFullScreenPointer_Laser")
        Menu(p, "MenuFitMode_PanelFit")
        Dim c0 As New List(Of Color), c1 As New List(Of Color), open1 As Boolean
        Dim ptLine, ptA, ptB As Point, right0 As Boolean
        p.Answer(Of frmDisplay)(Sub(d)
                                    Try
                                        Dim w = d.ClientSize.Width, h = d.ClientSize.Height
                                        ptLine = New Point(310 * w \ 640, 110 * h \ 240)
                                        ptA = New Point(165 * w \ 640, 65 * h \ 240)
                                        ptB = New Point(339 * w \ 640, 119 * h \ 240)
                                        Cursor.Position = d.PointToScreen(New Point(w \ 4, h \ 2))
                                        Using bm = Frame(d)
                                            c0.AddRange({bm.GetPixel(w \ 2, 2), bm.GetPixel(w \ 4, h \ 2), bm.GetPixel(w - 1, h - 1)})
                                            For y = -2 To 2
                                                c0.Add(bm.GetPixel(ptLine.X, ptLine.Y + y))
                                            Next
                                            right0 = Enumerable.Range(-3, 7).Any(Function(x) bm.GetPixel(600 * w \ 640 + x, h \ 2).GetBrightness() < 0.5)
                                        End Using
                                        ' the first step by its key, a frame half-way through the wipe
                                        Fire(d, "frmDisplay_KeyDown", New KeyEventArgs(Keys.Right))
                                        open1 = d.Visible
                                        Threading.Thread.Sleep(2000)
                                        Using bm = Frame(d)
                                            For Each pt In {ptA, ptB}
                                                For y = -2 To 2
                                                    c1.Add(bm.GetPixel(pt.X, pt.Y + y))
                                                Next
                                            Next
                                        End Using
                                        Fire(d, "frmDisplay_MouseUp")
                                    Finally
                                        If d.Visible Then d.Close()
                                    End Try
                                End Sub)
        Menu(p, "MenuFullScreen")
        Dim stillOpen = p.Run(Function() Application.OpenForms.OfType(Of frmDisplay)().Any(Function(f) f.Visible))
        Menu(p, "MenuFullScreenPointer_Mouse")
        Menu(p, "MenuFitMode_KeepRatio")
        p.Run(Sub() pubTimeKeeper = 0)
        NewDocument(p)
        p.CallPrivate("ReSizeCanvas", w0, h0, 0)
        ' the page fills the screen (no black band above it), the red pointer, the lime bar
        Assert.Equal(Color.White.ToArgb(), c0(0).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), c0(1).ToArgb())
        Assert.Equal(Color.Lime.ToArgb(), c0(2).ToArgb())
        ' the line shows only after the first step, half-way through the wipe its left part only,
        ' and the second click ends the show
        Assert.All(c0.Skip(3), Sub(c) Assert.Equal(Color.White.ToArgb(), c.ToArgb()))
        Assert.True(right0, "the page's right end is cut off")
        Assert.True(open1)
        Assert.Contains(c1.Take(5), Function(c) c.GetBrightness() < 0.5)
        Assert.All(c1.Skip(5), Sub(c) Assert.Equal(Color.White.ToArgb(), c.ToArgb()))
        Assert.False(stillOpen)
    End Sub

    ''' <summary>
    ''' Slides inserted from a page that is not printable: no picture is written, so the cleanup
    ''' finds no temporary file, and the cursor and the copying flag are still put back.
    ''' </summary>
    <Fact>
    Public Sub SlideInsertWithNoPrintablePagePutsTheWindowBack()
        NewDocument(p)
        Dim slides = New ComHosts.PowerPointApplication().ActivePresentation.Slides
        Dim n0 = slides.Count
        p.Run(Sub() MfCollection(0).Printable = False)
        Menu(p, "MenuSaveMetafile_PowerPoint")
        Dim after = p.Run(Function() p.Main.Cursor.Equals(Cursors.Default) & " " & pubCopying)
        p.Run(Sub() MfCollection(0).Printable = True)
        Assert.Equal("True False", after)
        Assert.Equal(n0, slides.Count)
    End Sub
End Class
