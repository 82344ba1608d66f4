Imports MetafileComposer

''' <summary>
''' Vertices, colours and text and the order, group and move commands on
''' figures drawn with the tools.
''' </summary>
<Collection("program")>
Public Class ObjectTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly template As Object()
    Private ReadOnly guideShown As Boolean

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        ' A modal dialog answered by an earlier test can leave the main window disabled under Mono,
        ' and its toolbar then takes no click; the user's main window takes input here.
        p.Run(Sub() p.Main.Enabled = True)
        guideShown = p.Run(Function() pubGuideShow)
        template = p.Run(Function() New Object() {p.Main.MfTemplate.LineStyle, p.Main.MfTemplate.LineColor, p.Main.MfTemplate.FillStyle, p.Main.MfTemplate.FillColor, p.Main.MfTemplate.TextColor})
    End Sub

    ' The colour buttons also set the style of new figures, and the guide and vertex-drag mode
    ' stay as left: they are put back for the tests that follow.
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub()
                  With p.Main.MfTemplate
                      .LineStyle = template(0) : .LineColor = template(1)
                      .FillStyle = template(2) : .FillColor = template(3) : .TextColor = template(4)
                  End With
                  p.Main.MenuVertexMove_Free.PerformClick()
                  pubGuideShow = guideShown
                  Clipboard.Clear()
              End Sub)
    End Sub

    Private Sub MouseB(ByVal kind As String, ByVal x As Integer, ByVal y As Integer, ByVal b As MouseButtons)
        p.CallPrivate("picCanvas_Mouse" & kind, p.Main.picCanvas, New MouseEventArgs(b, If(b = MouseButtons.None, 0, 1), x, y, 0))
    End Sub

    ' The mouse over a vertex of the active figure, from off it, readies the vertex drag. The
    ' pointer itself goes there too, as a user's does: Mono sends the canvas a move to where it
    ' is (as when the main window comes to the front with the point menu open), which picks the
    ' vertex under it.
    Private Sub Hover(ByVal x As Integer, ByVal y As Integer)
        p.Run(Sub() Cursor.Position = p.Main.picCanvas.PointToScreen(New Point(x, y)))
        MouseB("Move", 400, 400, MouseButtons.None)
        MouseB("Move", x, y, MouseButtons.None)
    End Sub

    ' A colour button of the toolbar, then a swatch of its palette once the palette has shown.
    Private Sub Swatch(ByVal which As ToolStripItem, ByVal c As Color)
        p.Run(Sub()
                  which.PerformClick()
                  Application.DoEvents()
                  p.Main.picColor.Controls.OfType(Of Button)().First(Function(b) b.Name.StartsWith("btnColor_") AndAlso b.BackColor.ToArgb() = c.ToArgb()).PerformClick()
              End Sub)
    End Sub

    Private Function Canvas() As Bitmap
        Return p.Run(Function() New Bitmap(p.Main.picCanvas.Image))
    End Function

    Private Function Pts(ByVal m As MfMake) As Single()
        Return p.Run(Function() {m(0), m.DataY(0), m(1), m.DataY(1)})
    End Function

    ''' <summary>A line from (120,40) to (20,20), selected.</summary>
    Private Function Line() As MfMake
        NewDocument(p)
        DrawLine(p, "MenuToolLine", New Point(120, 40), New Point(20, 20))
        Menu(p, "MenuToolPointer")
        Click(p, 70, 30)
        Return Active(p)
    End Function

    <Fact>
    Public Sub FirstVertexDragsFreelyAndVertically()
        Dim m = Line()
        Menu(p, "MenuVertexMove_Vertical")
        Hover(120, 40)
        Drag(p, 120, 40, 160, 90)
        Assert.Equal({120.0F, 90.0F, 20.0F, 20.0F}, Pts(m))
        Menu(p, "MenuVertexMove_Free")
        Hover(120, 90)
        Drag(p, 120, 90, 160, 60)
        Assert.Equal({160.0F, 60.0F, 20.0F, 20.0F}, Pts(m))
    End Sub

    <Fact>
    Public Sub FirstVertexRightClickMenuMovesIt()
        Dim m = Line()
        Hover(120, 40)
        MouseB("Down", 120, 40, MouseButtons.Right)
        MouseB("Up", 120, 40, MouseButtons.Right)
        Menu(p, "PMenuPointYToNext")
        Assert.Equal({120.0F, 20.0F, 20.0F, 20.0F}, Pts(m))
    End Sub

    <Fact>
    Public Sub RgbCopiedIsPastedWhole()
        Dim b0 = p.Main.btnColorUser_0, b1 = p.Main.btnColorUser_1
        Dim keep = {b0.BackColor, b1.BackColor}
        p.Run(Sub() Clipboard.SetText("12" & vbTab & "34" & vbTab & "56"))
        p.CallPrivate("btnColorUser_MouseDown", b0, New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
        Menu(p, "MenuRGBPaste")
        Assert.Equal(Color.FromArgb(12, 34, 56).ToArgb(), b0.BackColor.ToArgb())
        ' copied from the button and pasted on the next one
        p.CallPrivate("btnColorUser_MouseDown", b0, New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
        Menu(p, "MenuRGBCopy")
        p.CallPrivate("btnColorUser_MouseDown", b1, New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
        Menu(p, "MenuRGBPaste")
        Assert.Equal(Color.FromArgb(12, 34, 56).ToArgb(), b1.BackColor.ToArgb())
        p.Run(Sub()
                  b0.BackColor = keep(0) : b1.BackColor = keep(1)
                  p.Main.SaveCustColors()
              End Sub)
    End Sub

    <Fact>
    Public Sub PickerSwatchTakesTheActiveFiguresColour()
        NewDocument(p)
        DrawShape(p, "rect", "", New Rectangle(20, 20, 80, 60))
        Menu(p, "MenuToolPointer")
        Click(p, 20, 50)
        p.Run(Sub()
                  Active(p).LineColor = &H1EC80A
                  Active(p).FillColor = &H123456
              End Sub)
        ' the picker of the fill colour: its first user swatch, right-clicked, takes the figure's
        ' own colour, that of its line
        Dim took As Integer
        p.Answer(Of frmColor)(Sub(c)
                                  Dim keep = c.btnColorUser_0.BackColor
                                  GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c.btnColorUser_0, {New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0)})
                                  c.MenuRGBFromAO.PerformClick()
                                  took = ColorTranslator.ToOle(c.btnColorUser_0.BackColor)
                                  c.btnColorUser_0.BackColor = keep
                                  c.Close()
                              End Sub)
        Menu(p, "PMenuFillColor")
        p.Run(Sub() p.Main.SaveCustColors())
        Assert.Equal(&H1EC80A, took)
        ' the main window's own user swatch does the same
        Dim b0 = p.Main.btnColorUser_0, keep0 = b0.BackColor
        p.Run(Sub() GetType(frmMain).GetField("LastUsedColor", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(p.Main, &H10203))
        p.CallPrivate("btnColorUser_MouseDown", b0, New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
        Menu(p, "MenuRGBFromAO")
        took = ColorTranslator.ToOle(b0.BackColor)
        p.Run(Sub()
                  b0.BackColor = keep0
                  p.Main.SaveCustColors()
              End Sub)
        Assert.Equal(&H1EC80A, took)
    End Sub

    <Fact>
    Public Sub ColourToneFormulaIsCheckedThenApplied()
        NewDocument(p)
        DrawShape(p, "rect", "", New Rectangle(20, 20, 80, 60))
        Dim m = Figures(p)(0)
        Dim shown As Boolean
        p.Answer(Of frmColorTone)(Sub(d)
                                      d.txtRed.Text = "1-R+"
                                      Answer(Of frmMsgBox)(p, Sub(b)
                                                                  shown = True
                                                                  b.cmdOK.PerformClick()
                                                              End Sub)
                                      d.cmdOK.PerformClick()
                                  End Sub)
        Menu(p, "MenuConvertColors")
        Assert.True(shown)
        Assert.Equal({0, &HFFFFFF}, p.Run(Function() {m.LineColor, m.FillColor}))
        p.Answer(Of frmColorTone)(Sub(d)
                                      d.txtRed.Text = "1-R"
                                      d.cmdOK.PerformClick()
                                  End Sub)
        Menu(p, "MenuConvertColors")
        ' the red of black, 0, becomes 1; that of white, 1, becomes 0
        Assert.Equal({&HFF, &HFFFF00}, p.Run(Function() {m.LineColor, m.FillColor}))
    End Sub

    <Fact>
    Public Sub TextColourDrawsTheText()
        NewDocument(p)
        DrawShape(p, "string", "Hello", New Rectangle(20, 20, 100, 40))
        Menu(p, "MenuToolPointer")
        Click(p, 70, 40)
        Swatch(p.Main.btnTextColor, Color.Red)
        Assert.Equal(&HFF, Active(p).TextColor)
        Click(p, 400, 400)
        Dim bm = Canvas()
        Dim px = From x In Enumerable.Range(30, 80) From y In Enumerable.Range(30, 20) Select bm.GetPixel(x, y)
        Assert.True(px.Count(Function(c) c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80) > 20)
        Assert.Equal(0, px.Count(Function(c) c.GetBrightness() < 0.3))
    End Sub

    <Fact>
    Public Sub ReverseOrderOfThreeFigures()
        NewDocument(p)
        DrawShape(p, "rect", "", New Rectangle(20, 20, 60, 40))
        DrawShape(p, "ellipse", "", New Rectangle(100, 20, 60, 40))
        DrawShape(p, "rect", "", New Rectangle(180, 20, 60, 40))
        Menu(p, "MenuToolPointer")
        Drag(p, 10, 10, 300, 100)
        Menu(p, "MenuOrder_Reverse")
        Assert.Equal({180.0F, 100.0F, 20.0F}, Figures(p).Select(Function(m) m.MinX).ToArray())
    End Sub

    <Fact>
    Public Sub FillWithoutOutlineAndCompositeRegionDraw()
        NewDocument(p)
        DrawShape(p, "rect", "", New Rectangle(20, 20, 80, 60))
        DrawShape(p, "rect", "", New Rectangle(60, 50, 80, 60))
        Menu(p, "MenuToolPointer")
        Click(p, 20, 40)
        Swatch(p.Main.btnFillColor, Color.Red)
        p.Run(Sub()
                  p.Main.btnLineColor.PerformClick()
                  Application.DoEvents()
                  p.Main.btnTransparentColor.PerformClick()
              End Sub)
        Click(p, 400, 400)
        Assert.Equal(Color.Red.ToArgb(), Canvas().GetPixel(40, 30).ToArgb())
        ' inside the second, unfilled rectangle only: the page, also inside the group's composite
        ' region, whose frame is a black line round both rectangles
        Assert.Equal(Color.White.ToArgb(), Canvas().GetPixel(120, 100).ToArgb())
        Drag(p, 10, 10, 200, 200)
        Menu(p, "MenuGroupFrameSet")
        Click(p, 400, 400)
        Assert.Equal("6", Kinds(p))
        Dim bm = Canvas()
        Assert.Equal(Color.White.ToArgb(), bm.GetPixel(120, 100).ToArgb())
        Assert.Contains(Color.Black.ToArgb(), Enumerable.Range(136, 10).Select(Function(x) bm.GetPixel(x, 100).ToArgb()))
    End Sub

    <Fact>
    Public Sub PolyPolygonOfTwoSquares()
        NewDocument(p)
        For Each s In {20, 50}
            Dim e = 140 - s
            Answer(Of frmMsgBox)(p, Sub(b) b.cmdYes.PerformClick())
            DrawLine(p, "MenuToolLine", New Point(s, s), New Point(e, s), New Point(e, e), New Point(s, e), New Point(s, s))
        Next
        Menu(p, "MenuToolPointer")
        Drag(p, 10, 10, 200, 200)
        ' A drawing error would stop here on its message box.
        Dim r = p.Main.BeginInvoke(Sub() p.Main.MenuPolyPolygon.PerformClick())
        Assert.True(r.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(30)), "message box")
        Assert.Equal("6polypolygon", Kinds(p))
        Assert.Equal(2, Figures(p).Last().ChildrenCount())
        Click(p, 400, 400)
        Dim bm = Canvas()
        Assert.True(bm.GetPixel(20, 70).GetBrightness() < 0.5 AndAlso bm.GetPixel(50, 70).GetBrightness() < 0.5)
    End Sub

    <Fact>
    Public Sub MovesOnTheCanvasRepeat()
        Dim m = Line()
        Drag(p, 70, 30, 620, 30)
        Assert.Equal(670.0F, p.Run(Function() m.MaxX))
        Menu(p, "MenuMoveOnCanvas")
        Assert.Equal(640.0F, p.Run(Function() m.MaxX))
        Menu(p, "MenuMoveCenter")
        Assert.Equal({370.0F, 250.0F, 270.0F, 230.0F}, Pts(m))
    End Sub

    <Fact>
    Public Sub MovesToTheGuideByStartAndEnd()
        Dim m = Line()
        Menu(p, "PopupMenuGuide_Canvas")
        Menu(p, "MenuMoveToGuide_7")
        Assert.Equal({320.0F, 240.0F, 220.0F, 220.0F}, Pts(m))
        ' the top edge (y 220) goes down onto the horizontal guide line; x stays
        Menu(p, "MenuMoveToGuide_8")
        Assert.Equal({320.0F, 260.0F, 220.0F, 240.0F}, Pts(m))
        Menu(p, "PMenuMoveToGuideEnd")
        Assert.Equal({420.0F, 260.0F, 320.0F, 240.0F}, Pts(m))
        Menu(p, "MenuMoveToGuide_5")
        Assert.Equal({370.0F, 250.0F, 270.0F, 230.0F}, Pts(m))
    End Sub
End Class
