Imports System.Reflection
Imports MetafileComposer

''' <summary>
''' The canvas scrolls through the scroll bars that the user sees on the drawing area:
''' the program's own Scroll handler moves the canvas to the position it sets on the bar.
''' </summary>
<Collection("program")>
Public Class ScrollTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        NewDocument(p)
    End Sub

    ' the scroll bar's own mouse handling, as a press (and drag) of the left button at x, y
    Private Sub Press(ByVal bar As ScrollBar, ByVal x As Integer, ByVal y As Integer, ByVal dx As Integer, ByVal dy As Integer)
        Dim raise = Sub(name As String, ax As Integer, ay As Integer) GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(bar, {New MouseEventArgs(MouseButtons.Left, 1, ax, ay, 0)})
        p.Run(Sub()
                  raise("OnMouseDown", x, y)
                  If dx <> 0 OrElse dy <> 0 Then raise("OnMouseMove", x + dx, y + dy)
                  raise("OnMouseUp", x + dx, y + dy)
              End Sub)
    End Sub

    <Fact>
    Public Sub TheBarsScrollTheZoomedCanvas()
        Try
            Menu(p, "PopupMenuZoom_200")
            Dim bars = p.Run(Function() p.Main.picHome.Controls.OfType(Of ScrollBar)().Where(Function(b) b.Visible).ToArray())
            Dim hb = bars.OfType(Of HScrollBar)().Single(), vb = bars.OfType(Of VScrollBar)().Single()
            Dim at = p.Run(Function() p.Main.picCanvas.Location)
            ' the bar's down arrow is one line of the program: 10 pixels
            Press(vb, vb.Width \ 2, vb.Height - 4, 0, 0)
            Assert.Equal(at.Y - 10, p.Run(Function() p.Main.picCanvas.Top))
            ' the thumb dragged 100 pixels to the left: the canvas follows the thumb's place
            Press(hb, hb.Width \ 2, hb.Height \ 2, -100, 0)
            Dim left = p.Run(Function() p.Main.picCanvas.Left)
            Assert.InRange(left, at.X + 1, 0)
            Assert.Equal(-left, p.Run(Function() hb.Value))
        Finally
            Menu(p, "PopupMenuZoom_100")
        End Try
    End Sub
End Class
