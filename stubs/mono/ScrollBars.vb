' Stand-in for a window's standard scroll bars (user32's SetScrollInfo/ShowScrollBar, WM_HSCROLL
' and WM_VSCROLL) under Mono, part of stubs/win32 (glue for Mono). Mono's windows have none:
' libwin32.so keeps the range, page and position and calls Show through Mono's embedding API
' (window.c). Show gives the Panel with that handle (the drawing area, the thumbnail strip, the
' folder view; not the worksheet's own grid control) a Mono HScrollBar/VScrollBar along its
' bottom/right inner edge, over the client area, shown while there is something to scroll
' (disabled where SIF_DISABLENOSCROLL keeps it). When the user moves one, the thumb's place becomes GetScrollInfo's
' nTrackPos and the control's Scroll event is raised with the SB_ code's ScrollEventType, as
' WM_HSCROLL/WM_VSCROLL raise it on Windows; the bar then shows the position the program set.
' The program never calls it; off Mono user32's own scroll bars are used.
Option Strict On
Option Explicit On

Imports System.Reflection

Friend NotInheritable Class NativeScrollBars
    Private Declare Sub w32_scroll_track Lib "user32" (ByVal hwnd As Integer, ByVal bar As Integer, ByVal pos As Integer)

    Private Shared ReadOnly OnScroll As MethodInfo = GetType(ScrollableControl).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance)
    ' per control: SB_HORZ's and SB_VERT's bar
    Private Shared ReadOnly Bars As New Dictionary(Of Control, ScrollBar())

    ''' <summary>Called by libwin32.so after SetScrollInfo and ShowScrollBar.</summary>
    Public Shared Sub Show(ByVal hwnd As Integer, ByVal bar As Integer, ByVal min As Integer, ByVal max As Integer, ByVal page As Integer, ByVal pos As Integer, ByVal visible As Integer, ByVal enabled As Integer)
        Dim c = TryCast(Control.FromHandle(New IntPtr(hwnd)), Panel)
        If c Is Nothing OrElse bar < 0 OrElse bar > 1 Then Return
        Dim pair As ScrollBar() = Nothing
        If Not Bars.TryGetValue(c, pair) Then
            If visible = 0 Then Return
            pair = New ScrollBar() {New HBar(), New VBar()}
            For Each b In pair
                b.Visible = False
                AddHandler b.Scroll, AddressOf Moved
                c.Controls.Add(b)
            Next
            Bars.Add(c, pair)
            AddHandler c.ClientSizeChanged, Sub(s, e) Place(c, pair)
            AddHandler c.Disposed, Sub(s, e) Bars.Remove(c)
        End If
        Dim sb = pair(bar)
        If max < min Then max = min
        sb.Minimum = Math.Min(min, sb.Maximum)
        sb.Maximum = max
        sb.Minimum = min
        sb.LargeChange = Math.Max(page, 1)
        sb.Value = Math.Max(min, Math.Min(pos, max))
        sb.Enabled = enabled <> 0
        If (visible <> 0) <> (sb.Tag IsNot Nothing) Then
            sb.Tag = If(visible <> 0, sb, Nothing)
            Place(c, pair)
        End If
        ' over the children the program brings to the front (picCanvas2 while zooming)
        If sb.Tag IsNot Nothing AndAlso c.Controls.GetChildIndex(sb) > 1 Then sb.BringToFront()
    End Sub

    ' the shown bars (Tag set) along the bottom and right edges of the client area
    Private Shared Sub Place(ByVal c As Control, ByVal pair As ScrollBar())
        Dim h = pair(0), v = pair(1), cs = c.ClientSize
        Dim hOn = h.Tag IsNot Nothing, vOn = v.Tag IsNot Nothing
        h.SetBounds(0, cs.Height - h.Height, cs.Width - If(vOn, v.Width, 0), h.Height)
        v.SetBounds(cs.Width - v.Width, 0, v.Width, cs.Height - If(hOn, h.Height, 0))
        h.Visible = hOn
        v.Visible = vOn
        If hOn Then h.BringToFront()
        If vOn Then v.BringToFront()
    End Sub

    ' the user moved a bar: the control's Scroll event, as WM_HSCROLL/WM_VSCROLL with that SB_ code
    Private Shared Sub Moved(ByVal sender As Object, ByVal e As ScrollEventArgs)
        Dim sb = DirectCast(sender, ScrollBar)
        Dim c = TryCast(sb.Parent, ScrollableControl)
        If c Is Nothing Then Return
        Dim bar = If(TypeOf sb Is VScrollBar, 1, 0)
        If e.Type = ScrollEventType.ThumbTrack OrElse e.Type = ScrollEventType.ThumbPosition Then
            w32_scroll_track(c.Handle.ToInt32(), bar, e.NewValue)
        End If
        OnScroll.Invoke(c, New Object() {New ScrollEventArgs(e.Type, sb.Value, e.NewValue, If(bar = 0, ScrollOrientation.HorizontalScroll, ScrollOrientation.VerticalScroll))})
        e.NewValue = sb.Value
    End Sub

    ' a window's scroll bars take no focus
    Private NotInheritable Class HBar
        Inherits HScrollBar
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class

    Private NotInheritable Class VBar
        Inherits VScrollBar
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class
End Class
