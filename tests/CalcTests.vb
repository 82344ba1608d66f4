Imports MetafileComposer

<Assembly: Dialogs.StuckPerTest>

''' <summary>
''' The formula evaluator as the program uses it: function plots through the Function tool and
''' frmFunc2, numeric fields that take expressions, fits (frmLinReg, frmLeastSq), spell check.
''' </summary>
<Collection("program")>
Public Class CalcTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    ''' <summary>A new empty page, then the given tool dragged over the canvas from (x1,y1) to (x2,y2).</summary>
    Private Sub DragTool(ByVal tool As ToolStripMenuItem, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim raise = Sub(name As String, x As Integer, y As Integer)
                        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p.Main.picCanvas, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
                    End Sub
        p.Run(Sub()
                  p.Main.bEditFlag = False
                  p.Main.MenuNew.PerformClick()
                  tool.PerformClick()
                  raise("OnMouseDown", x1, y1)
                  raise("OnMouseMove", x2, y2)
                  raise("OnMouseUp", x2, y2)
              End Sub)
    End Sub

    ''' <summary>The figure's computed outline (its private zpx/zpy), as the canvas draws it.</summary>
    Private Function Outline(ByVal m As MfMake) As PointF()
        Dim f = Function(n As String) CType(GetType(MfMake).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(m), Single())
        Return p.Run(Function() Enumerable.Range(0, m.GetZnCount()).Select(Function(i) New PointF(f("zpx")(i), f("zpy")(i))).ToArray())
    End Function

    <Fact>
    Public Sub FunctionToolPlotsTheCurveOfTheFormula()
        p.Answer(Of frmFunc2)(Sub(d)
                                  d.txtXFunc.Text = "sin(x)*x^2"
                                  d.txtMin.Text = "0"
                                  d.txtMax.Text = "2*pi"
                                  d.txtPoints.Text = "50"
                                  d.cmdOK.PerformClick()
                              End Sub)
        DragTool(p.Main.MenuToolFunc1, 100, 100, 300, 200)
        Assert.Equal(FigTypeConstants.FIG_FUNC1, p.Run(Function() modMain.MfActive.FigType))
        Dim pts = Outline(p.Run(Function() modMain.MfActive))
        ' x from 0 to 2*pi spans the dragged width; y is scaled to the curve's own range.
        Dim f = Function(x As Double) Math.Sin(x) * x * x
        Dim xs = Enumerable.Range(0, 50).Select(Function(i) i * 2 * Math.PI / 49).ToArray()
        Dim fmax = xs.Max(f), fmin = xs.Min(f)
        Assert.True(pts.Length >= 50)
        For i = 0 To 49
            Assert.Equal(100 + 200 * i / 49, pts(i).X, 2)
            Assert.Equal(100 + 100 * (fmax - f(xs(i))) / (fmax - fmin), pts(i).Y, 2)
        Next
    End Sub

    <Fact>
    Public Sub AWrongExpressionInANumericFieldGivesTheErrorMessage()
        Dim shown As Boolean, stillOpen As Boolean
        p.Answer(Of frmFunc2)(Sub(d)
                                  d.txtXFunc.Text = "x"
                                  d.txtMin.Text = "0"
                                  d.txtMax.Text = "2*pi+"
                                  Answer(Of frmMsgBox)(p, Sub(m)
                                                           shown = True
                                                           m.cmdOK.PerformClick()
                                                       End Sub)
                                  d.cmdOK.PerformClick()
                                  stillOpen = d.Visible
                                  d.cmdCancel.PerformClick()
                              End Sub)
        DragTool(p.Main.MenuToolFunc1, 100, 100, 300, 200)
        Assert.Equal(0, Stuck)
        Assert.True(shown)
        Assert.True(stillOpen)
        Assert.Null(p.Run(Function() modMain.MfActive))
    End Sub

    <Fact>
    Public Sub CalculatorShowsTheMessageOfABadExpression()
        Menu(p, "MenuCalculator")
        Dim shown As String = Nothing
        Dim text = p.Run(Function()
                             ' the evaluator's own message box (Mono's MessageBoxForm), answered with its OK button
                             Dim tm As New Timer With {.Interval = 100}
                             AddHandler tm.Tick, Sub()
                                                     Dim b = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm")
                                                     If b Is Nothing Then Return
                                                     tm.Dispose()
                                                     shown = CStr(b.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(b))
                                                     b.Controls.OfType(Of Button)().First(Function(x) x.Text = "OK").PerformClick()
                                                 End Sub
                             tm.Start()
                             Dim f = Application.OpenForms.OfType(Of frmCalc)().First()
                             f.txtCalc.Text = "1+"
                             f.cmdCalc.PerformClick()
                             Dim r = f.txtCalc.Text
                             f.Hide()
                             Return r
                         End Function)
        Assert.StartsWith("構文エラー", shown)
        Assert.Equal("1+", text)
    End Sub

    ''' <summary>
    ''' The implicit function x = 1 over 0..2 × 0..2, with the curve's own range: its lines all
    ''' lie at x = 1, so the x range is empty and no line is drawn, but the new figure takes its
    ''' place holder's place on the page.
    ''' </summary>
    <Fact>
    Public Sub ImplicitFunctionOfAVerticalLineKeepsItsFigure()
        p.Answer(Of frmFuncImp)(Sub(d)
                                    d.txtFuncXY.Text = "x=1"
                                    d.txtMinX.Text = "0"
                                    d.txtMaxX.Text = "2"
                                    d.txtMinY.Text = "0"
                                    d.txtMaxY.Text = "2"
                                    d.txtPoints.Text = "10"
                                    d.cmdOK.PerformClick()
                                End Sub)
        DragTool(p.Main.MenuToolFuncImp, 100, 100, 300, 200)
        Assert.True(p.Run(Function() modMain.MfCollection(modMain.MfPage).Exists(modMain.MfActive)))
        Assert.Equal(1, p.Run(Function() modMain.MfCollection(modMain.MfPage).Count()))
    End Sub

End Class

''' <summary>
''' Like p.Answer, but answers only once the dialog takes input, as a user's click needs; one
''' that stays disabled is dismissed after two seconds and counted in Stuck.
''' </summary>
Friend Module Dialogs
    Friend Stuck As Integer

    ''' <summary>Stuck counts the dialogs of one test: it is set back to 0 before each test.</summary>
    <AttributeUsage(AttributeTargets.Assembly)>
    Friend Class StuckPerTest
        Inherits Xunit.Sdk.BeforeAfterTestAttribute
        Public Overrides Sub Before(ByVal methodUnderTest As Reflection.MethodInfo)
            Stuck = 0
        End Sub
    End Class

    Friend Sub Answer(Of TForm As Form)(ByVal p As ProgramFixture, ByVal answer As Action(Of TForm))
        p.Answer(Of TForm)(Sub(f)
                               Dim n = 0, tm As New Timer With {.Interval = 100}
                               AddHandler tm.Tick, Sub()
                                                       n += 1
                                                       If Not f.Enabled AndAlso n < 20 Then Return
                                                       tm.Stop()
                                                       tm.Dispose()
                                                       If f.Enabled Then answer(f) Else Stuck += 1 : f.DialogResult = DialogResult.Cancel
                                                   End Sub
                               tm.Start()
                           End Sub)
    End Sub

    ''' <summary>Answers the next input box (frmInput, in its text or its list mode) with text.</summary>
    Friend Sub AnswerInput(ByVal p As ProgramFixture, ByVal text As String)
        p.Answer(Of frmInput)(Sub(d)
                                  d.txtInput.Text = text
                                  d.cmbInput.Text = text
                                  d.cmdOK.PerformClick()
                              End Sub)
    End Sub

    ''' <summary>
    ''' Puts tab-separated data on the clipboard and answers the function dialog's next showing
    ''' with its least-squares line y = a + bx (frmLinReg); the fit's message box is the caller's.
    ''' </summary>
    Friend Sub AnswerLinearFit(ByVal p As ProgramFixture, ByVal data As String)
        p.Run(Sub() Clipboard.SetText(data))
        p.Answer(Of frmFunc2)(Sub(d)
                                  Answer(Of frmLinReg)(p, Sub(r)
                                                              r.optEquation_0.Checked = True
                                                              r.cmdOK.PerformClick()
                                                          End Sub)
                                  d.PopupMenuLeastSquare.PerformClick()
                                  d.cmdOK.PerformClick()
                              End Sub)
    End Sub
End Module
