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
    Public Sub BarGraphDialogMakesABarOfTheTypedValue()
        p.Answer(Of frmMsgBox)(Sub(d) d.cmdOK.PerformClick())
        Dim dlg As frmBarGraph = Nothing, old As String() = Nothing
        DragTool(Of frmBarGraph)("MenuToolBargraph", Sub(d)
                                                         dlg = d : old = {d.txtMin.Text, d.txtMax.Text, d.txtValue.Text, d.txtSD.Text}
                                                         d.txtMin.Text = "0"
                                                         d.txtMax.Text = "10"
                                                         d.txtValue.Text = "4"
                                                         d.txtSD.Text = "1"
                                                         d.cmdOK.PerformClick()
                                                     End Sub)
        ' The dialog keeps its values for the next graph: they are put back.
        p.Run(Sub()
                  dlg.txtMin.Text = old(0) : dlg.txtMax.Text = old(1) : dlg.txtValue.Text = old(2) : dlg.txtSD.Text = old(3)
              End Sub)
        Dim m = Active(p)
        Assert.Equal("bargraph", m.FundType)
        ' 4 on 0..10 over the dragged 60..240: the bar up to 168, the error bar of 1 up to 150
        Dim kids = p.Run(Function() String.Join(" ", m.Children.Cast(Of MfMake)().Select(Function(c) c.MinX & "," & c.MinY & "-" & c.MaxX & "," & c.MaxY)))
        Assert.Equal("60,168-300,240 180,150-180,168 120,150-240,150", kids)
    End Sub

    <Fact>
    Public Sub EchoDialogSetsTheActiveFigure()
        NewDocument(p)
        DrawShape(p, "rect", "", New Rectangle(50, 50, 120, 80))
        p.Answer(Of frmEcho)(Sub(d)
                                 d.txtNumEcho.Text = "3"
                                 d.txtShiftX.Text = "10"
                                 d.cmdOK.PerformClick()
                             End Sub)
        p.Run(Sub() p.Main.MenuEchoSettings.PerformClick())
        Dim m = Active(p)
        Assert.Equal(3, m.MfHead.EchoNumEchos)
        Assert.Equal(10.0F, m.MfHead.EchoX)
    End Sub

    ''' <summary>
    ''' A group of one line whose marker has an outline 3 wide, edited as a data series and
    ''' answered OK as shown: the remade marker keeps the width 3.
    ''' </summary>
    <Fact>
    Public Sub SeriesDialogKeepsTheMarkerOutlineWidth()
        NewDocument(p)
        Dim a = p.Run(Function()
                          Dim mk As New MfMake With {.FigType = FigTypeConstants.FIG_FUNDAMENTAL, .FundType = "rect", .LineWidth = 3, .Isotropic = True, .IsLineMarker = True}
                          mk.AddData(0, 0) : mk.AddData(8, 0) : mk.AddData(8, 8) : mk.AddData(0, 8)
                          Dim line As New MfMake With {.FigType = FigTypeConstants.FIG_LINE}
                          line.AddData(50, 50) : line.AddData(150, 100)
                          Dim g As New MfMake With {.FigType = FigTypeConstants.FIG_GROUP}
                          For Each m In {mk, line, g}
                              m.CalcPoints(False)
                              AddMfItem(m)
                          Next
                          line.Children.Add(mk, Nothing, Nothing, Nothing) : mk.MfParent = line
                          g.Children.Add(line, Nothing, Nothing, Nothing) : line.MfParent = g
                          g.CalcPoints(False)
                          g.Selected = True
                          p.Main.SetMfActive(g, False)
                          Return line
                      End Function)
        p.Answer(Of frmSeries)(Sub(d) d.cmdOK.PerformClick())
        p.Run(Sub() p.Main.MenuConvert.PerformClick())
        Assert.Equal(3.0F, p.Run(Function() a.Children(1).LineWidth))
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

    ''' <summary>The message box with the retry/cancel and abort/retry/ignore sets shows OK and Cancel.</summary>
    <Fact>
    Public Sub MessageBoxWithRetryButtonsAnswersOKOrCancel()
        p.Answer(Of frmMsgBox)(Sub(d) d.cmdCancel.PerformClick())
        Dim retry = p.Run(Function() GMsgBox("?", MsgBoxStyle.RetryCancel))
        p.Answer(Of frmMsgBox)(Sub(d) d.cmdOK.PerformClick())
        Dim abort = p.Run(Function() GMsgBox("?", MsgBoxStyle.AbortRetryIgnore))
        Assert.Equal({MsgBoxResult.Cancel, MsgBoxResult.Ok}, {retry, abort})
    End Sub

End Class
