Imports MetafileComposer

''' <summary>
''' Pictures: a PNG on a shape (shown, rotated by the bitmap operations, cropped) and a picture
''' loaded as the page background.
''' </summary>
<Collection("program")>
Public Class PictureTests
    Private ReadOnly p As ProgramFixture
    Private ReadOnly png As String = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-pictests.png")

    ''' <summary>A new document and a 40 x 40 PNG in quarters: red, blue over green, yellow.</summary>
    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        NewDocument(p)
        Using bm As New Bitmap(40, 40)
            Using g = Graphics.FromImage(bm)
                g.Clear(Color.Yellow)
                g.FillRectangle(Brushes.Red, 0, 0, 20, 20)
                g.FillRectangle(Brushes.Blue, 20, 0, 20, 20)
                g.FillRectangle(Brushes.Lime, 0, 20, 20, 20)
            End Using
            bm.Save(png, Imaging.ImageFormat.Png)
        End Using
    End Sub

    Private Function Canvas(ByVal x As Integer, ByVal y As Integer) As Integer
        Return p.Run(Function() CType(p.Main.picCanvas.Image, Bitmap).GetPixel(x, y).ToArgb())
    End Function

    Private Sub Choose(ByVal index As Integer)
        p.Answer(Of frmChoose)(Sub(d) CType(d.Controls("cmd" & index), Button).PerformClick())
    End Sub

    <Fact>
    Public Sub ShapePictureShowsAndRotates()
        Assert.True(CBool(p.CallPrivate("DropOnCanvas", png, 300.0F, 200.0F)))
        Assert.Equal({Color.Red.ToArgb(), Color.Blue.ToArgb()}, {Canvas(325, 225), Canvas(375, 225)})
        ' the shape's dialog, picture menu: bitmap operations, free rotation by 90 degrees
        Choose(2)
        p.Answer(Of frmInput)(Sub(d)
                                  d.txtInput.Text = "90"
                                  d.cmdOK.PerformClick()
                              End Sub)
        p.Answer(Of frmFund)(Sub(d)
                                 d.MenuBitmapConvert.PerformClick()
                                 d.cmdOK.PerformClick()
                             End Sub)
        Menu(p, "MenuConvert")
        Assert.Equal({Color.Lime.ToArgb(), Color.Red.ToArgb(), Color.Blue.ToArgb()}, {Canvas(325, 225), Canvas(375, 225), Canvas(375, 275)})
    End Sub

    <Fact>
    Public Sub CutBitmapKeepsTheDraggedPart()
        Assert.True(CBool(p.CallPrivate("DropOnCanvas", png, 300.0F, 200.0F)))
        Choose(0)
        Menu(p, "MenuCutBitmap")
        ' drag over the blue quarter, then delete the source
        Choose(0)
        Drag(p, 350, 200, 400, 250)
        Dim f = Figures(p)
        Assert.Equal(1, f.Count)
        Dim pic = p.Run(Function() CType(CType(MfPicCollection(f(0).PictureName), MfPicture).Picture, Bitmap).Clone())
        Assert.Equal({20, 20}, {pic.Width, pic.Height})
        Assert.Equal(Color.Blue.ToArgb(), pic.GetPixel(10, 10).ToArgb())
        Assert.Equal({Color.Blue.ToArgb(), Color.White.ToArgb()}, {Canvas(375, 225), Canvas(325, 225)})
    End Sub

    <Fact>
    Public Sub BackgroundPictureShowsBehindFigures()
        DrawShape(p, "rect", "", New Rectangle(10, 10, 100, 100))
        AnswerFile(p, p.Main.OpenFileDialog1, png, 3)
        p.Answer(Of frmBitmap)(Sub(d) d.Close())
        Menu(p, "MenuBkgPicture_Load")
        Assert.Equal(Color.Blue.ToArgb(), Canvas(30, 5))
        Assert.True(Color.FromArgb(Canvas(30, 10)).GetBrightness() < 0.3, "the rectangle's edge over the picture")
    End Sub

    ''' <summary>A half see-through picture with red as its transparent colour leaves its red quarter out.</summary>
    <Fact>
    Public Sub SeeThroughPictureLeavesItsTransparentColourOut()
        Assert.True(CBool(p.CallPrivate("DropOnCanvas", png, 300.0F, 200.0F)))
        Dim m = Figures(p).Single()
        p.Run(Sub()
                  m.UseTrpColor = True
                  m.TrpColor = ColorTranslator.ToOle(Color.Red)
                  m.AlphaInverse = 128
                  p.Main.Redraw()
              End Sub)
        Assert.Equal(Color.White.ToArgb(), Canvas(325, 225))
        Assert.NotEqual(Color.White.ToArgb(), Canvas(375, 225))
    End Sub

    ''' <summary>
    ''' The same picture at 300.4,200.4 on pages 1 and 2, and at 400,300 on page 2: the picture
    ''' window of the first finds the second at the same place with Next, and then, while the
    ''' editor still shows page 1, the right-bottom picture of page 2.
    ''' </summary>
    <Fact>
    Public Sub PictureWindowFindsThePictureAtTheSamePlaceOnTheNextPage()
        Dim kept = GetAllSettings("メタファイル コンポーザ", "PicShow")
        Dim pics As New List(Of MfMake)
        For pg = 0 To 1
            If pg = 1 Then Menu(p, "MenuNewPage") : Choose(0)
            Assert.True(CBool(p.CallPrivate("DropOnCanvas", png, 300.0F, 200.0F)))
            pics.Add(Figures(p).Single())
            p.Run(Sub() pics(pg).OffsetData(0.4F, 0.4F))
        Next
        Choose(0)
        Assert.True(CBool(p.CallPrivate("DropOnCanvas", png, 400.0F, 300.0F)))
        Menu(p, "MenuTopPage")
        p.Run(Sub() p.Main.SetMfActive(pics(0), False))
        p.CallPrivate("DoGroupPicture", pics(0).PictureName)
        Dim w As frmPicShow = Nothing
        For i = 1 To 50
            w = p.Run(Function() Application.OpenForms.OfType(Of frmPicShow)().FirstOrDefault(Function(f) f.Visible))
            If w IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim told = 0
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each m In Application.OpenForms.OfType(Of frmMsgBox)().Where(Function(f) f.Visible).ToList()
                                    told += 1
                                    m.cmdOK.PerformClick()
                                Next
                            End Sub
        p.Run(Sub() tm.Start())
        p.Run(Sub() w.MenuNext.PerformClick())
        Dim page = w.Page
        p.Run(Sub() w.MenuShowRightDown.PerformClick())
        p.Run(Sub()
                  tm.Dispose()
                  w.Close()
              End Sub)
        ' the window's place, saved as it closes, put back
        DeleteSetting("メタファイル コンポーザ", "PicShow")
        For i = 0 To If(kept Is Nothing, -1, kept.GetUpperBound(0))
            SaveSetting("メタファイル コンポーザ", "PicShow", kept(i, 0), kept(i, 1))
        Next
        Assert.Equal(0, told)
        Assert.Equal(1, page)
        Assert.Equal(400, w.RangeMinX)
    End Sub

    ''' <summary>A metafile picture saved under an .emf name is written to that file, with no message.</summary>
    <Fact>
    Public Sub MetafilePictureSavedAsEmfIsWrittenUnderItsName()
        Dim dst = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-pictests.emf")
        IO.File.Delete(dst)
        Dim told = 0
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each m In Application.OpenForms.OfType(Of frmMsgBox)().Where(Function(f) f.Visible).ToList()
                                    told += 1
                                    m.cmdOK.PerformClick()
                                Next
                            End Sub
        p.Run(Sub() tm.Start())
        Dim saved = p.Run(Function()
                              ' an enhanced metafile made in memory, as the metafile export makes it
                              Dim cMf As New MFDraw With {.Enhanced = True}
                              cMf.StartEnhDraw(0, 0, 0, 120, 40)
                              Using mf = cMf.EndDraw()
                                  Return StdPictureCreator.SavePicture(mf, dst)
                              End Using
                          End Function)
        p.Run(Sub() tm.Dispose())
        Assert.Equal(0, told)
        Assert.Equal(1, saved)
        ' the " EMF" signature of the header record
        Assert.Equal(&H464D4520, BitConverter.ToInt32(IO.File.ReadAllBytes(dst), 40))
    End Sub
End Class
