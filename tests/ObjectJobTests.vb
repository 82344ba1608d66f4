Imports MetafileComposer

''' <summary>
''' Object commands on drawn figures: the basic-shape operations, lock, excluded-from-output
''' figures shown hatched, highlighted borders, the pointer's selection priority and object names.
''' </summary>
<Collection("program")>
Public Class ObjectJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly png As String = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-objecttests.png")

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        NewDocument(p)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(png)
        p.Run(Sub()
                  Clipboard.Clear()
                  modMain.OpenClipboard(0) : modMain.EmptyClipboard() : modMain.CloseClipboard()
              End Sub)
    End Sub

    ' GMsgBox shown with no active form comes up disabled under Mono (see MenuTests).
    Private Sub Box(ByVal button As Func(Of frmMsgBox, Button))
        p.Answer(Of frmMsgBox)(Sub(d)
                                   d.Enabled = True
                                   button(d).PerformClick()
                               End Sub)
    End Sub

    Private Function Shapes() As String
        Return String.Join(" ", Figures(p).Where(Function(m) m.NoParent).Select(Function(m) m.FundType & ":" & m.Caption & "@" & m.MinX & "," & m.MinY & "," & m.MaxX & "," & m.MaxY))
    End Function

    <Fact>
    Public Sub BasicShapeOperations()
        ' a rectangle with two lines of text splits into one shape per line, each half as high
        DrawShape(p, "rect", "A", New Rectangle(100, 100, 100, 50))
        p.Run(Sub() MfActive.Caption = "A<BR>B")
        Menu(p, "MenuFundLines")
        Assert.Equal("rect:A@100,100,200,125 rect:B@100,125,200,150", Shapes())
        Menu(p, "MenuCopyTextCR")
        Assert.Equal({"A", "B", ""}, p.Run(Function() Clipboard.GetText()).Replace(vbCr, "").Split(CChar(vbLf)))
        ' joined again, top to bottom
        Box(Function(d) d.cmdOK)
        Menu(p, "MenuFundUnify")
        Assert.Equal("rect:A<BR>B@100,100,200,150", Shapes())
        p.Answer(Of frmChoose)(Sub(d) CType(d.Controls("cmd2"), Button).PerformClick())
        Menu(p, "MenuConvFundType")
        Assert.Equal("ellipse", Active(p).FundType)
        ' a shape drawn with text has no outline and a clear fill: converted without a question
        Menu(p, "MenuStringAlone")
        Assert.Equal("string", Active(p).FundType)
        ' a 40 x 20 picture on a shape made 80 x 80: the height follows the picture, 40
        Using bm As New Bitmap(40, 20)
            bm.Save(png, Imaging.ImageFormat.Png)
        End Using
        Assert.True(CBool(p.CallPrivate("DropOnCanvas", png, 300.0F, 200.0F)))
        AnswerInput(p, "80,80")
        Menu(p, "MenuSetSize")
        Assert.Equal({80.0F, 80.0F}, p.Run(Function() {MfActive.SizeX, MfActive.SizeY}))
        Menu(p, "MenuSizeToPicture")
        Assert.Equal({80.0F, 40.0F}, p.Run(Function() {MfActive.SizeX, MfActive.SizeY}))
    End Sub

    ''' <summary>
    ''' Rectangles drawn up-left, from their bottom right: a wide one (50,200)-(300,320) and a tall
    ''' one (350,200)-(400,320), whose text is vertical (escapement 90). The table made of each
    ''' one's text starts at its top left.
    ''' </summary>
    <Fact>
    Public Sub ConvertToTableStartsAtTheShapesTop()
        For Each r In {New Rectangle(300, 320, -250, -120), New Rectangle(400, 320, -50, -120)}
            DrawShape(p, "rect", "a,b" & vbCrLf & "c,d", r)
            p.Answer(Of frmTableFormat)(Sub(d) d.cmdOK.PerformClick())
            Menu(p, "MenuConvertToTable")
            Assert.Equal("table", Active(p).FundType)
            Assert.Equal({CSng(r.Right), CSng(r.Bottom)}, p.Run(Function() {MfActive.MinX, MfActive.MinY}))
        Next
    End Sub

    ''' <summary>A table of one column is made wider by dragging its right border.</summary>
    <Fact>
    Public Sub OneColumnTableWidensByItsBorder()
        DrawShape(p, "rect", "a" & vbCrLf & "b", New Rectangle(100, 100, 200, 100))
        p.Answer(Of frmTableFormat)(Sub(d) d.cmdOK.PerformClick())
        Menu(p, "MenuConvertToTable")
        Dim right = CInt(p.Run(Function() MfActive.MaxX))
        p.CallPrivate("picCanvas_MouseMove", p.Main.picCanvas, New MouseEventArgs(MouseButtons.None, 0, right, 110, 0))
        Drag(p, right, 110, right + 30, 110)
        Assert.Equal(right + 30.0F, p.Run(Function() MfActive.MaxX))
    End Sub

    <Fact>
    Public Sub LockHiddenFromOutputAndHighlightedBorders()
        DrawShape(p, "rect", "", New Rectangle(150, 20, 80, 50))
        Menu(p, "MenuToolPointer")
        Click(p, 150, 40)
        Menu(p, "MenuLock")
        Drag(p, 150, 40, 170, 60)
        Assert.Equal(150.0F, Active(p).MinX)
        Menu(p, "MenuLock")
        Drag(p, 150, 40, 170, 60)
        Assert.Equal(170.0F, Active(p).MinX)
        ' excluded from output; with hatching on, its inside is shaded with imgPat's pattern (here
        ' one dark column of 8), tiled from the canvas's (0,0): of x 208-215 only 208 is dark
        Dim pat As New Bitmap(8, 8), oldPat = p.Run(Function() p.Main.imgPat.Image)
        For x = 0 To 7 : For y = 0 To 7 : pat.SetPixel(x, y, If(x = 0, Color.Black, Color.White)) : Next : Next
        p.Run(Sub() p.Main.imgPat.Image = pat)
        Dim dark = Function() p.Run(Function() String.Join(",", Enumerable.Range(208, 8).Where(Function(x) CType(p.Main.picCanvas.Image, Bitmap).GetPixel(x, 65).GetBrightness() < 0.5)))
        Menu(p, "MenuFigInvisible")
        Assert.True(Active(p).Invisible)
        Dim hatched = CBool(p.Field("bDrawShadow"))
        For Each b In {True, False}
            Box(Function(d) If(b, d.cmdYes, d.cmdNo))
            Menu(p, "MenuFigHatched")
            Assert.Equal(If(b, "208", ""), dark())
        Next
        p.Run(Sub() p.Main.imgPat.Image = oldPat)
        Box(Function(d) If(hatched, d.cmdYes, d.cmdNo))
        Menu(p, "MenuFigHatched")
        ' the shape's border is drawn red and dashed on the screen
        p.Answer(Of frmHilight)(Sub(d)
                                    d.chkFundamental.Checked = True
                                    d.colFundamental.Color = 255
                                    d.cmdOK.PerformClick()
                                End Sub)
        Menu(p, "MenuHilight")
        Dim red = p.Run(Function()
                            Dim bm As New Bitmap(80, 1)
                            Using g = Graphics.FromImage(bm)
                                g.CopyFromScreen(p.Main.picCanvas.PointToScreen(New Point(170, 40)), Point.Empty, bm.Size)
                            End Using
                            Return Enumerable.Range(0, 80).Count(Function(x) bm.GetPixel(x, 0).R > 200 AndAlso bm.GetPixel(x, 0).G < 100)
                        End Function)
        Assert.InRange(red, 30, 80)
    End Sub

    <Fact>
    Public Sub PointerPriorityAndObjectNames()
        ' a line in front of a rectangle's left edge: the pointer takes the kind it is set to
        DrawShape(p, "rect", "", New Rectangle(150, 20, 80, 50))
        DrawLine(p, "MenuToolLine", New Point(100, 45), New Point(300, 45))
        Menu(p, "MenuToolPointer")
        Dim picked = Function(item As String)
                         Menu(p, item)
                         Click(p, 5, 300)
                         Click(p, 150, 45)
                         Return Active(p).FigType
                     End Function
        Assert.Equal(FigTypeConstants.FIG_LINE, picked("MenuPointer_Front"))
        Assert.Equal(FigTypeConstants.FIG_FUNDAMENTAL, picked("MenuPointer_Fundamental"))
        Assert.Equal(FigTypeConstants.FIG_LINE, picked("MenuPointer_LineAndCurve"))
        Menu(p, "MenuPointer_Front")
        ' the rectangle named (kept in upper case), then found by its name in any case
        Dim r = Figures(p)(0)
        p.Run(Sub() p.Main.SetMfActive(r, False))
        AnswerInput(p, "Box1")
        Menu(p, "MenuSetObjectName")
        Assert.Equal("BOX1", r.ObjectName)
        Click(p, 5, 300)
        AnswerInput(p, "box1")
        Menu(p, "MenuFindObjectName")
        Assert.Same(r, Active(p))
    End Sub
End Class
