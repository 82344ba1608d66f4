Imports MetafileComposer

''' <summary>
''' Lines drawn with the tools: trimmed and split at the guide and by vertex count, their start
''' and end points, extended and trimmed by a closed figure; line style and fill of the selection.
''' </summary>
<Collection("program")>
Public Class LineJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly template As Object()

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        p.Run(Sub() p.Main.Enabled = True)
        NewDocument(p)
        template = p.Run(Function()
                             With p.Main.MfTemplate
                                 Return New Object() {.LineStyle, .LineWidth, .LinePitch, .FillStyle, .FillPitch, .FillWidth, .GradationMode, .PolyFillMode, pubSWFillStyle, pubGuideShow, pubGuideX, pubGuideY}
                             End With
                         End Function)
    End Sub

    ' The style menus also set the style of new figures, and the guide stays where it was put:
    ' both are put back for the tests that follow.
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub()
                  With p.Main.MfTemplate
                      .LineStyle = template(0) : .LineWidth = template(1) : .LinePitch = template(2)
                      .FillStyle = template(3) : .FillPitch = template(4) : .FillWidth = template(5)
                      .GradationMode = template(6) : .PolyFillMode = template(7)
                  End With
                  pubSWFillStyle = template(8)
                  pubGuideShow = template(9) : pubGuideX = template(10) : pubGuideY = template(11)
              End Sub)
    End Sub

    ''' <summary>A polyline drawn through the points and selected by a click on its first segment.</summary>
    Private Function Line(ParamArray pts() As Point) As MfMake
        DrawLine(p, "MenuToolLine", pts)
        Menu(p, "MenuToolPointer")
        Click(p, (pts(0).X + pts(1).X) \ 2, (pts(0).Y + pts(1).Y) \ 2)
        Return Active(p)
    End Function

    Private Function Pts(ByVal m As MfMake) As String
        Return p.Run(Function() String.Join(" ", Enumerable.Range(0, m.DataCount).Select(Function(i) m(i) & "," & m.DataY(i))))
    End Function

    ' The next input box is answered with s.

    ' The next message box is answered with one of its buttons (enabled first: see MenuTests).
    Private Sub Reply(ByVal button As Func(Of frmMsgBox, Button))
        p.Answer(Of frmMsgBox)(Sub(m)
                                   m.Enabled = True
                                   button(m).PerformClick()
                               End Sub)
    End Sub

    <Fact>
    Public Sub TrimAtTheGuideThenSplitShiftAndExtractByCount()
        Dim m = Line(New Point(200, 300), New Point(260, 200), New Point(320, 300), New Point(380, 200), New Point(440, 300))
        Menu(p, "PopupMenuGuide_Canvas")
        ' guide at (320, 240): each peak above it is cut where its sides cross y 240, at
        ' 200 + 60 * 60 / 100 = 236 and 260 + 60 * 40 / 100 = 284, and so on
        Reply(Function(b) b.cmdYes)
        Menu(p, "MenuVertexTrim_Top")
        Assert.Equal("200,300 236,240 284,240 320,300 356,240 404,240 440,300", Pts(m))
        ' split at the 4th vertex: the original keeps 4..7, the new piece 1..4 becomes active
        AnswerInput(p, "4")
        Menu(p, "MenuVertexDivideByNum_Start")
        Dim f = Figures(p)
        Assert.Equal("320,300 356,240 404,240 440,300", Pts(f(0)))
        Assert.Equal("200,300 236,240 284,240 320,300", Pts(f(1)))
        ' its Y values move one vertex towards the start and the last vertex goes
        AnswerInput(p, "1")
        Menu(p, "MenuVertexLeftShift")
        Assert.Equal("200,240 236,240 284,300", Pts(f(1)))
        AnswerInput(p, "2")
        Menu(p, "MenuVertexExtractByNum_End")
        Assert.Equal("236,240 284,300", Pts(f(1)))
    End Sub

    <Fact>
    Public Sub StartAndEndPointCommands()
        Dim m = Line(New Point(100, 100), New Point(200, 150), New Point(300, 120), New Point(250, 50))
        Menu(p, "MenuVertexStart_Delete")
        Assert.Equal("200,150 300,120 250,50", Pts(m))
        Menu(p, "MenuVertexStart_ToEndX")
        Assert.Equal("250,150 300,120 250,50", Pts(m))
        Menu(p, "PopupMenuGuide_Canvas")
        Menu(p, "MenuVertexEnd_Guide")
        Assert.Equal("250,150 300,120 320,240", Pts(m))
        Menu(p, "MenuAddNewStart")
        Assert.Equal("320,240 250,150 300,120 320,240", Pts(m))
        Menu(p, "MenuVertexSwapNormal")
        Assert.Equal("320,240 300,120 250,150 320,240", Pts(m))
        Menu(p, "MenuVertexEnd_Delete")
        ' the start (y 240) is lower than the end (y 150): swapped so that the top one starts
        Menu(p, "MenuVertexSwapTop")
        Assert.Equal("250,150 300,120 320,240", Pts(m))
        Menu(p, "MenuVertexSwapTop")
        Assert.Equal("250,150 300,120 320,240", Pts(m))
        ' a line of two vertices keeps them, with a message
        Menu(p, "MenuVertexStart_Delete")
        Dim shown As Boolean
        p.Answer(Of frmMsgBox)(Sub(b)
                                   shown = True
                                   b.Enabled = True
                                   b.cmdOK.PerformClick()
                               End Sub)
        Menu(p, "MenuVertexStart_Delete")
        Assert.True(shown)
        Assert.Equal("300,120 320,240", Pts(m))
    End Sub

    <Fact>
    Public Sub RefusedDeleteAboveTheGuideKeepsTheLine()
        ' with interpolation only (200,300) would stay below the guide's y 240: refused, line kept
        Dim m = Line(New Point(200, 300), New Point(260, 200), New Point(320, 180), New Point(380, 150))
        p.Run(Sub()
                  pubGuideShow = True : pubGuideY = 240
              End Sub)
        Reply(Function(b) b.cmdNo)
        p.Answer(Of frmChoose)(Sub(d)
                                   CType(d.Controls("Check1"), CheckBox).Checked = True
                                   Reply(Function(b) b.cmdOK)
                                   CType(d.Controls("cmd0"), Button).PerformClick()
                               End Sub)
        Menu(p, "MenuVertexRemove_Top")
        Assert.Equal("200,300 260,200 320,180 380,150", Pts(m))
    End Sub

    <Fact>
    Public Sub ExtendAndTrimByAClosedFigureAndToTheGuide()
        DrawShape(p, "rect", "", New Rectangle(100, 100, 200, 100))
        Dim m = Line(New Point(50, 150), New Point(200, 150))
        Drag(p, 40, 90, 310, 210)
        ' the line is cut where it enters the rectangle, keeping its start; then its end, now
        ' inside, goes on to the rectangle's right side
        Reply(Function(b) b.cmdOK)
        Menu(p, "MenuVertexTrimByFigure")
        Dim r = p.Run(Function() {m.StartX, m.StartY, m.TermX, m.TermY})
        Assert.Equal({50.0F, 150.0F, 150.0F}, {r(0), r(1), r(3)})
        Assert.Equal(100.0F, r(2), 0)
        Reply(Function(b) b.cmdOK)
        Menu(p, "MenuVertexExtend_Figure")
        r = p.Run(Function() {m.StartX, m.StartY, m.TermX, m.TermY})
        Assert.Equal({50.0F, 150.0F, 150.0F}, {r(0), r(1), r(3)})
        Assert.Equal(300.0F, r(2), 0)
        ' a line going down from (400,100) to (420,140) reaches the guide's y 240 at x 400 + 20 * 140 / 40 = 470
        Dim g = Line(New Point(400, 100), New Point(420, 140))
        Menu(p, "PopupMenuGuide_Canvas")
        Menu(p, "MenuVertexExtend_Horz")
        Assert.Equal("400,100 470,240", Pts(g))
    End Sub

    <Fact>
    Public Sub LineStyleWidthAndArrow()
        Dim m = Line(New Point(100, 100), New Point(300, 150))
        Menu(p, "PopupMenuLineDash")
        Menu(p, "PopupMenuLinePitch_Wide")
        Assert.Equal("Dash 3", p.Run(Function() $"{m.LineStyle} {m.LinePitch}"))
        Menu(p, "PopupMenuLineSolid")
        Menu(p, "PopupMenuLineWidth_6")
        Assert.Equal("Solid 6", p.Run(Function() $"{m.LineStyle} {m.LineWidth}"))
        AnswerInput(p, "5/2")
        Menu(p, "PopupMenuLineWidth_User")
        Assert.Equal(2.5F, p.Run(Function() m.LineWidth))
        ' a triangle head at the start (the newer drawing, checked for a figure without arrows);
        ' a first arrow fills the head in the line's colour
        p.Answer(Of frmArrow)(Sub(d)
                                  d.ComboBox1.SelectedIndex = 2
                                  d.cmdOK.PerformClick()
                              End Sub)
        p.Run(Sub() p.Main.btnArrow.PerformClick())
        Assert.Equal("ARROW_TRIANGLE2 FSSolid", p.Run(Function() $"{m.ArrowStyle} {m.FillStyle}"))
    End Sub

    <Fact>
    Public Sub FillStylePitchAlphaAndRule()
        DrawShape(p, "rect", "", New Rectangle(100, 100, 200, 100))
        Menu(p, "MenuToolPointer")
        Click(p, 100, 150)
        Dim m = Active(p)
        p.Run(Sub() pubSWFillStyle = True)
        Menu(p, "PopupMenuFillGradationRect")
        Menu(p, "PopupMenuGradationMode_NonLinear1")
        Menu(p, "PopupMenuFillPitch_4")
        Menu(p, "PopupMenuFillLineWidth_2")
        Assert.Equal("FSGradationRect 1 4 2", p.Run(Function() $"{m.FillStyle} {m.GradationMode} {m.FillPitch} {m.FillWidth}"))
        AnswerInput(p, "-6")
        Menu(p, "PopupMenuFillPitch_User")
        Assert.Equal(-6.0F, p.Run(Function() m.FillPitch))
        ' an alpha of 128 is kept as a semi-transparent fill; 255 is a plain solid fill
        Alpha("128")
        Assert.Equal("FSAlphaBlend 128", p.Run(Function() $"{m.FillStyle} {m.FillAlpha}"))
        Alpha("255")
        Assert.Equal(FillStyleConstants.FSSolid, p.Run(Function() m.FillStyle))
        Menu(p, "PopupMenuPolyFillWinding")
        Assert.Equal(CInt(MfMake.PolyFillConstants.PFM_WINDING), p.Run(Function() m.PolyFillMode))
    End Sub

    Private Sub Alpha(ByVal a As String)
        p.Answer(Of frmAlphaFill)(Sub(d)
                                      d.RadioButton1.Checked = True
                                      d.txtAlpha.Text = a
                                      d.cmdOK.PerformClick()
                                  End Sub)
        Menu(p, "PopupMenuFillAlpha")
    End Sub

    <Fact>
    Public Sub PeriodicDivideKeepsALineShorterThanThePeriod()
        ' period 4 on lines of 9 and 3 vertices, short last pieces refused: the long one becomes
        ' vertices 1-4 and 5-8, the short one makes no piece and stays as it was
        Dim a = Line(New Point(100, 100), New Point(120, 150), New Point(140, 100), New Point(160, 150), New Point(180, 100), New Point(200, 150), New Point(220, 100), New Point(240, 150), New Point(260, 100))
        Line(New Point(100, 300), New Point(150, 350), New Point(200, 300))
        p.Run(Sub() a.Selected = True)
        AnswerInput(p, "4")
        Reply(Function(b) b.cmdNo)
        Menu(p, "MenuPeriodicDivide")
        Assert.Equal({"100,100 120,150 140,100 160,150", "100,300 150,350 200,300", "180,100 200,150 220,100 240,150"}, Figures(p).Select(Function(m) Pts(m)).OrderBy(Function(s) s).ToArray())
    End Sub
End Class
