Imports MetafileComposer

''' <summary>
''' The program's own start: My.Application runs Startup (the evaluator check), creates frmMain
''' as its main form and runs its Load; the window then shows with its menus.
''' </summary>
<Collection("program")>
Public Class StartTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    <Fact>
    Public Sub StartShowsTheMainWindowWithItsMenus()
        Assert.Null(p.StartFailure)
        Assert.NotNull(p.Main)
        Dim menus = p.Run(Function() p.Main.MenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToList())
        Assert.True(modMain.pubFormLoaded, "Load did not finish")
        Assert.Equal(12, menus.Count)
        Assert.StartsWith("ファイル", menus(0))
        Assert.True(p.Run(Function() p.Main.ToolStrip1.Visible AndAlso p.Main.StatusStrip1.Visible AndAlso p.Main.picCanvas.Visible))
    End Sub

End Class
