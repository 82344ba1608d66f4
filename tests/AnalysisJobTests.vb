Imports MetafileComposer

''' <summary>
''' Data and line-graph jobs: function range and parameters; fit data, comment
''' variables, f(X) and r2; swap, transform and remap; connecting lines and centres and tracing;
''' equal spacing, unifying X, decimating, interpolating and snapping; the mean and error of Y
''' and of XY. Each runs through its menu item on lines made in the test.
''' </summary>
<Collection("program")>
Public Class AnalysisJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        NewDocument(p)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub() Clipboard.Clear())
    End Sub

    ' A line put on the current page as the program's own code adds one (AddMfItem), selected.
    Private Function Line(ParamArray xy() As Single) As MfMake
        Return p.Run(Function()
                         Dim m As New MfMake
                         m.FigType = FigTypeConstants.FIG_LINE
                         For i = 0 To xy.Length - 1 Step 2
                             m.AddData(xy(i), xy(i + 1))
                         Next
                         m.CalcPoints(False)
                         AddMfItem(m)
                         m.Selected = True
                         p.Main.SetMfActive(m, False)
                         Return m
                     End Function)
    End Function

    ' The vertices of a line as "x,y x,y ...", to 3 decimals.
    Private Function Pts(ByVal m As MfMake) As String
        Return p.Run(Function() String.Join(" ", Enumerable.Range(0, m.DataCount).Select(Function(i) Math.Round(m(i), 3) & "," & Math.Round(m.DataY(i), 3))))
    End Function

    ' The page's top-level lines, each as Pts gives it.
    Private Function PageLines() As String()
        Return Figures(p).Where(Function(m) m.NoParent AndAlso m.FigType = FigTypeConstants.FIG_LINE).Select(Function(m) Pts(m)).ToArray()
    End Function

    ' Answers the next n message boxes with OK (enabled first: under Mono and Xvfb one can come
    ' up disabled).
    Private Sub OK(Optional ByVal n As Integer = 1)
        p.Answer(Of frmMsgBox)(Sub(m)
                                   If n > 1 Then OK(n - 1)
                                   m.Enabled = True
                                   m.cmdOK.PerformClick()
                               End Sub)
    End Sub

    Private Sub Choose(ByVal index As Integer)
        p.Answer(Of frmChoose)(Sub(d) CType(d.Controls("cmd" & index), Button).PerformClick())
    End Sub

    ' Answers the next input box (a plain or a history one) with text.

    ' A line graph of the tab-separated data pasted over (100,100)-(300,200), and an axis with
    ' the given ranges drawn over the same box; gives back the graph's group.
    Private Function LineGraph(ByVal data As String, ByVal x1 As String, ByVal x2 As String, ByVal y1 As String, ByVal y2 As String) As MfMake
        p.Run(Sub() Clipboard.SetText(data))
        p.Answer(Of frmFile)(Sub(d)
                                 d.chkXYPlot.Checked = True
                                 d.cmdOK.PerformClick()
                             End Sub)
        Choose(0)
        Menu(p, "MenuData_Paste")
        Drag(p, 100, 100, 300, 200)
        Dim g = Active(p)
        p.Answer(Of frmAxis)(Sub(d)
                                 d.txtXMin.Text = x1
                                 d.txtXMax.Text = x2
                                 d.txtYMin.Text = y1
                                 d.txtYMax.Text = y2
                                 d.cmdOK.PerformClick()
                             End Sub)
        Menu(p, "MenuToolAxis")
        Drag(p, 100, 100, 300, 200)
        Menu(p, "MenuToolPointer")
        p.Run(Sub()
                  ClearSelection()
                  g.Selected = True
                  p.Main.SetMfActive(g, False)
              End Sub)
        Return g
    End Function

    <Fact>
    Public Sub FunctionRangeAndParameters()
        ' 2x^2+1 for x from 0 to 2 in 5 points over (100,100)-(300,200): 100 px per X unit and
        ' 12.5 per Y unit
        p.Answer(Of frmFunc2)(Sub(d)
                                  d.txtXFunc.Text = "a*x^2+b"
                                  d.txtLoop.Text = "{a=2:b=1}"
                                  d.txtMin.Text = "0"
                                  d.txtMax.Text = "2"
                                  d.txtPoints.Text = "5"
                                  d.cmdOK.PerformClick()
                              End Sub)
        Menu(p, "MenuToolFunc1")
        Drag(p, 100, 100, 300, 200)
        Menu(p, "MenuToolPointer")
        Dim f = Active(p)
        OK()
        Menu(p, "MenuData_CopyParam")
        Assert.Equal("2" & vbCrLf & "1" & vbCrLf, p.Run(Function() Clipboard.GetText()))
        ' from -2 to 2 on the same scale: Y 9, 3, 1, 3, 9
        AnswerInput(p, "-2, 2, 5")
        Menu(p, "MenuData_SetRange")
        Dim fl = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim zx = CType(GetType(MfMake).GetField("zpx", fl).GetValue(f), Single()), zy = CType(GetType(MfMake).GetField("zpy", fl).GetValue(f), Single())
        Assert.Equal("-100,100 0,175 100,200 200,175 300,100", String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) zx(i) & "," & zy(i))))
    End Sub

    <Fact>
    Public Sub FitDataCommentVariablesFOfXAndRSquared()
        ' (0,1) (1,4) (2,5): least squares a = 2, b = 4/3; residuals -1/3, 2/3, -1/3 give
        ' SSres 2/3, SStot 78/9, r2 = 12/13
        Dim data = "0" & vbTab & "1" & vbCrLf & "1" & vbTab & "4" & vbCrLf & "2" & vbTab & "5"
        AnswerLinearFit(p, data)
        OK()
        Menu(p, "MenuToolFunc1")
        Drag(p, 350, 100, 550, 200)
        Menu(p, "MenuToolPointer")
        Dim f = Active(p)
        Dim g = LineGraph(data, "0", "2", "1", "5")
        p.Run(Sub()
                  g.Selected = False
                  f.Selected = True
                  p.Main.SetMfActive(f, False)
              End Sub)
        ' the data back on the function's scale: Y 4/3..16/3 over 200..100
        OK()
        Menu(p, "MenuData_Restore")
        Assert.Equal("350,208.333 450,133.333 550,108.333", Pts(Active(p)))
        p.Run(Sub()
                  ClearSelection()
                  g.Selected = True
                  f.Selected = True
              End Sub)
        ' a notice on reading the points back through the axis, then the result
        OK(2)
        Menu(p, "MenuData_FuncRsq")
        Assert.Equal("r2" & vbTab & "0.923077" & vbCrLf & "n" & vbTab & "3" & vbCrLf & "残差平方和" & vbTab & "0.666667" & vbCrLf, p.Run(Function() Clipboard.GetText()))
        p.Run(Sub()
                  g.Selected = False
                  p.Main.SetMfActive(f, False)
              End Sub)
        OK()
        AnswerInput(p, "a,b")
        Menu(p, "MenuData_CopyComment")
        Assert.Equal("2" & vbCrLf & "1.333333" & vbCrLf, p.Run(Function() Clipboard.GetText()))
        p.Run(Sub() Clipboard.SetText("3" & vbCrLf))
        Menu(p, "MenuData_FuncY")
        Assert.Equal("3" & vbTab & "7.333333" & vbCrLf, p.Run(Function() Clipboard.GetText()))
    End Sub

    <Fact>
    Public Sub SwapXYTransformXAndYAndRemap()
        ' (0,0) (5,10) (10,20) on X 0..10 and Y 0..20: 20 px per X unit, 5 per Y unit
        Dim g = LineGraph("0" & vbTab & "0" & vbCrLf & "5" & vbTab & "10" & vbCrLf & "10" & vbTab & "20", "0", "10", "0", "20")
        Dim l = p.Run(Function() CType(g.Children.Item(1), MfMake))
        OK()
        Menu(p, "MenuData_SwapXY")
        Assert.Equal("100,200 300,175 500,150", Pts(l))
        AnswerInput(p, "X+1")
        Menu(p, "MenuData_ConvX")
        Assert.Equal("120,200 320,175 520,150", Pts(l))
        AnswerInput(p, "Y*2")
        Menu(p, "MenuData_ConvY")
        Assert.Equal("120,200 320,150 520,100", Pts(l))
        ' (1,0) (11,10) (21,20) on the axis' scale shown again on X 0..20 and Y 0..40
        Choose(0)
        p.Answer(Of frmMsgBox)(Sub(m)
                                   m.Enabled = True
                                   m.cmdYes.PerformClick()
                               End Sub)
        p.Answer(Of frmMapData)(Sub(d)
                                    d.txtLimX2A.Text = "20"
                                    d.txtLimY2A.Text = "40"
                                    d.cmdOK.PerformClick()
                                End Sub)
        Menu(p, "MenuData_Mapping")
        Assert.Equal("110,200 210,175 310,150", Pts(l))
    End Sub

    <Fact>
    Public Sub ConnectLinesAndCentresAndTrace()
        Line(10, 10, 50, 10)
        Line(52, 10, 90, 30)
        ' joined by distance (limit 5): the second line's start moves onto the first one's end
        p.Answer(Of frmLineConnect)(Sub(d)
                                        d.optByDistance.Checked = True
                                        d.cmdOK.PerformClick()
                                    End Sub)
        Menu(p, "MenuConnectLines")
        Assert.Equal({"10,10 50,10 90,30"}, PageLines())
        ' centres of the joined line (50,20) and of a new one (150,80)
        Line(100, 60, 200, 100)
        Menu(p, "MenuConnectCenters")
        Assert.Equal("50,20 150,80", Pts(Active(p)))
        ' traced from one clicked point of a 3-pixel line (100,100)-(300,150): Y = 100 + (X - 100) / 4
        NewDocument(p)
        Dim t = Line(100, 100, 300, 150)
        p.Run(Sub()
                  t.LineWidth = 3
                  ClearSelection()
                  p.Main.Redraw(False)
              End Sub)
        Choose(1)
        Menu(p, "MenuTraceCanvas")
        Click(p, 200, 125)
        Dim traced = Figures(p).Last(Function(m) m.FigType = FigTypeConstants.FIG_LINE)
        Dim xy = p.Run(Function() Enumerable.Range(0, traced.DataCount).Select(Function(i) New PointF(traced(i), traced.DataY(i))).ToArray())
        Assert.True(xy.Length > 190 AndAlso xy.First().X <= 100 AndAlso xy.Last().X >= 300)
        Assert.All(xy.Where(Function(q) q.X >= 105 AndAlso q.X <= 295), Sub(q) Assert.InRange(q.Y, 99 + (q.X - 100) / 4, 101 + (q.X - 100) / 4))
    End Sub

    <Fact>
    Public Sub TraceOfTheSelectionAloneGivesBackTheOtherObjectsWhenCancelled()
        Dim a = Line(10, 10, 50, 10)
        Line(10, 50, 90, 30)
        p.Run(Sub() a.Selected = False)
        ' only the selected line shown, a range dragged, the trace dialog cancelled
        p.Answer(Of frmChoose)(Sub(d)
                                   CType(d.Controls("Check1"), CheckBox).Checked = True
                                   CType(d.Controls("cmd0"), Button).PerformClick()
                               End Sub)
        Menu(p, "MenuTraceCanvas")
        p.Answer(Of frmGetTimeSeries)(Sub(d) d.cmdCancel.PerformClick())
        Drag(p, 100, 100, 200, 200)
        Assert.Equal({"10,10 50,10", "10,50 90,30"}, PageLines())
    End Sub

    <Fact>
    Public Sub EqualSpacingUnifyXDecimateInterpolateAndSnap()
        Dim a = Line(0, 10, 5, 20, 20, 30, 30, 40, 40, 50)
        ' X from 0 to 40 in 4 equal steps, Y kept
        Choose(0)
        Menu(p, "MenuEqualAxisX")
        Assert.Equal("0,10 10,20 20,30 30,40 40,50", Pts(a))
        ' both lines' X to their mean (first ones 0 and 2 give 1); the shift of 1 is confirmed
        Dim b = Line(2, 0, 12, 0, 22, 0, 32, 10, 42, 20)
        p.Run(Sub() a.Selected = True)
        Choose(3)
        OK()
        Menu(p, "MenuUnifyX")
        Assert.Equal({"1,10 11,20 21,30 31,40 41,50", "1,0 11,0 21,0 31,10 41,20"}, {Pts(a), Pts(b)})
        ' with no change of length allowed the middle points of the two straight runs go
        p.Run(Sub() a.Selected = False)
        p.Answer(Of frmInput)(Sub(d)
                                  d.txtInput.Text = "0"
                                  d.cmdOK.PerformClick()
                              End Sub)
        OK()
        Menu(p, "MenuDecimatePoints")
        Assert.Equal("1,0 21,0 41,20", Pts(b))
        ' each segment halved, then every vertex moved to its nearest grid point
        AnswerInput(p, "2")
        Menu(p, "MenuVertexInterpolate")
        Assert.Equal("1,0 11,0 21,0 31,10 41,20", Pts(b))
        Dim g = CSng(p.Field("nGridSize"))
        Dim snap = Function(v As Single) g * Math.Floor((v + g / 2) / g)
        OK()
        Menu(p, "MenuAlignToGrid")
        Assert.Equal(String.Join(" ", {1, 11, 21, 31, 41}.Zip({0, 0, 0, 10, 20}, Function(x, y) snap(x) & "," & snap(y))), Pts(b))
    End Sub

    <Fact>
    Public Sub MeanAndErrorOfYAndOfXY()
        ' Y: two lines 4 apart, mean +- SD: SD = sqrt(8 / 1) = 2.828 about the means 12 and 22
        Line(0, 10, 10, 20)
        Line(0, 14, 10, 24)
        p.Answer(Of frmMeanSD)(Sub(d)
                                   d.chkOrgObject.Checked = False
                                   d.optMode_MeanSD.Checked = True
                                   d.chkErrorBar.Checked = False
                                   d.cmdOK.PerformClick()
                               End Sub)
        OK()
        Menu(p, "MenuMeanSDY")
        Dim lo = Math.Round(12 - Math.Sqrt(8), 3), hi = Math.Round(12 + Math.Sqrt(8), 3)
        Assert.Equal({"0," & lo & " 10," & (lo + 10), "0," & hi & " 10," & (hi + 10), "0,12 10,22"}, PageLines())
        ' XY: (0,0)-(10,10) and (2,4)-(12,14), mean +- SDn: means (1,2) and (11,12), SDn 1 in X and 2 in Y
        NewDocument(p)
        Line(0, 0, 10, 10)
        Line(2, 4, 12, 14)
        p.Answer(Of frmMeanSDXY)(Sub(d)
                                     d.optMode_MeanSDn.Checked = True
                                     d.cmdOK.PerformClick()
                                 End Sub)
        OK()
        Menu(p, "MenuMeanSDXY")
        Dim lines = Figures(p).Where(Function(m) m.FigType = FigTypeConstants.FIG_LINE).Select(Function(m) Pts(m)).ToArray()
        Assert.Equal({"1,0 1,4", "0,2 2,2", "11,10 11,14", "10,12 12,12", "1,2 11,12"}, lines)
    End Sub
End Class
