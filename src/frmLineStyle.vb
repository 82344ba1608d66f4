''' <summary>
''' Dialog for choosing a line's style, width, pitch and colour. The constructor fills the three
''' lists, and the Load handler removes one item from the window's system menu. ShowDialog_Renamed
''' places the form just below the bottom-left corner of another window's client area and loads the
''' current values. It then shows the form modally and writes the chosen values back through its
''' ByRef parameters.
''' </summary>
Public Class frmLineStyle

    Public Centered As Boolean

    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As Integer, ByVal bRevert As Integer) As Integer

    Private Declare Function DeleteMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal nFlag As Integer) As Integer

    Private Sub cmbStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbStyle.DrawItem
        ' Indexes follow the order in which New adds the five styles, so both lists must change
        ' together.
        Select Case e.Index
            Case 0
                DrawButtonImage(e, My.Resources.LS_SOLID, Color.White)
            Case 1
                DrawButtonImage(e, My.Resources.LS_DASH, Color.White)
            Case 2
                DrawButtonImage(e, My.Resources.LS_DOT, Color.White)
            Case 3
                DrawButtonImage(e, My.Resources.LS_DASHDOT, Color.White)
            Case 4
                DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, Color.White)
        End Select
    End Sub

    Sub ShowDialog_Renamed(ByRef fmOwner As System.Windows.Forms.Form, ByVal hWndPos As Integer, ByRef ls As Integer, ByRef lw As Single, ByRef lp As Single, ByRef lc As Integer)
        Dim dummy(3), dummy2(1), x, y As Integer

        ' GetClientRect fills dummy(0..3) as left, top, right, bottom. Each ClientToScreen call
        ' converts one corner pair in place to screen coordinates.
        GetClientRect(hWndPos, dummy(0)) : ClientToScreen(hWndPos, dummy(0))
        ClientToScreen(hWndPos, dummy(2))
        ' Clamps the form to the primary screen, e.g. with a 1024-wide screen, x=900 and
        ' Width=300, x becomes 724.
        x = dummy(0) : y = dummy(3) : If x + Me.Width > Screen.PrimaryScreen.Bounds.Width Then x = Screen.PrimaryScreen.Bounds.Width - Me.Width
        If y + Me.Height > Screen.PrimaryScreen.Bounds.Height Then y = Screen.PrimaryScreen.Bounds.Height - Me.Height
        SetBounds(x, y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        cmbStyle.SelectedIndex = ls
        ' The leading space matches the " 1"-style list items.
        cmbWidth.Text = " " & lw
        cmbPitch.SelectedIndex = ChooseRevSafe(3, lp, 0.7, 1, 1.5, 2, 3)
        ' An incoming -1 reaches the colour button as 0.
        If lc = -1 Then lc = 0
        ColButton1.Color2 = lc

        Me.ShowDialog(fmOwner)

        ls = cmbStyle.SelectedIndex
        lw = Eval(cmbWidth.Text).Real
        ' Choose is 1-based, hence +1. Index 0 gives 0.7 and index 4 gives 3, matching the
        ' narrow-to-wide labels.
        lp = Choose(cmbPitch.SelectedIndex + 1, 0.7, 1, 1.5, 2, 3)
        lc = ColButton1.Color2
    End Sub

    Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        With cmbStyle
            .Items.Add(LineStyleConstants.Solid)
            .Items.Add(LineStyleConstants.Dash)
            .Items.Add(LineStyleConstants.Dot)
            .Items.Add(LineStyleConstants.DashDot)
            .Items.Add(LineStyleConstants.DashDotDot)
            .SelectedIndex = 0
        End With
        With cmbWidth
            .Items.Add(" 0.5") : .Items.Add(" 1")
            .Items.Add(" 1.5") : .Items.Add(" 2")
            .Items.Add(" 3") : .Items.Add(" 4")
            .SelectedIndex = 1
        End With
        With cmbPitch
            .Items.Add("もっと狭く") : .Items.Add("狭く")
            .Items.Add("やや狭く") : .Items.Add("標準")
            .Items.Add("広く") : .SelectedIndex = 1
        End With
    End Sub

    Private Sub frmLineStyle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DeleteMenu(GetSystemMenu(Me.Handle.ToInt32, 0), &HF010, 0)
    End Sub

End Class
