Imports MetafileComposer

''' <summary>
''' What the program does through user32 with its own windows: the calculator's text-box messages,
''' the status bar that the timer refreshes while the main window is in front, and the list of the
''' other composer windows.
''' </summary>
Friend Module MainWindowUse
    ''' <summary>
    ''' What a user's click on the main window's menu comes after: the window comes to the front
    ''' (a worksheet may be open beside it) and its timer has set the items' state (Timer1_Tick).
    ''' </summary>
    Friend Sub UserComesToTheMainWindow(ByVal p As ProgramFixture)
        p.Run(Sub() SetForegroundWindow(p.Main.Handle.ToInt32()))
        p.CallPrivate("Timer1_Tick", p.Main, EventArgs.Empty)
    End Sub
End Module

<Collection("program")>
Public Class WindowApiTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    <Fact>
    Public Sub CalculatorWritesItsResultClearsAndPastes()
        Menu(p, "MenuCalculator")
        Dim texts = p.Run(Function()
                              Dim f = Application.OpenForms.OfType(Of frmCalc)().First()
                              Dim r As New List(Of String)
                              ' the imaginary unit i after a digit; refused, it would stay in the box
                              ' (the evaluator's message box is held back meanwhile)
                              Dim mode = GetEvalErrorMode()
                              SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
                              f.txtCalc.Text = "2+3i"
                              f.cmdCalc.PerformClick()
                              SetEvalErrorMode(mode)
                              r.Add(f.txtCalc.Text)
                              f.txtCalc.Text = "1+2*3"
                              f.cmdCalc.PerformClick()
                              r.Add(f.txtCalc.Text)
                              f.cmdCopy.PerformClick()
                              f.cmdClear.PerformClick()
                              r.Add(f.txtCalc.Text)
                              f.cmdPaste.PerformClick()
                              r.Add(f.txtCalc.Text)
                              f.Hide()
                              Clipboard.Clear()
                              Return r
                          End Function)
        Assert.Equal({"2 + 3i", "7", "", "7"}, texts)
    End Sub

    <Fact>
    Public Sub StatusBarShowsThePageAfterAPageIsAdded()
        NewDocument(p)
        Menu(p, "MenuNewPage")
        p.Run(Sub() SetForegroundWindow(p.Main.Handle.ToInt32()))
        Dim sw = Stopwatch.StartNew()
        Do While p.Run(Function() p.Main.pnlPage.Text) <> "2/2ページ " AndAlso sw.ElapsedMilliseconds < 5000
            Threading.Thread.Sleep(100)
        Loop
        Assert.Equal("2/2ページ ", p.Run(Function() p.Main.pnlPage.Text))
    End Sub

    ''' <summary>A second composer started on a saved file is listed by its file and brought forward.</summary>
    <Fact>
    Public Sub WindowListSwitchesToAnotherComposer()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-windowlist.mfx")
        Dim mine = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-windowlist-own.mfx")
        NewDocument(p)
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(120, 40))
        ' saved for the other composer, then this one goes on under another name
        For Each f In {file, mine}
            p.Run(Sub()
                      pubCommonFileName = f
                      p.Main.MenuSave.PerformClick()
                  End Sub)
        Next
        Dim item = p.Main.MenuWindowList_1
        Using other = Process.Start(New ProcessStartInfo("mono", """" & GetType(frmMain).Assembly.Location & """ """ & file & """") With {.UseShellExecute = False})
            Try
                Dim sw = Stopwatch.StartNew()
                Do
                    Threading.Thread.Sleep(500)
                    p.Run(Sub()
                              p.Main.MenuOthers.ShowDropDown()
                              p.Main.MenuOthers.HideDropDown()
                          End Sub)
                Loop Until p.Run(Function() item.Available) OrElse sw.Elapsed.TotalSeconds > 90
                Assert.Equal(GetTitle(file) & " ", p.Run(Function() item.Text))
                ' this window in front first, as the program brings it (frmMain.OpenCollection.vb), then the choice
                Dim own = p.Run(Function() p.Main.Handle.ToInt32())
                p.Run(Sub() SetForegroundWindow(own))
                Assert.Equal(own, p.Run(Function() GetForegroundWindow()))
                p.Run(Sub() item.PerformClick())
                Dim front = p.Run(Function() GetForegroundWindow())
                Dim caption As New System.Text.StringBuilder(256)
                p.Run(Sub() GetWindowTextA(front, caption, 256))
                Assert.NotEqual(own, front)
                Assert.Equal(GetTitle(file) & " - メタファイルコンポーザ", caption.ToString())
            Finally
                other.Kill()
                other.WaitForExit()
                p.Run(Sub() SetForegroundWindow(p.Main.Handle.ToInt32()))
            End Try
        End Using
    End Sub
End Class
