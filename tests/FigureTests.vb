Imports MetafileComposer

''' <summary>Canvas helpers: the program's own tools driven by the canvas mouse handlers.</summary>
Friend Module CanvasUse
    Friend Sub NewDocument(ByVal p As ProgramFixture)
        p.Run(Sub()
                  p.Main.bEditFlag = False
                  p.Main.MenuNew.PerformClick()
              End Sub)
    End Sub

    Friend Sub Mouse(ByVal p As ProgramFixture, ByVal kind As String, ByVal x As Integer, ByVal y As Integer)
        p.CallPrivate("picCanvas_Mouse" & kind, p.Main.picCanvas, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>Line tool: a click on each point, a double click on the last.</summary>
    Friend Sub DrawLine(ByVal p As ProgramFixture, ByVal tool As String, ParamArray pts() As Point)
        p.Run(Sub() CType(p.Field(tool), ToolStripMenuItem).PerformClick())
        For Each pt In pts
            Mouse(p, "Down", pt.X, pt.Y)
            Mouse(p, "Up", pt.X, pt.Y)
        Next
        p.Run(Sub() Cursor.Position = p.Main.picCanvas.PointToScreen(pts(pts.Length - 1)))
        p.CallPrivate("picCanvas_DoubleClick", p.Main.picCanvas, EventArgs.Empty)
    End Sub

    ''' <summary>Basic-shape tool: a drag, then the shape dialog answered with kind and text.</summary>
    Friend Sub DrawShape(ByVal p As ProgramFixture, ByVal kind As String, ByVal text As String, ByVal r As Rectangle)
        p.Run(Sub() p.Main.MenuToolFundamental.PerformClick())
        p.Answer(Of frmFund)(Sub(d)
                                 d.SelectFundType(kind)
                                 d.TextString = text
                                 d.cmdOK.PerformClick()
                             End Sub)
        Mouse(p, "Down", r.Left, r.Top)
        Mouse(p, "Move", r.Right, r.Bottom)
        Mouse(p, "Up", r.Right, r.Bottom)
    End Sub

    ''' <summary>Answers the next showing of a file dialog with a file name (Mono's own dialog form).</summary>
    Friend Sub AnswerFile(ByVal p As ProgramFixture, ByVal dlg As FileDialog, ByVal path As String, Optional ByVal filterIndex As Integer = 1)
        Dim fl = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        p.Run(Sub()
                  Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
                  AddHandler tm.Tick,
                      Sub(s, e)
                          Dim f = CType(GetType(FileDialog).GetField("form", fl).GetValue(dlg), Form)
                          If f Is Nothing OrElse Not f.Visible Then Exit Sub
                          tm.Stop()
                          tm.Dispose()
                          CType(GetType(FileDialog).GetField("fileTypeComboBox", fl).GetValue(dlg), ComboBox).SelectedIndex = filterIndex - 1
                          CType(GetType(FileDialog).GetField("fileNameComboBox", fl).GetValue(dlg), ComboBox).Text = path
                          CType(GetType(FileDialog).GetField("openSaveButton", fl).GetValue(dlg), Button).PerformClick()
                      End Sub
                  tm.Start()
              End Sub)
    End Sub

    Friend Function Figures(ByVal p As ProgramFixture) As List(Of MfMake)
        Return p.Run(Function() MfCollection(MfPage).Cast(Of MfMake)().ToList())
    End Function

    ''' <summary>The kinds of the page's top-level figures, e.g. "1", "3rect", "6".</summary>
    Friend Function Kinds(ByVal p As ProgramFixture) As String
        Return String.Join(" ", Figures(p).Where(Function(m) m.NoParent).Select(Function(m) CInt(m.FigType) & m.FundType))
    End Function

    Friend Sub Click(ByVal p As ProgramFixture, ByVal x As Integer, ByVal y As Integer)
        Mouse(p, "Down", x, y)
        Mouse(p, "Up", x, y)
    End Sub

    Friend Sub Drag(ByVal p As ProgramFixture, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Mouse(p, "Down", x1, y1)
        Mouse(p, "Move", x2, y2)
        Mouse(p, "Up", x2, y2)
    End Sub

    Friend Sub Menu(ByVal p As ProgramFixture, ByVal name As String)
        UserComesToTheMainWindow(p)
        p.Run(Sub() CType(p.Field(name), ToolStripMenuItem).PerformClick())
    End Sub

    ''' <summary>A line, a curve, a rectangle, an ellipse and a text box, drawn with the tools.</summary>
    Friend Sub DrawFive(ByVal p As ProgramFixture)
        NewDocument(p)
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(120, 40))
        DrawLine(p, "MenuToolCurve", New Point(20, 100), New Point(60, 140), New Point(100, 100))
        DrawShape(p, "rect", "", New Rectangle(150, 20, 80, 50))
        DrawShape(p, "ellipse", "", New Rectangle(150, 100, 80, 50))
        DrawShape(p, "string", "Hello", New Rectangle(250, 20, 100, 40))
        Menu(p, "MenuToolPointer")
    End Sub

    Friend Function Active(ByVal p As ProgramFixture) As MfMake
        Return p.Run(Function() MfActive)
    End Function
End Module

<Collection("program")>
Public Class FigureTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    <Fact>
    Public Sub ToolsDrawEachKindOnTheCanvas()
        DrawFive(p)
        Assert.Equal("1 2 3rect 3ellipse 3string", Kinds(p))
        Assert.Equal("Hello", Figures(p)(4).Caption)
        Assert.True(p.Main.bEditFlag)
        ' the canvas bitmap shows the rectangle's left edge and the line, not the white page
        Dim dark = p.Run(Function() {CType(p.Main.picCanvas.Image, Bitmap).GetPixel(150, 50), CType(p.Main.picCanvas.Image, Bitmap).GetPixel(70, 30)})
        Assert.All(dark, Sub(c) Assert.True(c.GetBrightness() < 0.5, c.ToString()))
    End Sub

    <Fact>
    Public Sub ClickSelectsAndDragMoves()
        DrawFive(p)
        Click(p, 70, 30)
        Assert.Equal(FigTypeConstants.FIG_LINE, Active(p).FigType)
        Click(p, 5, 300)
        Assert.Null(Active(p))
        Click(p, 150, 40)
        Assert.Equal("rect", Active(p).FundType)
        Drag(p, 150, 40, 170, 60)
        Assert.Equal({170.0F, 40.0F}, {Active(p).MinX, Active(p).MinY})
    End Sub

    <Fact>
    Public Sub CopyPasteAndCut()
        ' Copy puts the figures and the program's link on the stand-in's clipboard, beside which
        ' Mono keeps its own: older text left there must not be pasted instead.
        p.Run(Sub() Clipboard.SetText("older text"))
        DrawFive(p)
        Click(p, 150, 40)
        Menu(p, "MenuCopy")
        Menu(p, "MenuPaste")
        Assert.Equal("1 2 3rect 3ellipse 3string 3rect", Kinds(p))
        Menu(p, "MenuCut")
        Assert.Equal("1 2 3rect 3ellipse 3string", Kinds(p))
    End Sub

    <Fact>
    Public Sub UndoTakesBackTheLastChange()
        DrawFive(p)
        Click(p, 150, 40)
        Menu(p, "MenuCut")
        Assert.Equal("1 2 3ellipse 3string", Kinds(p))
        Menu(p, "MenuUndo")
        Assert.Equal("1 2 3rect 3ellipse 3string", Kinds(p))
    End Sub

    <Fact>
    Public Sub SquareRoundedRectangleHasTheAreaOfItsSquare()
        NewDocument(p)
        p.Run(Sub() p.Main.MenuToolFundamental.PerformClick())
        p.Answer(Of frmFund)(Sub(d)
                                 d.SelectFundType("rrect")
                                 d.txtRoundRadius.Text = "10"
                                 d.chkNormal.Checked = True
                                 d.cmdOK.PerformClick()
                             End Sub)
        Drag(p, 50, 50, 170, 110)
        ' the drawn square is as wide as the 120 by 60 box; its corners are 10% of that width
        Dim m = Active(p)
        Dim w = p.Run(Function() m.MaxX - m.MinX)
        Assert.Equal(w * w + (w / 10) ^ 2 * (Math.PI / 4 - 1), p.Run(Function() CDbl(m.Area())), 0)
    End Sub

End Class
