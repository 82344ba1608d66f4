Imports MetafileComposer

''' <summary>
''' The dialogs as the program opens them from its menus and tools, answered as a user would,
''' and the figure each one hands its values back to; every form the program opens, shown once.
''' </summary>
<Collection("program")>
Public Class DialogTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    ''' <summary>A tool of the Special-tools menu dragged over a new page; answer fills its dialog.</summary>
    Private Sub DragTool(Of TForm As Form)(ByVal tool As String, ByVal answer As Action(Of TForm))
        NewDocument(p)
        p.Run(Sub() CType(p.Field(tool), ToolStripMenuItem).PerformClick())
        p.Answer(answer)
        Drag(p, 60, 60, 300, 240)
    End Sub

    <Fact>
    Public Sub ShapeDialogChangesTheShapeAndItsText()
        NewDocument(p)
        DrawShape(p, "rect", "", New Rectangle(50, 50, 120, 80))
        Dim shown As String = Nothing
        p.Answer(Of frmFund)(Sub(d)
                                 shown = d.ComboBox1.Text
                                 d.SelectFundType("ellipse")
                                 d.txtCaption1.Text = "Hello"
                                 d.cmdOK.PerformClick()
                             End Sub)
        p.Run(Sub() p.Main.MenuConvert.PerformClick())
        Dim m = Active(p)
        Assert.Equal("四角形", shown)
        Assert.Equal("ellipse", m.FundType)
        Assert.Equal("Hello", m.Caption)
    End Sub

    <Fact>
    Public Sub ThreeDPlotDialogMakesAPlotOfTheFormula()
        DragTool(Of frmFuncXYZ)("MenuTool3Dplot", Sub(d)
                                                      d.txtXFunc.Text = "x*y"
                                                      d.cmdOK.PerformClick()
                                                  End Sub)
        Dim m = Active(p)
        Assert.Equal("threed", m.FundType)
        Assert.StartsWith("x*y", m.XFuncStr)
    End Sub

    <Fact>
    Public Sub BarGraphDialogMakesABarGraph()
        p.Answer(Of frmMsgBox)(Sub(d) d.cmdOK.PerformClick())
        DragTool(Of frmBarGraph)("MenuToolBargraph", Sub(d) d.cmdOK.PerformClick())
        Dim m = Active(p)
        Assert.Equal("bargraph", m.FundType)
    End Sub

    <Fact>
    Public Sub EchoAndAnimationDialogsSetTheActiveFigure()
        NewDocument(p)
        DrawShape(p, "rect", "", New Rectangle(50, 50, 120, 80))
        p.Answer(Of frmEcho)(Sub(d)
                                 d.txtNumEcho.Text = "3"
                                 d.txtShiftX.Text = "10"
                                 d.cmdOK.PerformClick()
                             End Sub)
        p.Run(Sub() p.Main.MenuEchoSettings.PerformClick())
        p.Answer(Of frmAnimation)(Sub(d)
                                      d.txtDelay.Text = "200"
                                      d.cmdOK.PerformClick()
                                  End Sub)
        p.Run(Sub()
                  p.Main.MenuShowCount.ShowDropDown()
                  p.Main.MenuShowCount.DropDownItems(1).PerformClick()
                  p.Main.MenuShowCount.HideDropDown()
              End Sub)
        Dim m = Active(p)
        Assert.Equal(3, m.MfHead.EchoNumEchos)
        Assert.Equal(10.0F, m.MfHead.EchoX)
        Assert.Equal(1, m.ClickCount)
        Assert.Equal(200, m.ClickTiming)
    End Sub

    ''' <summary>Forms that nothing in the program opens (JOBS.md section 6).</summary>
    Private Shared ReadOnly Unopened As String() = {"frmCalc", "frmCanvas", "frmColorTone", "frmHilight", "frmMultiCombine", "frmOLE", "frmPickup", "frmCalcTF", "frmCopyVertexData", "frmOrder", "frmPageView", "frmTFFit"}

    <Fact>
    Public Sub EveryFormTheProgramOpensShowsWithItsResources()
        Dim failed As New List(Of String)
        ' A form whose Load tells the user something (frmTableFormat without a table) gets OK.
        Dim ok As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler ok.Tick, Sub() Application.OpenForms.OfType(Of frmMsgBox)().Where(Function(d) d.Visible).ToList().ForEach(Sub(d) d.cmdOK.PerformClick())
        p.Run(Sub() ok.Start())
        For Each t In GetType(frmMain).Assembly.GetTypes().Where(Function(x) GetType(Form).IsAssignableFrom(x) AndAlso x IsNot GetType(frmMain) AndAlso Not Unopened.Contains(x.Name))
            Try
                p.Run(Sub()
                          Using f = CType(Activator.CreateInstance(t), Form)
                              f.Show()
                              f.Close()
                          End Using
                      End Sub)
            Catch ex As Exception
                failed.Add(t.Name & ": " & ex.GetBaseException().Message)
            End Try
        Next
        p.Run(Sub() ok.Dispose())
        Assert.Empty(failed)
    End Sub
    <Fact>
    Public Sub AxisDialogMakesAnAxisWithItsRanges()
        DragTool(Of frmAxis)("MenuToolAxis", Sub(d)
                                                 d.txtXMin.Text = "-5"
                                                 d.txtXMax.Text = "5"
                                                 d.cmdOK.PerformClick()
                                             End Sub)
        Dim m = Active(p)
        Assert.Equal("axis", m.FundType)
        Assert.Equal("5", m.LimX2Str)
    End Sub

End Class
