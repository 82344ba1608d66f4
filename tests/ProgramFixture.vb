Imports System.Threading
Imports MetafileComposer

''' <summary>
''' Starts the program once for the tests the way it starts itself (My.Application.Run: Startup,
''' frmMain, Load) on its own STA thread, and runs test code on that thread.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    Friend Main As frmMain
    Public StartFailure As Exception
    Private ReadOnly ui As Thread

    Public Sub New()
        Dim ready As New ManualResetEvent(False)
        ui = New Thread(
            Sub()
                Try
                    Dim app = MetafileComposer.My.MyProject.Application
                    AddHandler app.UnhandledException,
                        Sub(s, e)
                            If StartFailure Is Nothing Then StartFailure = e.Exception
                            e.ExitApplication = Main Is Nothing
                        End Sub
                    ' Mono's Run reads the process's own command line (the test host's), so the
                    ' program is given an empty one, as Run(args) does on .NET.
                    GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(app, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
                    AddHandler Application.Idle,
                        Sub(s, e)
                            If Main Is Nothing Then
                                Dim f = Application.OpenForms.OfType(Of frmMain)().FirstOrDefault()
                                If f IsNot Nothing AndAlso f.Visible Then Main = f : ready.Set()
                            End If
                        End Sub
                    app.Run(New String() {})
                Catch ex As Exception
                    StartFailure = ex
                End Try
                ready.Set()
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ready.WaitOne(TimeSpan.FromMinutes(3))
    End Sub

    ''' <summary>Runs f on the program's thread and gives back its result.</summary>
    Public Function Run(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Main.Invoke(f), T)
    End Function

    Public Sub Run(ByVal a As Action)
        Main.Invoke(a)
    End Sub

    ''' <summary>
    ''' Answers the next dialog of type TForm that opens (also a modal one shown by the code that
    ''' the test runs next): when it is visible, answer runs on the program's thread.
    ''' </summary>
    Public Sub Answer(Of TForm As Form)(ByVal answer As Action(Of TForm))
        Run(Sub()
                Dim tm As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler tm.Tick,
                    Sub(s, e)
                        Dim f = Application.OpenForms.OfType(Of TForm)().FirstOrDefault(Function(x) x.Visible)
                        If f IsNot Nothing Then
                            tm.Stop()
                            tm.Dispose()
                            answer(f)
                        End If
                    End Sub
                tm.Start()
            End Sub)
    End Sub

    ''' <summary>Reads a Private or Friend member of frmMain (field or property) by name.</summary>
    Public Function Field(ByVal name As String) As Object
        Dim t = GetType(frmMain)
        Dim fi = t.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        If fi IsNot Nothing Then Return fi.GetValue(Main)
        Return t.GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Main)
    End Function

    ''' <summary>Calls a Private method of frmMain by name on the program's thread.</summary>
    Public Function CallPrivate(ByVal name As String, ParamArray args() As Object) As Object
        Dim m = GetType(frmMain).GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).First(Function(x) x.Name = name AndAlso x.GetParameters().Length >= args.Length)
        Dim full(m.GetParameters().Length - 1) As Object
        For i = 0 To full.Length - 1
            full(i) = If(i < args.Length, args(i), m.GetParameters()(i).DefaultValue)
        Next
        Return Run(Function() m.Invoke(Main, full))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Main IsNot Nothing Then
                Run(Sub()
                        Main.bEditFlag = False
                        Main.Close()
                    End Sub)
            End If
        Catch
        End Try
        ui.Join(TimeSpan.FromSeconds(30))
    End Sub
End Class

<CollectionDefinition("program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
