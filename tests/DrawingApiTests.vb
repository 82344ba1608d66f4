Imports MetafileComposer

''' <summary>
''' Jobs that lean on the Windows API's drawing side: the font-size list, importing an
''' EMF/WMF as figures, Copy as bitmap and pasting a background picture from the clipboard.
''' </summary>
<Collection("program")>
Public Class DrawingApiTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-drawingapitests")

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        IO.Directory.CreateDirectory(dir)
        NewDocument(p)
    End Sub

    ' The tests that follow start with an empty clipboard, as after MenuTests.
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub()
                  Clipboard.Clear()
                  modMain.OpenClipboard(0) : modMain.EmptyClipboard() : modMain.CloseClipboard()
              End Sub)
    End Sub

    ''' <summary>Answers the next open-file dialog that a handler makes for itself (no field holds it).</summary>
    Private Sub AnswerOwnFile(ByVal path As String)
        Dim fl = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        p.Run(Sub()
                  Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
                  AddHandler tm.Tick,
                      Sub(s, e)
                          Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso TypeOf x.GetType().GetField("owner", fl)?.GetValue(x) Is FileDialog)
                          If f Is Nothing Then Exit Sub
                          tm.Stop()
                          tm.Dispose()
                          Dim dlg = f.GetType().GetField("owner", fl).GetValue(f)
                          CType(GetType(FileDialog).GetField("fileNameComboBox", fl).GetValue(dlg), ComboBox).Text = path
                          CType(GetType(FileDialog).GetField("openSaveButton", fl).GetValue(dlg), Button).PerformClick()
                      End Sub
                  tm.Start()
              End Sub)
    End Sub

    ''' <summary>Closes the next of these forms that shows.</summary>
    Private Sub CloseNextOf(ParamArray types() As Type)
        p.Run(Sub()
                  Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
                  AddHandler tm.Tick,
                      Sub(s, e)
                          Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso types.Contains(x.GetType()))
                          If f Is Nothing Then Exit Sub
                          tm.Stop()
                          tm.Dispose()
                          f.Close()
                      End Sub
                  tm.Start()
              End Sub)
    End Sub

    ''' <summary>Calls a Windows API function that the program declares privately in type t.</summary>
    Private Shared Function Api(ByVal t As Type, ByVal name As String, ParamArray args() As Object) As Integer
        Return CInt(t.GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static, Nothing, args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(Nothing, args))
    End Function

    <Fact>
    Public Sub FontSizeListHasTheSizes()
        p.Run(Sub() p.Main.btnFontSize.PerformClick())
        Dim items = p.Run(Function() p.Main.lbFontSize.Items.Cast(Of Object)().Select(Function(x) CStr(x)).ToList())
        p.Run(Sub() p.Main.lbFontSize.Hide())
        ' at 96 dpi one pixel of height is 0.75 point: 1, 1.5, 2, 3, ... 72, then the typed size
        Assert.Equal({"1", "1.5", "2", "3"}, items.Take(4))
        Assert.Subset(New HashSet(Of String)(items), New HashSet(Of String)({"9", "10.5", "12", "72"}))
        Assert.Equal(">72 ...", items.Last())
    End Sub

    <Fact>
    Public Sub ImportedMetafilesGiveFigures()
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(120, 40))
        Menu(p, "MenuToolPointer")
        For Each ext In {".emf", ".wmf"}
            Dim file = IO.Path.Combine(dir, "line" & ext)
            p.Run(Sub() pubOutEMF = ext = ".emf")
            AnswerFile(p, p.Main.SaveFileDialog1, file)
            Menu(p, "MenuSaveMetafile_Canvas")
        Next
        p.Run(Sub() pubOutEMF = True)
        NewDocument(p)
        AnswerOwnFile(IO.Path.Combine(dir, "line.emf"))
        Menu(p, "MenuLoadMetafile")
        Dim f = Figures(p)
        Assert.Equal("6", Kinds(p))
        Dim line = f.Single(Function(m) m.FigType = FigTypeConstants.FIG_LINE)
        Assert.Equal("20,20 120,40", p.Run(Function() line.StartX & "," & line.StartY & " " & line.TermX & "," & line.TermY))
        ' the WMF's placeable header gives the canvas's size, as the EMF's frame: its line comes back in place too
        AnswerOwnFile(IO.Path.Combine(dir, "line.wmf"))
        Menu(p, "MenuLoadMetafile")
        Assert.Equal("6 6", Kinds(p))
        Assert.Equal({"20,20 120,40", "20,20 120,40"}, p.Run(Function() Figures(p).Where(Function(m) m.FigType = FigTypeConstants.FIG_LINE).Select(Function(m) m.StartX & "," & m.StartY & " " & m.TermX & "," & m.TermY).ToArray()))
    End Sub

    <Fact>
    Public Sub CopyAsBitmapGivesTheDrawing()
        DrawShape(p, "rect", "", New Rectangle(100, 100, 200, 100))
        Menu(p, "MenuToolPointer")
        Menu(p, "MenuCopyBitmap_Canvas")
        Using bm = CType(p.Run(Function() MetafileComposer.My.MyProject.Computer.Clipboard.GetImage()), Bitmap)
            Assert.Equal(New Size(640, 480), bm.Size)
            Assert.True(bm.GetPixel(100, 150).GetBrightness() < 0.3, "the rectangle's edge")
            Assert.Equal({Color.White.ToArgb(), Color.White.ToArgb()}, {bm.GetPixel(50, 150).ToArgb(), bm.GetPixel(200, 150).ToArgb()})
        End Using
    End Sub

    <Fact>
    Public Sub PastedBackgroundPictureShows()
        ' a 40 x 40 picture in quarters (red, blue over green, yellow) put on the clipboard
        p.Run(Sub()
                  Dim bm As New Bitmap(40, 40)
                  Using g = Graphics.FromImage(bm)
                      g.Clear(Color.Yellow)
                      g.FillRectangle(Brushes.Red, 0, 0, 20, 20)
                      g.FillRectangle(Brushes.Blue, 20, 0, 20, 20)
                      g.FillRectangle(Brushes.Lime, 0, 20, 20, 20)
                  End Using
                  Clipboard.SetImage(bm)
              End Sub)
        ' the position dialog follows a good paste, a message a failed one
        CloseNextOf(GetType(frmBitmap), GetType(frmMsgBox))
        Menu(p, "MenuBkgPicture_Paste")
        Dim px = p.Run(Function() {5, 30}.Select(Function(x) CType(p.Main.picCanvas.Image, Bitmap).GetPixel(x, 5).ToArgb()).ToArray())
        Menu(p, "MenuBkgPicture_Clear")
        Assert.Equal({Color.Red.ToArgb(), Color.Blue.ToArgb()}, px)
    End Sub

    ''' <summary>
    ''' The canvas's EMF with its drawing put inside ten nested SaveDC records (EMR_SAVEDC: type 33,
    ''' size 8, after the header; the header's size and record count grow with them): its line
    ''' still comes back.
    ''' </summary>
    <Fact>
    Public Sub MetafileInsideTenSavedDCsGivesItsFigures()
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(120, 40))
        Menu(p, "MenuToolPointer")
        Dim file = IO.Path.Combine(dir, "saved.emf")
        AnswerFile(p, p.Main.SaveFileDialog1, file)
        Menu(p, "MenuSaveMetafile_Canvas")
        Dim emf = IO.File.ReadAllBytes(file)
        Dim head = BitConverter.ToInt32(emf, 4)
        Dim saves = Enumerable.Repeat(BitConverter.GetBytes(33).Concat(BitConverter.GetBytes(8)), 10).SelectMany(Function(r) r)
        emf = emf.Take(head).Concat(saves).Concat(emf.Skip(head)).ToArray()
        BitConverter.GetBytes(emf.Length).CopyTo(emf, 48)
        BitConverter.GetBytes(BitConverter.ToInt32(emf, 52) + 10).CopyTo(emf, 52)
        IO.File.WriteAllBytes(file, emf)
        NewDocument(p)
        AnswerOwnFile(file)
        Menu(p, "MenuLoadMetafile")
        Assert.Equal({"20,20 120,40"}, p.Run(Function() Figures(p).Where(Function(m) m.FigType = FigTypeConstants.FIG_LINE).Select(Function(m) m.StartX & "," & m.StartY & " " & m.TermX & "," & m.TermY).ToArray()))
    End Sub

    ''' <summary>
    ''' DXF drawings read with the File menu's DXF import, each on a new page: a hidden DIMENSION
    ''' (group 60) does not end the import, and a LEADER keeps its line, with the block of its
    ''' dimension style copied to its point. The extent 10..110 on the 640 x 480 page less 20 gives
    ''' the scale 4.6, so (20,20) comes to 46,414.
    ''' </summary>
    <Fact>
    Public Sub ImportedDxfKeepsItsDimensionsAndLeaders()
        Dim head = "0|SECTION|2|HEADER|9|$EXTMIN|10|10|20|10|9|$EXTMAX|10|110|20|110|0|ENDSEC|0|SECTION|2|"
        Dim lines = Function(body As String)
                        Dim file = IO.Path.Combine(dir, "drawing.dxf")
                        IO.File.WriteAllText(file, (head & body & "|0|ENDSEC|0|EOF|").Replace("|", vbLf))
                        NewDocument(p)
                        AnswerOwnFile(file)
                        p.Answer(Of frmDXF)(Sub(d) d.cmdOK.PerformClick())
                        Menu(p, "MenuLoadDXF")
                        Return p.Run(Function() Figures(p).Where(Function(m) m.FigType = FigTypeConstants.FIG_LINE).Select(Function(m) String.Join(" ", Enumerable.Range(0, m.DataCount).Select(Function(i) Math.Round(m.DataX(i)) & "," & Math.Round(m.DataY(i))))).OrderBy(Function(t) t).ToArray())
                    End Function
        ' the dimension's line from 15/25 to 10/20, and the LINE after it
        Assert.Equal({"230,138 46,138", "46,414 230,368"}, lines("ENTITIES|0|DIMENSION|8|0|60|1|70|3|10|20|20|80|15|60|25|80|0|LINE|8|0|10|20|20|20|11|60|21|30"))
        ' the leader from (50,50) to (90,90), and the block's line of 5 from its base put at the leader's point
        Assert.Equal({"184,276 368,92", "368,92 391,92"}, lines("TABLES|0|DIMSTYLE|2|ARR|341|1F|0|ENDSEC|0|SECTION|2|BLOCKS|0|BLOCK|8|0|2|ARROW|5|1F|10|0|20|0|0|LINE|8|0|10|0|20|0|11|5|21|0|0|ENDBLK|0|ENDSEC|0|SECTION|2|ENTITIES|0|LEADER|8|0|3|ARR|10|50|20|50|10|90|20|90"))
        ' a square of four LINEs imported twice gives the same lines the second time
        Dim square = "ENTITIES|0|LINE|8|0|10|20|20|20|11|60|21|20|0|LINE|8|0|10|60|20|20|11|60|21|60|0|LINE|8|0|10|60|20|60|11|20|21|60|0|LINE|8|0|10|20|20|60|11|20|21|20"
        Assert.Equal(lines(square), lines(square))
    End Sub

    ''' <summary>
    ''' More DXF imports. A drawing whose header has no extents keeps its origin at the scale 1:
    ''' the LINE from (20,20) to (60,30) comes to 20,440 and 60,430 on the 640 x 480 page less 20.
    ''' TEXT heights keep their fractions at the scale 4.6 of the extent 10..110: 2.5 gives 11.5
    ''' pixels, 0.4 gives 1.84, no height takes $TEXTSIZE 2.5, and the style of fixed height 5
    ''' gives 23.
    ''' </summary>
    <Fact>
    Public Sub ImportedDxfKeepsItsOriginAndTextHeights()
        Dim import = Sub(dxf As String)
                         Dim file = IO.Path.Combine(dir, "drawing.dxf")
                         IO.File.WriteAllText(file, dxf.Replace("|", vbLf))
                         NewDocument(p)
                         AnswerOwnFile(file)
                         p.Answer(Of frmDXF)(Sub(d) d.cmdOK.PerformClick())
                         Menu(p, "MenuLoadDXF")
                     End Sub
        import("0|SECTION|2|ENTITIES|0|LINE|8|0|10|20|20|20|11|60|21|30|0|ENDSEC|0|EOF|")
        Assert.Equal({"20,440 60,430"}, p.Run(Function() Figures(p).Where(Function(m) m.FigType = FigTypeConstants.FIG_LINE).Select(Function(m) Math.Round(m.StartX) & "," & Math.Round(m.StartY) & " " & Math.Round(m.TermX) & "," & Math.Round(m.TermY)).ToArray()))
        import("0|SECTION|2|HEADER|9|$EXTMIN|10|10|20|10|9|$EXTMAX|10|110|20|110|9|$TEXTSIZE|40|2.5|0|ENDSEC|" &
               "0|SECTION|2|TABLES|0|TABLE|2|STYLE|0|STYLE|2|BIG|70|0|40|5|41|1|0|ENDTAB|0|ENDSEC|0|SECTION|2|ENTITIES|" &
               "0|TEXT|8|0|10|20|20|20|40|2.5|1|A|0|TEXT|8|0|10|20|20|40|40|0.4|1|B|0|TEXT|8|0|10|20|20|60|1|C|" &
               "0|TEXT|8|0|10|20|20|80|40|5|1|D|7|BIG|0|ENDSEC|0|EOF|")
        Assert.Equal({1.84, 11.5, 11.5, 23}, p.Run(Function() Figures(p).Where(Function(m) m.FigType = FigTypeConstants.FIG_FUNDAMENTAL).Select(Function(m) Math.Round(m.FontSize / Pixel2PointY(1), 2)).OrderBy(Function(h) h).ToArray()))
    End Sub

    ''' <summary>
    ''' DXFSaveFile writes its file (c:\dxf\testdxf.dxf, under the current folder here) with one
    ''' group code or value a line and closes it with 0 and EOF.
    ''' </summary>
    <Fact>
    Public Sub SavedDxfHasOneCodeOrValueALine()
        Dim made = Not IO.Directory.Exists("c:")
        IO.Directory.CreateDirectory("c:/dxf")
        Try
            p.Run(Sub() modDXF.DXFSaveFile())
            Dim t = IO.File.ReadAllLines("c:/dxf/testdxf.dxf").Select(Function(l) l.Trim()).ToArray()
            Assert.Equal({"0", "SECTION", "2", "HEADER", "9", "$EXTMIN"}, t.Take(6))
            Assert.Equal({"0", "ENDSEC", "0", "EOF"}, t.Skip(t.Length - 4))
        Finally
            IO.Directory.Delete("c:/dxf", True)
            If made Then IO.Directory.Delete("c:")
        End Try
    End Sub

    ''' <summary>
    ''' A WMF that sets its viewport origin to (50, 20) and draws a 10 x 10 rectangle at (0, 0),
    ''' replayed 1:1 into x 100 to 200 of a bitmap: the record's origin takes the destination's
    ''' place, so the rectangle's left edge is at x 50, not moved by both to x 150.
    ''' </summary>
    <Fact>
    Public Sub ScaledReplayTakesTheMetafilesViewportOrigin()
        Dim dark = p.Run(Function()
                             Dim dc = Api(GetType(MFDraw), "CreateMetaFile", 0)
                             Api(GetType(MfPicture), "SetViewportOrgEx", dc, 50, 20, 0)
                             Api(GetType(MFDraw), "Rectangle", dc, 0, 0, 10, 10)
                             Dim hmf = Api(GetType(MFDraw), "CloseMetaFile", dc)
                             Using bm As New Bitmap(200, 100), g = Graphics.FromImage(bm)
                                 g.Clear(Color.White)
                                 Dim hdc = g.GetHdc()
                                 modScaleRec.PlayMetaFileScaled(hdc.ToInt32(), hmf, 100, 0, 100, 100, 0, 0, 100, 100)
                                 g.ReleaseHdc(hdc)
                                 Api(GetType(MFDraw), "DeleteMetaFile", hmf)
                                 Return {50, 150}.Select(Function(x) bm.GetPixel(x, 25).GetBrightness() < 0.5).ToArray()
                             End Using
                         End Function)
        Assert.Equal({True, False}, dark)
    End Sub

    ''' <summary>
    ''' Dotted lines from x 40 to 60 at y 10 and from y 40 to 60 at x 80: the dashes begin at
    ''' the start point, not at 0.
    ''' </summary>
    <Fact>
    Public Sub DottedLinesStartAtTheirStartPoint()
        Dim dark = p.Run(Function()
                             Using bm As New Bitmap(100, 100), g = Graphics.FromImage(bm)
                                 g.Clear(Color.White)
                                 Dim hdc = g.GetHdc()
                                 DottedLineH(40, 10, 60, hdc.ToInt32())
                                 DottedLineV(80, 40, 60, hdc.ToInt32())
                                 g.ReleaseHdc(hdc)
                                 Dim any = Function(from As Integer, count As Integer, pt As Func(Of Integer, Point)) Enumerable.Range(from, count).Any(Function(i) bm.GetPixel(pt(i).X, pt(i).Y).GetBrightness() < 0.5)
                                 Return {any(0, 30, Function(x) New Point(x, 10)), any(40, 22, Function(x) New Point(x, 10)),
                                         any(0, 30, Function(y) New Point(80, y)), any(40, 22, Function(y) New Point(80, y))}
                             End Using
                         End Function)
        Assert.Equal({False, True, False, True}, dark)
    End Sub
End Class
