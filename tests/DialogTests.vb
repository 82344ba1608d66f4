Imports MetafileComposer

<Collection("program")>
Public Class DialogTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    <Fact>
    Public Sub ProbeForms()
        Dim log As New System.Text.StringBuilder
        Dim cur As Form = Nothing
        p.Run(Sub()
                  Dim tm As New System.Windows.Forms.Timer With {.Interval = 300}
                  AddHandler tm.Tick, Sub(s, e)
                                          For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                              If f IsNot p.Main AndAlso f IsNot cur AndAlso f.Visible AndAlso f.Modal Then
                                                  log.AppendLine("   modal " & f.GetType().Name & " " & f.Text & " / " & String.Join("|", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                                  f.Close()
                                              End If
                                          Next
                                      End Sub
                  tm.Start()
              End Sub)
        For Each t In GetType(frmMain).Assembly.GetTypes().Where(Function(x) GetType(Form).IsAssignableFrom(x) AndAlso Not x.IsAbstract AndAlso x IsNot GetType(frmMain)).OrderBy(Function(x) x.Name)
            Dim tt = t
            Console.Error.WriteLine("FORM " & tt.Name)
            Try
                p.Run(Sub()
                          Dim f = CType(Activator.CreateInstance(tt), Form)
                          cur = f
                          f.Show()
                          f.Close()
                          f.Dispose()
                      End Sub)
                log.AppendLine("OK " & tt.Name)
            Catch ex As Exception
                log.AppendLine("FAIL " & tt.Name & ": " & ex.GetBaseException().GetType().Name & ": " & ex.GetBaseException().Message & " @ " & ex.GetBaseException().StackTrace?.Split(ChrW(10)).FirstOrDefault())
            End Try
            IO.File.WriteAllText("/tmp/tdialogs/probe.txt", log.ToString())
        Next
    End Sub
End Class
