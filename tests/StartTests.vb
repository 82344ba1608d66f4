Imports System.Threading

''' <summary>
''' The program's own start: My.MyApplication runs Startup (the evaluator check), creates frmMain
''' as its main form and runs its Load; the window then shows with its menus.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheMainWindowWithItsMenus()
        Dim menuTexts As New List(Of String)
        Dim loaded As Boolean
        Dim failure As Exception = Nothing
        Dim t As New Thread(
            Sub()
                Try
                    Dim app = MetafileComposer.My.MyProject.Application
                    AddHandler app.UnhandledException,
                        Sub(s, e)
                            failure = e.Exception
                            e.ExitApplication = True
                        End Sub
                    AddHandler Application.Idle,
                        Sub(s, e)
                            Dim f = Application.OpenForms.OfType(Of MetafileComposer.frmMain)().FirstOrDefault()
                            If f IsNot Nothing AndAlso f.Visible AndAlso menuTexts.Count = 0 Then
                                loaded = MetafileComposer.modMain.pubFormLoaded
                                For Each it As ToolStripItem In f.MenuStrip1.Items
                                    menuTexts.Add(it.Text)
                                Next
                                f.Close()
                            End If
                        End Sub
                    ' Mono's Run ignores its argument and reads the test host's own command line, so
                    ' the program is given an empty one as Run does on .NET.
                    GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(app, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
                    app.Run(New String() {})
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Assert.True(t.Join(TimeSpan.FromMinutes(3)), "the program did not close")
        Assert.Null(failure)
        Assert.True(loaded, "Load did not finish")
        Assert.Equal(12, menuTexts.Count)
        Assert.StartsWith("ファイル", menuTexts(0))
    End Sub

End Class
