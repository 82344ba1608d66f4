Imports System.Text.RegularExpressions
Imports MetafileComposer

''' <summary>
''' Graphs, data and statistics: the 3-D plot, axis scaling, reading, pasting and
''' saving line data, Fourier series, the bisector, regression bands, the worksheet's row
''' commands and the PowerPoint export, each from its menu item, checked against a hand
''' calculation.
''' </summary>
<Collection("program")>
Public Class GraphTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-graphtests")

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        IO.Directory.CreateDirectory(dir)
        NewDocument(p)
    End Sub

    ' The worksheet is closed again (hidden, as its menu does): left open, it would be answered in
    ' place of a later test's sheet (the table tool's, WindowTests).
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub() CType(p.Field("frmDataSheet"), frmSheet)?.MenuClose.PerformClick())
    End Sub

    ''' <summary>A line through the points, put on the page and made active.</summary>
    Private Function AddLine(ParamArray xy() As Single) As MfMake
        Return p.Run(Function()
                         Dim m As New MfMake With {.FigType = FigTypeConstants.FIG_LINE}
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

    Private Function Points(ByVal m As MfMake) As String
        Return p.Run(Function() String.Join(" ", Enumerable.Range(0, m.DataCount).Select(Function(i) Math.Round(m.DataX(i), 1) & "," & Math.Round(m.DataY(i), 1))))
    End Function

    ''' <summary>Answers the input box (text or drop-down) with v.</summary>

    ''' <summary>Runs act; message boxes shown meanwhile are answered OK and counted.</summary>
    Private Function Told(ByVal act As Action) As Integer
        Dim n = 0
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each m In Application.OpenForms.OfType(Of frmMsgBox)().Where(Function(f) f.Visible).ToList()
                                    n += 1
                                    m.cmdOK.PerformClick()
                                Next
                            End Sub
        p.Run(Sub() tm.Start())
        act()
        p.Run(Sub() tm.Dispose())
        Return n
    End Function

    ''' <summary>Reads data with the data tool over (100,100)-(300,300); frmFile answered by setup.</summary>
    Private Function ReadData(ByVal menuName As String, ByVal setup As Action(Of frmFile), Optional ByVal columns As Boolean = False) As MfMake
        ' Data of several columns asks for the reading direction: columns as series.
        If columns Then p.Answer(Of frmChoose)(Sub(d) d.Controls.OfType(Of Button)().First().PerformClick())
        p.Answer(Of frmFile)(Sub(d)
                                 setup(d)
                                 d.cmdOK.PerformClick()
                             End Sub)
        Menu(p, menuName)
        Drag(p, 100, 100, 300, 300)
        Menu(p, "MenuToolPointer")
        Return Figures(p).Last(Function(m) m.NoParent)
    End Function

    Private Function Lines(ByVal g As MfMake) As List(Of MfMake)
        Return p.Run(Function() g.Children.Cast(Of MfMake)().Where(Function(m) m.FigType = FigTypeConstants.FIG_LINE).ToList())
    End Function

    ''' <summary>
    ''' z = x*y on -1..1 with a 3 x 3 mesh, drawn as a surface seen from above (azimuth 0,
    ''' elevation 90) over (60,60)-(300,240): the cube's top face fills 180 x 180 about (180,150),
    ''' so the facet of x -1..0, y -1..0 is (90,240)-(180,150); its mean z is 0.25, which the
    ''' black-to-white colour map (z -1..1) paints grey 255·(0.25+1)/2 = 159. The plot is on the
    ''' page with its tick labels.
    ''' </summary>
    <Fact>
    Public Sub ThreeDPlotDrawsTheSurfaceItsDialogAsks()
        p.Run(Sub() p.Main.MenuTool3Dplot.PerformClick())
        p.Answer(Of frmFuncXYZ)(Sub(d)
                                    d.optDataType(0).Checked = True
                                    d.chkUseData.Checked = False
                                    d.txtXFunc.Text = "x*y"
                                    d.txtMin.Text = "-1" : d.txtMax.Text = "1" : d.txtMin2.Text = "-1" : d.txtMax2.Text = "1"
                                    d.txtNumLines.Text = "3" : d.txtNumLines2.Text = "3"
                                    d.txtAzimuth.Text = "0" : d.txtElevation.Text = "90" : d.txtZoom.Text = "0"
                                    d.cmbPlotStyle.SelectedIndex = 1
                                    d.chkFillColor.Checked = False
                                    d.chkUserAxis.Checked = False
                                    d.chkUseZ.Checked = False
                                    d.cmbNumColorMap.Text = "2"
                                    d.colMap(0).Color = 0 : d.colMap(1).Color = &HFFFFFF
                                    d.chkMainAxis.Checked = True
                                    d.chkTickStrX.Checked = True
                                    d.cmdOK.PerformClick()
                                End Sub)
        Drag(p, 60, 60, 300, 240)
        Menu(p, "MenuToolPointer")
        Dim g = Figures(p).Single(Function(m) m.NoParent)
        Assert.Equal("threed", g.FundType)
        Dim kids = p.Run(Function() g.Children.Cast(Of MfMake)().ToList())
        Assert.True(p.Run(Function() kids.All(Function(c) MfCollection(MfPage).Exists(c.Key))))
        Dim facets = kids.Where(Function(c) c.FigType = FigTypeConstants.FIG_LINE AndAlso c.FillStyle = FillStyleConstants.FSSolid).ToList()
        Assert.Equal(4, facets.Count)
        Dim f = facets.Single(Function(c) Points(c).StartsWith("90,240 "))
        Assert.Equal("90,240 180,240 180,150 90,150 90,240", Points(f))
        Assert.Equal(RGB(159, 159, 159), f.FillColor)
        Assert.Equal({"-1", "0", "1"}, kids.Where(Function(c) c.FundType = "string").Select(Function(c) c.Caption).Take(3).ToArray())
    End Sub

    ''' <summary>One column pasted is plotted against the point number 0, 1, 2 over the dragged box.</summary>
    <Fact>
    Public Sub PastedColumnIsPlottedAgainstThePointNumber()
        p.Run(Sub() Clipboard.SetText("1" & vbCrLf & "4" & vbCrLf & "9" & vbCrLf))
        Dim g = ReadData("MenuData_Paste", Sub(d) d.chkUserAxis.Checked = False)
        ' X 0..2 -> 100..300, Y 1..9 -> 300..100
        Assert.Equal("100,300 200,225 300,100", Points(Lines(g).Single()))
    End Sub

    ''' <summary>Two columns read from a file with "first series is X" off: two series against 0, 1, 2.</summary>
    <Fact>
    Public Sub FileColumnsWithoutXArePlottedAgainstThePointNumber()
        Dim file = IO.Path.Combine(dir, "two.txt")
        IO.File.WriteAllText(file, "2" & vbTab & "0" & vbCrLf & "4" & vbTab & "8" & vbCrLf & "6" & vbTab & "4" & vbCrLf)
        AnswerFile(p, p.Main.OpenFileDialog1, file)
        Dim g = ReadData("MenuData_Load", Sub(d)
                                              d.chkXYPlot.Checked = False
                                              d.chkUserAxis.Checked = False
                                          End Sub, True)
        ' X 0..2 -> 100..300, Y 0..8 -> 300..100 for both series
        Assert.Equal({"100,250 200,200 300,150", "100,300 200,100 300,200"}, Lines(g).Select(Function(m) Points(m)).ToArray())
    End Sub

    ''' <summary>
    ''' A line group saved as .txt with the axis 0..2 / 1..9 given for it holds the axis values
    ''' only, and no canvas-pixel question follows.
    ''' </summary>
    <Fact>
    Public Sub GroupDataSavedWithItsAxisHoldsTheAxisValues()
        p.Run(Sub() Clipboard.SetText("0" & vbTab & "1" & vbCrLf & "1" & vbTab & "4" & vbCrLf & "2" & vbTab & "9" & vbCrLf))
        Dim g = ReadData("MenuData_Paste", Sub(d)
                                               d.chkXYPlot.Checked = True
                                               d.chkUserAxis.Checked = False
                                           End Sub, True)
        p.Run(Sub()
                  ClearSelection()
                  g.Selected = True
                  p.Main.SetMfActive(g, False)
              End Sub)
        Dim file = IO.Path.Combine(dir, "group.txt")
        IO.File.Delete(file)
        AnswerFile(p, p.Main.SaveFileDialog1, file)
        p.Answer(Of frmChoose)(Sub(d) d.Controls.OfType(Of Button)().ElementAt(1).PerformClick())
        p.Answer(Of frmSetAxis)(Sub(d)
                                    d.txtLimX1.Text = "0" : d.txtLimX2.Text = "2"
                                    d.txtLimY1.Text = "1" : d.txtLimY2.Text = "9"
                                    d.cmdOK.PerformClick()
                                End Sub)
        ' A pixel-output question, if asked, is answered OK so that it shows in the file.
        Assert.Equal(0, Told(Sub() Menu(p, "MenuData_Save")))
        Dim rows = IO.File.ReadAllLines(file).Where(Function(r) r.Length > 0).Select(Function(r) String.Join(",", r.Split(ControlChars.Tab).Select(Function(v) Math.Round(Val(v), 3)))).ToArray()
        Assert.Equal({"0,1", "1,4", "2,9"}, rows.Skip(rows.Length - 3).ToArray())
    End Sub

    ''' <summary>
    ''' An axis -5..5 both ways over (100,100)-(300,300) with the data (0,0) and (5,5) read onto it
    ''' (its scale taken), scaled by 2: the axis becomes -10..10 and (5,5) moves from the corner
    ''' (300,100) to (250,150), where 5 now is; (0,0) stays in the centre.
    ''' </summary>
    <Fact>
    Public Sub AxisScaledByTwoKeepsTheDataOnItsLabels()
        p.Run(Sub() p.Main.MenuToolAxis.PerformClick())
        p.Answer(Of frmAxis)(Sub(d)
                                 d.txtXMin.Text = "-5" : d.txtXMax.Text = "5"
                                 d.txtYMin.Text = "-5" : d.txtYMax.Text = "5"
                                 d.cmdOK.PerformClick()
                             End Sub)
        Drag(p, 100, 100, 300, 300)
        Dim ax = Active(p)
        p.Run(Sub() Clipboard.SetText("0" & vbTab & "0" & vbCrLf & "5" & vbTab & "5" & vbCrLf))
        Answer(Of frmMsgBox)(p, Sub(m) m.cmdYes.PerformClick())
        Dim g = ReadData("MenuData_Paste", (Sub(d) d.chkXYPlot.Checked = True), True)
        Assert.Equal("200,200 300,100", Points(Lines(g).Single()))
        p.Run(Sub()
                  ClearSelection()
                  ax.Selected = True
                  p.Main.SetMfActive(ax, False)
              End Sub)
        AnswerInput(p, "2")
        Answer(Of frmMsgBox)(p, Sub(m) m.cmdYes.PerformClick())
        Menu(p, "MenuGAScale")
        Assert.Equal(0, Stuck)
        Assert.Equal({"-10", "10", "-10", "10"}, p.Run(Function() {ax.LimX1Str, ax.LimX2Str, ax.LimY1Str, ax.LimY2Str}))
        Assert.Equal("200,200 250,150", Points(Lines(g).Single()))
    End Sub

    ''' <summary>
    ''' 20 points of 2 sin θ + 0.5 sin 3θ: the one-sided gains (half the amplitudes) of
    ''' harmonics 1..3 are 1, 0 and 0.25.
    ''' </summary>
    <Fact>
    Public Sub FourierGainsOfThreeHarmonics()
        Dim xy As New List(Of Single)
        For i = 0 To 19
            Dim t = 2 * Math.PI * i / 20
            xy.Add(20 + 10 * i) : xy.Add(CSng(200 + 2 * Math.Sin(t) + 0.5 * Math.Sin(3 * t)))
        Next
        AddLine(xy.ToArray())
        p.Answer(Of frmFourier)(Sub(d)
                                    d.optFrequency.Checked = True
                                    d.txtNumHarmonics.Text = "3"
                                    d.chkGain.Checked = True
                                    d.chkPhase.Checked = False
                                    d.cmdOK.PerformClick()
                                End Sub)
        Menu(p, "MenuFourier")
        Dim gains = p.Run(Function() Clipboard.GetText()).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) Val(v)).ToArray()
        Assert.Equal(3, gains.Length)
        Assert.Equal(1.0, gains(0), 3)
        Assert.Equal(0.0, gains(1), 3)
        Assert.Equal(0.25, gains(2), 3)
    End Sub

    ''' <summary>
    ''' The same 20 points with the harmonics listed as 3, 15 and -1: only 0 to 10 have a
    ''' coefficient, so harmonic 3 alone is drawn and its gain 0.25 copied.
    ''' </summary>
    <Fact>
    Public Sub FourierHarmonicsListLeavesOutThoseBeyondHalfThePoints()
        Dim xy As New List(Of Single)
        For i = 0 To 19
            Dim t = 2 * Math.PI * i / 20
            xy.Add(20 + 10 * i) : xy.Add(CSng(200 + 2 * Math.Sin(t) + 0.5 * Math.Sin(3 * t)))
        Next
        AddLine(xy.ToArray())
        p.Run(Sub() Clipboard.SetText("none"))
        Dim dlg As frmFourier = Nothing
        p.Answer(Of frmFourier)(Sub(d)
                                    dlg = d
                                    d.optHarmonics.Checked = True
                                    d.txtNumHarmonics.Text = "3,15,-1"
                                    d.chkGain.Checked = True
                                    d.chkPhase.Checked = False
                                    d.cmdOK.PerformClick()
                                End Sub)
        Menu(p, "MenuFourier")
        p.Run(Sub() dlg.optFrequency.Checked = True)
        Dim gains = p.Run(Function() Clipboard.GetText()).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(0.25, Val(gains.Single()), 3)
    End Sub

    ''' <summary>
    ''' The right angle (100,200)-(200,200)-(200,100) has the bisector y = x, which leaves the
    ''' canvas at its corner (0,0) and at the bottom edge (h,h).
    ''' </summary>
    <Fact>
    Public Sub BisectorThroughACanvasCornerCrossesTheCanvas()
        AddLine(100, 200, 200, 200, 200, 100)
        Dim shown = p.Run(Function() pubGuideShow)
        p.Run(Sub()
                  pubGuideShow = True : pubGuideX = 200 : pubGuideY = 200
              End Sub)
        ' the hint on trimming that follows
        Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
        Menu(p, "MenuBisector")
        p.Run(Sub() pubGuideShow = shown)
        Assert.Equal(0, Stuck)
        Dim h = p.Run(Function() Math.Min(CanvasWidth, CanvasHeight))
        Assert.Equal("0,0 " & h & "," & h, Points(Figures(p).Last()))
    End Sub

    ''' <summary>
    ''' Two straight-line fits of x = 0..6 (mean 3, Sxx 28, n 7), each made through the fit dialog
    ''' (its line has 2 points), selected together: each band is a ± t(0.025, 5)·s·sqrt(1/7 +
    ''' (X - 3)²/28) about its own line, and a curve. Hand calculation:
    ''' y1 = 1 3 4 7 9 11 13 gives a = 0.75, b = 2.0357, SSres = 0.8214, t·s = 2.5706·0.4053 = 1.0419;
    ''' y2 = 2 2 5 5 8 8 11 gives a = 1.3571, b = 1.5, SSres = 3.8571, t·s = 2.5706·0.8783 = 2.2578.
    ''' The ellipse of the first fit is a curve too.
    ''' </summary>
    <Fact>
    Public Sub BothRegressionFitsGetTheirOwnConfidenceBands()
        Dim ys = {New Single() {1, 3, 4, 7, 9, 11, 13}, New Single() {2, 2, 5, 5, 8, 8, 11}}
        Dim fits As New List(Of MfMake)
        For Each y In ys
            AnswerLinearFit(p, String.Join(vbCrLf, Enumerable.Range(0, 7).Select(Function(x) x & vbTab & y(x))))
            Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
            Menu(p, "MenuToolFunc1")
            Drag(p, 100, 100, 300, 300)
            fits.Add(Active(p))
        Next
        Menu(p, "MenuToolPointer")
        p.Run(Sub() fits.ForEach(Sub(f) f.Selected = True))
        Menu(p, "MenuConfInt_1")
        Dim bands = Figures(p).Where(Function(m) m.NoParent AndAlso m.FigType = FigTypeConstants.FIG_FUNC1 AndAlso m.LineStyle = LineStyleConstants.Dash).ToList()
        Assert.Equal(4, bands.Count)
        Dim expect = {New Double() {0.75, 2.0357, 1.0419}, New Double() {1.3571, 1.5, 2.2578}}
        For k = 0 To 1
            Dim m = Regex.Match(bands(2 * k).XFuncStr, "^\((.+)\)\+\((.+)\)\*X\+(.+)\*sqrt\((.+)\+\(X-\((.+)\)\)\^2/(.+)\)$")
            Assert.True(m.Success, bands(2 * k).XFuncStr)
            Dim v = Enumerable.Range(1, 6).Select(Function(i) Val(m.Groups(i).Value)).ToArray()
            Assert.Equal(expect(k)(0), v(0), 3)
            Assert.Equal(expect(k)(1), v(1), 3)
            Assert.Equal(expect(k)(2), v(2), 3)
            Assert.Equal(1 / 7, v(3), 6)
            Assert.Equal(3.0, v(4), 6)
            Assert.Equal(28.0, v(5), 6)
        Next
        ' the points drawn: a few for a fit's line, many more for a curve
        Dim drawn = Function(m As MfMake) p.Run(Function() CInt(GetType(MfMake).GetField("zn", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(m)))
        Dim line = drawn(fits(0))
        Assert.All(bands, Sub(m) Assert.True(drawn(m) > 10 * line))
        p.Run(Sub()
                  ClearSelection()
                  fits(0).Selected = True
              End Sub)
        Menu(p, "MenuConfInt_2")
        Assert.True(drawn(Active(p)) > 10 * line)
    End Sub

    ''' <summary>
    ''' In worksheet (table) mode, rows 1..6 resampled by 2 give 1.5 3.5 5.5; thinning "1,-1"
    ''' keeps 1.5 and 5.5; cutting out from row 2 leaves 5.5.
    ''' </summary>
    <Fact>
    Public Sub WorksheetModeResamplesThinsAndCutsOutRows()
        Dim sh As frmSheet = Nothing, x As XSheet = Nothing
        p.Run(Sub()
                  p.Main.MenuWorkSheet.PerformClick()
                  sh = CType(p.Field("frmDataSheet"), frmSheet)
                  x = sh.XSheet1
                  Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
                  sh.MenuModes_1.PerformClick()
                  x.Clear(6, 2, False)
                  For i = 0 To 5
                      x.CellText(i, 0) = CStr(i + 1)
                  Next
                  x.UpdateSheet()
              End Sub)
        Dim col = Function() p.Run(Function() String.Join(" ", Enumerable.Range(0, x.RowCount).Select(Function(r) x.CellTextEx(r, 0, True))))
        ' a failing command tells its error in a message box, answered and counted
        AnswerInput(p, "2")
        Assert.Equal(0, Told(Sub() p.Run(Sub() sh.MenuResampling.PerformClick())))
        Assert.Equal("1.5 3.5 5.5", col())
        AnswerInput(p, "1,-1")
        Assert.Equal(0, Told(Sub() p.Run(Sub() sh.MenuCulling.PerformClick())))
        Assert.Equal("1.5 5.5", col())
        AnswerInput(p, "2")
        Assert.Equal(0, Told(Sub() p.Run(Sub() sh.MenuSelData.PerformClick())))
        Assert.Equal("5.5", col())
        Assert.True(p.Run(Function() x.TableMode))
    End Sub

    ''' <summary>
    ''' A line (20,40)-(120,90) exported to PowerPoint reaches the new slide as a polyline
    ''' scaled by the slide's fit of the canvas.
    ''' </summary>
    <Fact>
    Public Sub PowerPointExportReceivesTheLine()
        DrawLine(p, "MenuToolLine", New Point(20, 40), New Point(120, 90))
        Menu(p, "MenuToolPointer")
        Dim pres = New ComHosts.PowerPointApplication().ActivePresentation
        Dim n0 = pres.Slides.Count
        p.Answer(Of frmChoose)(Sub(d) d.Controls.OfType(Of Button)().ElementAt(1).PerformClick())
        Menu(p, "MenuExportToPowerPoint")
        Assert.Equal(n0 + 1, pres.Slides.Count)
        Dim fl = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim items = Function(o As Object) CType(o.GetType().GetField("m_Items", fl).GetValue(o), IList)
        Dim slide = items(pres.Slides)(n0)
        Dim shape = items(CType(slide, ComHosts.PptSlide).Shapes).Cast(Of ComHosts.PptShape)().Single()
        Dim sc = p.Run(Function() Math.Min(960.0F / CanvasWidth, 540.0F / CanvasHeight))
        Assert.Equal("Freeform", shape.GetType().GetField("m_Kind", fl).GetValue(shape))
        Assert.Equal({20 * sc, 40 * sc, 100 * sc, 50 * sc}, {shape.Left, shape.Top, shape.Width, shape.Height}.Select(Function(v) CSng(Math.Round(v, 1))).ToArray(), New RoundedComparer())
    End Sub

    ''' <summary>
    ''' Distribution graphs pasted from three columns, the first one blank, on (60,60)-(100,140)
    ''' at a distance of 100%: the blank column's place stays empty and the others take the next
    ''' two places along X.
    ''' </summary>
    <Fact>
    Public Sub PastedDistributionsLeaveABlankFirstColumnsPlaceEmpty()
        Dim dlg As frmBunpuGraph = Nothing, old As Object() = Nothing
        p.Run(Sub() Clipboard.SetText(vbTab & "1" & vbTab & "2" & vbCrLf & vbTab & "3" & vbTab & "4"))
        p.Answer(Of frmBunpuGraph)(Sub(d)
                                       dlg = d : old = {d.chkPasteData.Checked, d.chkSwap.Checked, d.txtDistance.Text}
                                       d.chkPasteData.Checked = True : d.chkSwap.Checked = False : d.txtDistance.Text = "100"
                                       d.cmdOK.PerformClick()
                                   End Sub)
        p.Answer(Of frmChoose)(Sub(d) d.Controls.OfType(Of Button)().First().PerformClick())
        Menu(p, "MenuToolBunpu")
        Drag(p, 60, 60, 100, 140)
        ' The dialog keeps its settings for the next graph: they are put back.
        p.Run(Sub()
                  dlg.chkPasteData.Checked = old(0) : dlg.chkSwap.Checked = old(1) : dlg.txtDistance.Text = old(2)
              End Sub)
        Dim g = Figures(p).Last(Function(m) m.NoParent)
        Assert.Equal({"140,60", "220,60"}, p.Run(Function() g.Children.Cast(Of MfMake)().Select(Function(m) m.MinX & "," & m.MinY).ToArray()))
    End Sub

    Private Class RoundedComparer
        Implements IEqualityComparer(Of Single)
        Public Overloads Function Equals(ByVal a As Single, ByVal b As Single) As Boolean Implements IEqualityComparer(Of Single).Equals
            Return Math.Abs(a - b) < 1.5
        End Function
        Public Overloads Function GetHashCode(ByVal a As Single) As Integer Implements IEqualityComparer(Of Single).GetHashCode
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Five pasted points split cyclically into 2 series: points 0, 2, 4 and 1, 3, each point once.
    ''' </summary>
    <Fact>
    Public Sub PointsSplitCyclicallyKeepEveryPointOnce()
        Dim f As frmFile = Nothing
        p.Run(Sub() Clipboard.SetText("1" & vbCrLf & "2" & vbCrLf & "3" & vbCrLf & "4" & vbCrLf & "5" & vbCrLf))
        Try
            Dim g = ReadData("MenuData_Paste", Sub(d)
                                                   f = d
                                                   d.chkUserAxis.Checked = False
                                                   d.chkCount.Checked = True : d.txtCount.Text = "2" : d.chkSkip.Checked = True
                                               End Sub)
            ' X 0..4 -> 100..300, Y 1..5 -> 300..100
            Assert.Equal({"100,300 200,200 300,100", "150,250 250,150"}, Lines(g).Select(Function(m) Points(m)).ToArray())
        Finally
            If f IsNot Nothing Then
                p.Run(Sub()
                          f.chkCount.Checked = False : f.chkSkip.Checked = False : f.txtCount.Text = "5"
                      End Sub)
            End If
        End Try
    End Sub

    ''' <summary>A command plot whose corner-form text command has two captions shows both, without a message.</summary>
    <Fact>
    Public Sub CornerTextCommandShowsEachCaption()
        p.Answer(Of frmDrawPlot)(Sub(d)
                                     d.Command = "$TEXT 10|10|40|40|first one|50|50|90|90|second one"
                                     d.cmdOK.PerformClick()
                                 End Sub)
        Dim n = Told(Sub()
                         Menu(p, "MenuCmdPlot")
                         Drag(p, 100, 100, 300, 300)
                         Menu(p, "MenuToolPointer")
                     End Sub)
        Dim g = Figures(p).Last(Function(m) m.NoParent)
        Assert.Equal(0, n)
        Assert.Equal("first one second one", p.Run(Function() String.Join(" ", g.Children.Cast(Of MfMake)().Select(Function(c) c.Caption))))
    End Sub

    ''' <summary>
    ''' A marker with an X bar on a log axis area (UpdateCircPoint): the caller gets the marker
    ''' back, and a center at 0 is refused with the warning.
    ''' </summary>
    <Fact>
    Public Sub CircPointHandsBackItsMarkerAndRefusesZeroOnALogAxis()
        Dim make = Function(center As String)
                       Dim g As New MfMake With {.FigType = FigTypeConstants.FIG_FUNDAMENTAL, .FundType = "rect", .LogX = True, .LimX1Str = "1", .LimX2Str = "100", .LimY1Str = "0", .LimY2Str = "10",
                           .MinStr = center, .MaxStr = "10", .XFuncStr = "1|0.5", .YFuncStr = "0", .PointStr = "0", .LoopStr = "rect|1|0|0|0|0"}
                       g.SetDiagonal(100, 100, 300, 300)
                       g.CalcPoints()
                       Return g
                   End Function
        Dim mout As MfMake = Nothing
        Assert.True(p.Run(Function() UpdateCircPoint(make("10,5"), mout, False)))
        ' 10 is halfway from 1 to 100 on X (100..300), 5 halfway on Y: the marker of 10 around 200,200
        Assert.Equal("195,195-205,205", p.Run(Function() mout.MinX & "," & mout.MinY & "-" & mout.MaxX & "," & mout.MaxY))
        Dim built = True
        Assert.Equal(1, Told(Sub() built = p.Run(Function() UpdateCircPoint(make("0,5"), mout, False))))
        Assert.False(built)
    End Sub

    ''' <summary>
    ''' Gain and phase read onto an axis 1..100 / -5..5 are fitted with a model that also sets a
    ''' name ending in y: only the model's own y becomes H, and both curves are built on it.
    ''' </summary>
    <Fact>
    Public Sub TransferFunctionFitRenamesOnlyTheModelsOwnY()
        p.Run(Sub() p.Main.MenuToolAxis.PerformClick())
        p.Answer(Of frmAxis)(Sub(d)
                                 d.txtXMin.Text = "1" : d.txtXMax.Text = "100"
                                 d.txtYMin.Text = "-5" : d.txtYMax.Text = "5"
                                 d.cmdOK.PerformClick()
                             End Sub)
        Drag(p, 100, 100, 300, 300)
        Dim g = {"1" & vbTab & "1" & vbCrLf & "10" & vbTab & "0.7" & vbCrLf & "100" & vbTab & "0.1",
                 "1" & vbTab & "-0.1" & vbCrLf & "10" & vbTab & "-0.8" & vbCrLf & "100" & vbTab & "-1.5"}.Select(
            Function(data)
                p.Run(Sub() Clipboard.SetText(data))
                Answer(Of frmMsgBox)(p, Sub(m) m.cmdYes.PerformClick())
                Return ReadData("MenuData_Paste", (Sub(d) d.chkXYPlot.Checked = True), True)
            End Function).ToArray()
        p.Answer(Of frmTFFit)(Sub(d)
                                  d.txtFunction.Text = "y=P1/(1+X*P2*1j):ay=arg(y)"
                                  d.txtNumParam.Text = "2"
                                  d.txtParamInit(0).Text = "1" : d.txtParamInit(1).Text = "0.1"
                                  d.cmdFit.PerformClick()
                                  d.cmdOK.PerformClick()
                              End Sub)
        Dim recall = sTFFitRecall
        Told(Sub() p.CallPrivate("AddFunc2", g(0), g(1)))
        sTFFitRecall = recall
        Assert.Equal({"h=P1/(1+X*P2*1j):ay=arg(y):Y=abs(H)", "h=P1/(1+X*P2*1j):ay=arg(y):Y=arg(H)"},
                     Figures(p).Where(Function(m) m.FigType = FigTypeConstants.FIG_FUNC2).Select(Function(m) m.YFuncStr).ToArray())
    End Sub

    ''' <summary>The numeric check of pasted text leaves the evaluator's error messages on.</summary>
    <Fact>
    Public Sub NumericCheckOfPastedTextLeavesEvalErrorsShown()
        Assert.True(CBool(p.CallPrivate("IsTextNumeric", "1" & vbTab & "2" & vbCrLf & "3" & vbTab & "4")))
        Assert.Equal(EvalErrorMode.EEM_DefaultShow, p.Run(Function() GetEvalErrorMode()))
    End Sub

    ''' <summary>The table tool dragged over r; the worksheet is given the cells (rows of
    ''' tab-separated text) and closed with its menu. The new table is handed back.</summary>
    Private Function MakeTable(ByVal r As Rectangle, ByVal cells As String) As MfMake
        Menu(p, "MenuToolTable")
        p.Answer(Of frmTableFormat)(Sub(d) If d.Visible Then d.cmdOK.PerformClick())
        p.Answer(Of frmSheet)(Sub(s)
                                  Dim rows = Split(cells, vbLf)
                                  s.XSheet1.RowCount = rows.Length
                                  s.XSheet1.ColCount = rows.Max(Function(row) Split(row, vbTab).Length)
                                  For i = 0 To rows.Length - 1
                                      Dim c = Split(rows(i), vbTab)
                                      For j = 0 To c.Length - 1
                                          s.XSheet1(i, j) = c(j)
                                      Next
                                  Next
                                  s.MenuClose.PerformClick()
                              End Sub)
        Drag(p, r.Left, r.Top, r.Right, r.Bottom)
        Menu(p, "MenuToolPointer")
        Return Figures(p).Last(Function(m) m.FundType = "table")
    End Function

    ''' <summary>
    ''' A grouped line linked to a table, built when the table's second X, Y pair was blank: its three
    ''' points (110,280) (130,240) (140,220) are 100+10·x, 300-10·y of x, y = 1,2 3,6 4,8. With the
    ''' pair filled in as 2,4, the refresh from the old table (as the worksheet's copy to pages
    ''' does) keeps that map and adds (120,260). Data in a column and data in a row alike.
    ''' </summary>
    <Fact>
    Public Sub LinkedLineRefreshedFromItsOldTableKeepsItsMapPastABlankCell()
        Dim refresh = Function(oldCells As String, newCells As String, name As String, x As String, y As String)
                          Dim bak = MakeTable(New Rectangle(320, 40, 120, 80), oldCells)
                          Dim t = MakeTable(New Rectangle(320, 200, 120, 80), newCells)
                          Dim ln = AddLine(110, 280, 130, 240, 140, 220)
                          Return p.Run(Function()
                                           ' the line sits in a plain group, which holds no axis limits
                                           Dim g As New MfMake With {.FigType = FigTypeConstants.FIG_GROUP}
                                           g.Children.Add(ln, Nothing, Nothing, Nothing)
                                           ln.MfParent = g
                                           t.ObjectName = name
                                           ln.XFuncStr = UCase(name) & x
                                           ln.YFuncStr = UCase(name) & y
                                           ln.LinkUpdate(MfPage, Nothing, bak)
                                           Return String.Join(" ", Enumerable.Range(0, ln.DataCount).Select(Function(i) Math.Round(ln.DataX(i)) & "," & Math.Round(ln.DataY(i))))
                                       End Function)
                      End Function
        Assert.Equal("110,280 120,260 130,240 140,220",
                     refresh("1" & vbTab & "2" & vbLf & vbTab & vbLf & "3" & vbTab & "6" & vbLf & "4" & vbTab & "8",
                             "1" & vbTab & "2" & vbLf & "2" & vbTab & "4" & vbLf & "3" & vbTab & "6" & vbLf & "4" & vbTab & "8", "c1", "|0|0|0|3", "|1|0|1|3"))
        Assert.Equal("110,280 120,260 130,240 140,220",
                     refresh("1" & vbTab & vbTab & "3" & vbTab & "4" & vbLf & "2" & vbTab & vbTab & "6" & vbTab & "8",
                             "1" & vbTab & "2" & vbTab & "3" & vbTab & "4" & vbLf & "2" & vbTab & "4" & vbTab & "6" & vbTab & "8", "r1", "|0|0|3|0", "|0|1|3|1"))
    End Sub

    ''' <summary>
    ''' Two function plots selected, the active one already from 0 to 2 in 5 points and the other
    ''' from 0 to 1: the range 0,2,5 entered is given to the other too.
    ''' </summary>
    <Fact>
    Public Sub SetRangeReachesTheSelectedFunctionsThatLackIt()
        Dim f As New List(Of MfMake)
        For Each max In {"2", "1"}
            p.Answer(Of frmFunc2)(Sub(d)
                                      d.txtXFunc.Text = "x^2"
                                      d.txtMin.Text = "0"
                                      d.txtMax.Text = max
                                      d.txtPoints.Text = "5"
                                      d.cmdOK.PerformClick()
                                  End Sub)
            Menu(p, "MenuToolFunc1")
            Drag(p, 100, 100 * f.Count + 100, 300, 100 * f.Count + 150)
            Menu(p, "MenuToolPointer")
            f.Add(Active(p))
        Next
        p.Run(Sub()
                  f(0).Selected = True
                  f(1).Selected = True
                  p.Main.SetMfActive(f(0), False)
              End Sub)
        AnswerInput(p, "0,2,5")
        Menu(p, "MenuData_SetRange")
        Assert.Equal({"0 2 5", "0 2 5"}, f.Select(Function(m) m.MinStr & " " & m.MaxStr & " " & m.PointStr).ToArray())
    End Sub
End Class
