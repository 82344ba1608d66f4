Imports MetafileComposer

''' <summary>
''' Placement and deformation commands on figures made in the test: circles from a segment and
''' the guide, triangle centres, connected objects, slant and trapezoid, scale / size / free
''' transform / mirror, the transform origin, distribute and coordinate adjust, recorded position
''' and size, and the vertex commands by range and by the guide.
''' </summary>
<Collection("program")>
Public Class GeometryJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly guide As Object()
    Private ReadOnly deform As Integer

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        NewDocument(p)
        guide = p.Run(Function() New Object() {pubGuideShow, pubGuideX, pubGuideY})
        deform = CInt(p.Field("nDeformMode"))
    End Sub

    ' The transform origin and the guide go back to what they were.
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub()
                  Dim modes = {p.Main.MenuDeformMode_LeftTop, p.Main.MenuDeformMode_Center, p.Main.MenuDeformMode_Guide}
                  modes(deform).PerformClick()
                  p.Main.MenuAlignMode_Select.PerformClick()
                  pubGuideShow = CBool(guide(0)) : pubGuideX = CSng(guide(1)) : pubGuideY = CSng(guide(2))
              End Sub)
    End Sub

    ' A line object through the points (x, y, x, y, ...), put on the page as the program adds one.
    Private Function Line(ParamArray xy() As Single) As MfMake
        Return p.Run(Function()
                         Dim m As New MfMake With {.FigType = FigTypeConstants.FIG_LINE}
                         For i = 0 To xy.Length - 1 Step 2
                             m.AddData(xy(i), xy(i + 1))
                         Next
                         m.CalcPoints(False)
                         AddMfItem(m)
                         Return m
                     End Function)
    End Function

    ' Selects the figures, the last one active.
    Private Sub SelectOnly(ParamArray ms() As MfMake)
        p.Run(Sub()
                  ClearSelection()
                  For Each m In ms
                      m.Selected = True
                  Next
                  p.Main.SetMfActive(ms.Last(), False)
              End Sub)
    End Sub

    Private Function Pts(ByVal m As MfMake) As String
        Return p.Run(Function() String.Join(" ", Enumerable.Range(0, m.DataCount).Select(Function(i) m(i) & "," & m.DataY(i))))
    End Function

    Private Function Box(ByVal m As MfMake) As String
        Return p.Run(Function() String.Join(",", {m.MinX, m.MinY, m.MaxX, m.MaxY}.Select(Function(v) Math.Round(v, 2))))
    End Function

    Private Sub Choose(ByVal index As Integer)
        p.Answer(Of frmChoose)(Sub(d) CType(d.Controls("cmd" & index), Button).PerformClick())
    End Sub

    ' GMsgBox shown with no active form comes up disabled under Mono (see MenuTests).
    Private Sub Ok(Optional ByVal yes As Boolean = False)
        p.Answer(Of frmMsgBox)(Sub(d)
                                   d.Enabled = True
                                   If yes Then d.cmdYes.PerformClick() Else d.cmdOK.PerformClick()
                               End Sub)
    End Sub

    ' Runs the menu item (answering the circle kind with the basic shape, 2) and gives back the
    ' one figure it added.
    Private Function Added(ByVal item As String, Optional ByVal kind As Integer = 2) As MfMake
        Dim before = Figures(p)
        If kind >= 0 Then Choose(kind)
        Menu(p, item)
        Return Figures(p).Except(before).Single()
    End Function

    Private Sub GuideAtCanvasCentre()
        p.Run(Sub() p.Main.PopupMenuGuide_Canvas.PerformClick())
        Assert.Equal("320,240", p.Run(Function() pubGuideX & "," & pubGuideY))
    End Sub

    <Fact>
    Public Sub CirclesArcAndEllipseFromASegmentAndTheGuide()
        ' the segment (220,140)-(400,140); basic-shape circles are one unit larger at the far corner
        GuideAtCanvasCentre()
        Dim l = Line(220, 140, 400, 140)
        SelectOnly(l)
        ' radius: centre (220,140), r 180; diameter: centre (310,140), r 90
        Assert.Equal("40,-40,401,321", Box(Added("MenuDrawCircleFromRadius")))
        Assert.Equal("220,50,401,231", Box(Added("MenuDrawCircleFromDiameter")))
        ' through the guide (320,240) and both ends: centre (310,150), r √8200 = 90.554
        Assert.Equal("219.45,59.45,401.55,241.55", Box(Added("MenuDrawCircleGuide")))
        ' centred on the guide, touching the line y = 140: r 100
        Assert.Equal("220,140,421,341", Box(Added("MenuDrawCircleTangent")))
        ' Bezier semicircle clockwise from the start, over the top point (310,50), closed by a line
        Dim before = Figures(p)
        Choose(0)
        Menu(p, "MenuDrawHemicircle")
        Dim arc = Figures(p).Except(before).ToList()
        Assert.Equal("310,50", p.Run(Function() arc(0)(3) & "," & arc(0).DataY(3)))
        Assert.Equal("400,140 220,140", Pts(arc(1)))
        ' ellipse on the segment as an axis touching the horizontal guide: other half-axis 100
        Dim e = Added("MenuDrawEllipseHorzGuide", -1)
        Assert.Equal({220.0F, 40.0F, 400.0F, 240.0F}, p.Run(Function() {e.MinX, e.MinY, e.MaxX, e.MaxY}))
        ' and on the vertical segment x = 220 touching the vertical guide x = 320
        SelectOnly(Line(220, 300, 220, 400))
        e = Added("MenuDrawEllipseVertGuide", -1)
        Assert.Equal({120.0F, 300.0F, 320.0F, 400.0F}, p.Run(Function() {e.MinX, e.MinY, e.MaxX, e.MaxY}))
    End Sub

    <Fact>
    Public Sub TriangleCentresAndCircles()
        ' the right triangle (100,100) (180,100) (100,160): sides 80, 60, 100
        Dim t = Line(100, 100, 180, 100, 100, 160, 100, 100)
        SelectOnly(t)
        ' incircle: r = (80 + 60 - 100) / 2 = 20 at (120,120); circumcircle: midpoint of the
        ' hypotenuse (140,130), r 50
        Assert.Equal("100,100,141,141", Box(Added("MenuDrawInnerCircle")))
        SelectOnly(t)
        Assert.Equal("90,80,191,181", Box(Added("MenuDrawOuterCircle")))
        ' nine-point circle: centre halfway from the circumcentre to the orthocentre (100,100), r 25
        SelectOnly(t)
        Assert.Equal("95,90,146,141", Box(Added("MenuDrawNinePoints")))
        ' centroid (380/3, 120): a median from each vertex
        SelectOnly(t)
        Dim before = Figures(p)
        Ok()
        Menu(p, "MenuDrawGravitationalCenter")
        Dim medians = Figures(p).Except(before).Select(Function(m) Pts(m)).OrderBy(Function(s) s).ToList()
        Assert.Equal({"100,100 126.6667,120", "100,160 126.6667,120", "180,100 126.6667,120"}, medians)
    End Sub

    <Fact>
    Public Sub ConnectedObjectsAreWalkedUnifiedAndAShapeConvertedToLine()
        ' two lines joined at (100,20) with the vertex bind tool
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(60, 20), New Point(100, 20))
        DrawLine(p, "MenuToolLine", New Point(107, 20), New Point(180, 60))
        Menu(p, "MenuToolPointer")
        Click(p, 40, 20)
        Dim f = Figures(p)
        Menu(p, "MenuTool_VertexBind")
        Click(p, 103, 20)
        Click(p, 5, 300)
        Click(p, 140, 40)
        Assert.Same(f(1), Active(p))
        Menu(p, "MenuConnectedObject_Prev")
        Assert.Same(f(0), Active(p))
        Menu(p, "MenuConnectedObject_Next")
        Assert.Same(f(1), Active(p))
        Menu(p, "MenuConnectedObject_All")
        Assert.True(p.Run(Function() f(0).Selected AndAlso f(1).Selected))
        Menu(p, "MenuConnectedObject_Unify")
        Assert.Equal("20,20 60,20 100,20 180,60", Pts(Figures(p).Single()))
        ' a rectangle becomes a closed line object round its corners
        DrawShape(p, "rect", "", New Rectangle(200, 100, 80, 50))
        Menu(p, "MenuConvertToLine")
        Dim r = p.Run(Function() MfActive)
        Assert.Equal("FIG_LINE 5", p.Run(Function() r.FigType.ToString() & " " & r.DataCount))
        Assert.Equal("200,100,280,150", Box(r))
    End Sub

    <Fact>
    Public Sub SlantAndTrapezoidByTypedValues()
        Menu(p, "MenuDeformMode_LeftTop")
        ' 45 degrees about the top edge y = 100: x moves by y - 100
        Dim a = Line(100, 100, 200, 100, 200, 200, 100, 200)
        SelectOnly(a)
        AnswerInput(p, "45")
        Menu(p, "MenuSlant_Horz")
        Assert.Equal("100,100 200,100 300,200 200,200", Pts(a))
        ' vertical slant about the left edge x = 100: y moves up by x - 100 (anticlockwise on the
        ' screen, as the horizontal one)
        Dim b = Line(100, 300, 200, 300)
        SelectOnly(b)
        AnswerInput(p, "45")
        Menu(p, "MenuSlant_Vert")
        Assert.Equal("100,300 200,200", Pts(b))
        ' top edge at 50 % of the bottom, centred on x = 150
        Dim c = Line(100, 100, 200, 100, 200, 200, 100, 200)
        SelectOnly(c)
        AnswerInput(p, "50")
        Menu(p, "MenuTrapezoid_Top")
        Assert.Equal("125,100 175,100 200,200 100,200", Pts(c))
    End Sub

    <Fact>
    Public Sub SlantPreviewOfAGroupShearsLinkedLinesAboutTheGroupsEdge()
        ' a group of two joined lines (100,200)-(100,300) and (100,300)-(200,300), previewed with
        ' the factor 0.5 about its top edge y = 200 and its left edge x = 100
        Dim a = Line(100, 200, 100, 300)
        Dim b = Line(100, 300, 200, 300)
        p.Run(Sub()
                  a.MfNext = b
                  b.MfPrev = a
              End Sub)
        SelectOnly(a, b)
        Menu(p, "MenuGroup_Group")
        Dim g = Active(p)
        Dim dark = Function(horz As Boolean, x As Integer, y As Integer)
                       Return p.Run(Function()
                                        Using bm As New Bitmap(480, 480), gr = Graphics.FromImage(bm)
                                            gr.Clear(Color.White)
                                            Dim hdc = gr.GetHdc().ToInt32()
                                            ClearOperation()
                                            If horz Then g.ShowPlgHorz(hdc, 0.5, DeformModeConstants.DEFORMMODE_LEFTTOP) Else g.ShowPlgVert(hdc, 0.5, DeformModeConstants.DEFORMMODE_LEFTTOP)
                                            gr.ReleaseHdc()
                                            Return {-1, 0, 1}.Any(Function(d) bm.GetPixel(x, y + d).GetBrightness() < 0.5)
                                        End Using
                                    End Function)
                   End Function
        ' the joined line is drawn from (150,300) to (250,300), not 150 further right
        Assert.Equal({True, False}, {dark(True, 175, 300), dark(True, 300, 300)})
        ' and from (100,300) to (200,350), not 50 lower
        Assert.Equal({True, False}, {dark(False, 125, 312), dark(False, 125, 362)})
        ' a group of another kind (a function drawing) is not sheared, and its preview puts the
        ' DC's pen back rather than leaving its own pen selected
        Dim penKept = Function(horz As Boolean)
                          Return p.Run(Function()
                                           Using bm As New Bitmap(480, 480), gr = Graphics.FromImage(bm)
                                               Dim hdc = gr.GetHdc().ToInt32()
                                               Dim pen0 = GetCurrentObject(hdc, 1)
                                               ClearOperation()
                                               If horz Then g.ShowPlgHorz(hdc, 0.5, DeformModeConstants.DEFORMMODE_LEFTTOP) Else g.ShowPlgVert(hdc, 0.5, DeformModeConstants.DEFORMMODE_LEFTTOP)
                                               Dim kept = GetCurrentObject(hdc, 1) = pen0
                                               gr.ReleaseHdc()
                                               Return kept
                                           End Using
                                       End Function)
                      End Function
        p.Run(Sub() g.FundType = "draw")
        Assert.Equal({True, True}, {penKept(True), penKept(False)})
        p.Run(Sub() ClearOperation())
    End Sub

    <Fact>
    Public Sub ScaleSetSizeFreeTransformAndMirror()
        Menu(p, "MenuDeformMode_LeftTop")
        Dim s = Line(100, 100, 200, 100, 200, 200, 100, 200)
        SelectOnly(s)
        AnswerInput(p, "200,50")
        Menu(p, "MenuScale")
        Assert.Equal("100,100,300,150", Box(s))
        AnswerInput(p, "50,100")
        Menu(p, "MenuSetSize")
        Assert.Equal("100,100,150,200", Box(s))
        ' mirrored about the vertical line x = 250
        Dim axis = Line(250, 0, 250, 300)
        SelectOnly(s, axis)
        Menu(p, "MenuSymmetric")
        Assert.Equal("350,100,400,200", Box(s))
        ' top-left, bottom-left and bottom-right go to the three clicked points: x' = 350 + 3 (x - 350)
        SelectOnly(s)
        Ok()
        Menu(p, "MenuFreeTransform")
        Click(p, 350, 100)
        Click(p, 350, 200)
        Click(p, 500, 200)
        Assert.Equal("500,100 350,100 350,200 500,200", Pts(s))
        ' with four points the top-right corner goes to the fourth click
        Ok()
        Menu(p, "MenuFreeTransform4")
        Click(p, 350, 100)
        Click(p, 350, 200)
        Click(p, 500, 200)
        Click(p, 450, 100)
        Assert.Equal("450,100 350,100 350,200 500,200", Pts(s))
    End Sub

    <Fact>
    Public Sub TransformOriginIsTheTopLeftTheCentreOrTheGuide()
        GuideAtCanvasCentre()
        Dim a = Line(100, 100, 200, 100, 200, 200)
        Dim b = Line(300, 100, 400, 100, 400, 200)
        Dim c = Line(340, 260, 440, 260, 440, 360)
        For Each t In {New With {.Mode = "MenuDeformMode_LeftTop", .Fig = a, .Box = "100,100,150,150"},
                       New With {.Mode = "MenuDeformMode_Center", .Fig = b, .Box = "325,125,375,175"},
                       New With {.Mode = "MenuDeformMode_Guide", .Fig = c, .Box = "330,250,380,300"}}
            Menu(p, t.Mode)
            SelectOnly(t.Fig)
            AnswerInput(p, "50")
            Menu(p, "MenuScale")
            Assert.Equal(t.Box, Box(t.Fig))
        Next
    End Sub

    <Fact>
    Public Sub DistributeAlignByActiveOrGuideAndAdjustCoordinates()
        ' equal widths 20, centres 20, 50, 120: the middle one goes to centre 70
        Dim a = Line(10, 10, 30, 20)
        Dim b = Line(40, 30, 60, 40)
        Dim c = Line(110, 50, 130, 60)
        SelectOnly(a, b, c)
        Choose(0)
        Menu(p, "MenuAlignHorzEqual")
        Assert.Equal("60,30,80,40", Box(b))
        ' left edges to the active figure's, then to the vertical guide
        SelectOnly(a, c)
        Menu(p, "MenuAlignMode_Active")
        Menu(p, "MenuAlignLeft")
        Assert.Equal({110.0F, 110.0F}, p.Run(Function() {a.MinX, c.MinX}))
        GuideAtCanvasCentre()
        Menu(p, "MenuAlignMode_Guide")
        Ok()
        Menu(p, "MenuAlignLeft")
        Assert.Equal({320.0F, 320.0F}, p.Run(Function() {a.MinX, c.MinX}))
        ' every vertex rounded to a multiple of 10
        Dim d = Line(12, 17, 33, 44)
        SelectOnly(d)
        p.Answer(Of frmAdjust)(Sub(f)
                                   f.TextBox1.Text = "10"
                                   f.optAdjustAll.Checked = True
                                   f.optAdjustXY.Checked = True
                                   f.cmdOK.PerformClick()
                               End Sub)
        Menu(p, "MenuAdjustCoord")
        Assert.Equal("10,20 30,40", Pts(d))
    End Sub

    <Fact>
    Public Sub RecordedPositionAndSizeAreAppliedAndPositionsSwapped()
        Dim a = Line(10, 10, 50, 30)
        Dim b = Line(100, 100, 200, 200)
        Dim c = Line(300, 300, 320, 340)
        SelectOnly(a)
        Menu(p, "MenuCopyPosSize")
        SelectOnly(b)
        Menu(p, "MenuPasteSize")
        Assert.Equal("100,100,140,120", Box(b))
        Menu(p, "MenuPastePos")
        Assert.Equal("10,10,50,30", Box(b))
        SelectOnly(c)
        Menu(p, "MenuPastePosSize")
        Assert.Equal("10,10,50,30", Box(c))
        ' centres (30,20) and (310,320) exchanged
        Dim d = Line(300, 300, 320, 340)
        SelectOnly(a, d)
        Menu(p, "MenuSwapPos")
        Assert.Equal({"290,310,330,330", "20,0,40,40"}, {Box(a), Box(d)})
    End Sub

    <Fact>
    Public Sub VerticesInADraggedRangeAreDeleted()
        Dim l = Line(20, 100, 60, 100, 100, 100, 140, 100, 180, 100)
        SelectOnly(l)
        Menu(p, "MenuDeleteByRange")
        Choose(0)
        Drag(p, 50, 80, 110, 120)
        Assert.Equal("20,100 140,100 180,100", Pts(l))
        ' the vertices outside the range go
        Menu(p, "MenuDeleteByRange")
        Choose(3)
        Drag(p, 130, 80, 190, 120)
        Assert.Equal("140,100 180,100", Pts(l))
    End Sub

    <Fact>
    Public Sub VerticesBeyondTheGuideAreAlignedOrRemoved()
        GuideAtCanvasCentre()
        ' vertices above y = 240 come down onto it, those right of x = 320 come back to it
        Dim a = Line(300, 200, 340, 260, 380, 220, 420, 280)
        SelectOnly(a)
        Menu(p, "MenuVertexAlign_Top")
        Assert.Equal("300,240 340,260 380,240 420,280", Pts(a))
        Menu(p, "MenuVertexAlign_Right")
        Assert.Equal("300,240 320,260 320,240 320,280", Pts(a))
        ' vertices below y = 240 are removed
        Dim b = Line(100, 200, 140, 260, 180, 220, 220, 280)
        SelectOnly(b)
        Ok(True)
        Menu(p, "MenuVertexRemove_Bottom")
        Assert.Equal("100,200 180,220", Pts(b))
    End Sub

    <Fact>
    Public Sub CentroidOfAGroupOfTwoTrianglesIsRefused()
        ' an unnamed group of two triangles is not one triangle: the guidance shows, nothing is added
        SelectOnly(Line(100, 100, 180, 100, 100, 160, 100, 100), Line(300, 100, 380, 100, 300, 160, 300, 100))
        Menu(p, "MenuGroup_Group")
        Assert.Equal(FigTypeConstants.FIG_GROUP, Active(p).FigType)
        Dim before = Figures(p).Count
        Ok()
        Menu(p, "MenuDrawGravitationalCenter")
        Assert.Equal(before, Figures(p).Count)
    End Sub
End Class
