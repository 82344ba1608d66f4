' A numeric spin box made of a text box and up and down buttons, where each step adds or subtracts
' SmallChange from the number in the box and clamps the result to Minimum and Maximum. A button
' press raises SpinUp or SpinDown first, so the host can take over. If the host leaves it
' unhandled, the step is applied, focus returns to the text box and Timer1 starts. After a
' five-tick delay, the timer keeps stepping in the same direction until the left mouse button is
' released. The Up and Down arrow keys move focus to neighbouring controls instead of stepping,
' and F2 opens an edit dialog whose title and prompt the host can fill in through BeginF2Edit.
Imports System.ComponentModel

Public Class SpinButton
    Inherits System.Windows.Forms.UserControl

    Public Event SpinTextChanged()
    Public Event SpinDown(ByRef bHandled As Boolean)
    Public Event SpinUp(ByRef bHandled As Boolean)
    Public Event BeginF2Edit(sender As SpinButton, ByRef WindowTitle As String, ByRef Prompt As String)
    Public Event GotFocus(sender As Object, e As EventArgs)
    Public Event MouseHover(sender As Object, e As EventArgs)

    'global member variables
    Dim vSC As Single
    ''' <summary>
    ''' Set only through SpinDisabled, which keeps the buttons' Enabled state and image keys in line
    ''' with it.
    ''' </summary>
    Dim bSD As Boolean
    ''' <summary>
    ''' Starts at 32767 from the constructor, while vMin keeps the Single default of 0. DoUp, DoDown
    ''' and Timer1_Tick all clamp to these bounds.
    ''' </summary>
    Dim vMax As Single
    Dim vMin As Single
    ''' <summary>
    ''' Raised when the text box gains focus and cleared by the next mouse down on it, so only the
    ''' first click after focusing selects all the text.
    ''' </summary>
    Dim bFocused As Boolean
    ''' <summary>
    ''' Number of timer ticks still to skip before auto-repeat begins. DoUp and DoDown reset it to
    ''' 5.
    ''' </summary>
    Dim nSpinWait As Integer
    ''' <summary>
    ''' Either +1 or -1, multiplied by vSC in Timer1_Tick so the repeat goes the same way as the
    ''' press that started it.
    ''' </summary>
    Dim nSpinDir As Integer
    Dim tts As String
    Dim m_DisableF2Edit As Boolean

    Public Property DisableF2Edit As Boolean
        Set(value As Boolean)
            m_DisableF2Edit = value
        End Set
        Get
            Return m_DisableF2Edit
        End Get
    End Property

    Property ToolTipString As String
        Get
            Return tts
        End Get
        Set(value As String)
            tts = value
        End Set
    End Property

    Property Minimum() As Single
        Set(value As Single)
            vMin = value
        End Set
        Get
            Return vMin
        End Get
    End Property

    Property Maximum() As Single
        Set(value As Single)
            vMax = value
        End Set
        Get
            Return vMax
        End Get
    End Property

    Property SmallChange() As Single
        Set(value As Single)
            vSC = value
        End Set
        Get
            Return vSC
        End Get
    End Property

    ''' <summary>
    ''' Disabling swaps both buttons to their disabled images as well as disabling them. The text
    ''' box stays editable.
    ''' </summary>
    Property SpinDisabled() As Boolean
        Set(value As Boolean)
            bSD = value
            btnUp.Enabled = Not bSD
            btnDown.Enabled = Not bSD
            If bSD Then
                btnUp.ImageKey = "ButtonUpDisabled"
                btnDown.ImageKey = "ButtonDownDisabled"
            Else
                btnUp.ImageKey = "ButtonUp"
                btnDown.ImageKey = "ButtonDown"
            End If
        End Set
        Get
            Return bSD
        End Get
    End Property

    ''' <summary>
    ''' Browsable and serialized so the designer can show and store the inner text box's text
    ''' through this control.
    ''' </summary>
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return TextBox1.Text
        End Get
        Set(Value As String)
            TextBox1.Text = Value
        End Set
    End Property

    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        bFocused = True
        RaiseEvent GotFocus(sender, e)
    End Sub

    ''' <summary>
    ''' The arrow keys navigate between controls rather than change the value. F2 is swallowed only
    ''' while F2 editing is allowed.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Down Then
            e.Handled = True
            modMain.SelectNextControl(Me)
        ElseIf e.KeyCode = Keys.Up Then
            e.Handled = True
            modMain.SelectPrevControl(Me)
        ElseIf e.KeyCode = Keys.F2 AndAlso m_DisableF2Edit = False Then
            e.Handled = True
            F2Edit()
        End If
    End Sub

    Private Sub TextBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles TextBox1.MouseDown
        If bFocused = True Then
            bFocused = False
            TextBox1.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Step defaults to 1 and the maximum to 32767. The minimum is left at 0.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        SmallChange = 1
        Maximum = 32767
    End Sub

    Private Sub btnUp_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUp.DoubleClick
        DoUp()
    End Sub

    ''' <summary>
    ''' Stepping on press rather than release lets a held button keep repeating through Timer1 until
    ''' MouseUp.
    ''' </summary>
    Private Sub btnUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnUp.MouseDown
        '23/05/2009
        '30Jun2006 One could select ENTER key and when using the ALT-1 or using the PROGRAMMED
        'INCREMENTING UP/DOWN in a FORM_LOAD/FORM_ACTIVATE EVENT by selecting the INCREMENT at
        'MOUSE_UP rather than key stroke like MOUSE_DOWN wont even move because down pressed increments
        'but raise of finger stops it.

        DoUp()
    End Sub

    Private Sub btnDown_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDown.DoubleClick
        DoDown()
    End Sub

    Private Sub btnDown_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDown.MouseDown
        '23/05/2009 see btnUp_MouseDown above
        DoDown()
    End Sub

    ''' <summary>
    ''' Example with SmallChange 1 and Maximum 10: the text "9" becomes "10", and "10" becomes 11,
    ''' which is clamped back to 10. Non-numeric text is left unchanged, but focus still moves and
    ''' the timer still starts.
    ''' </summary>
    Private Sub DoUp()
        Dim bHandled As Boolean
        Dim spn_value As String = vbNullString
        Dim spnval As Single = 0

        ' A handler that sets bHandled to True skips the default step, the focus change and the
        ' auto-repeat.
        RaiseEvent SpinUp(bHandled)

        If Not bHandled Then
            spn_value = TextBox1.Text

            If IsNumeric(spn_value) Then
                spnval = CSng(Val(spn_value) + vSC)

                If spnval > vMax Then
                    spnval = vMax
                ElseIf spnval < vMin Then
                    spnval = vMin
                End If

                spn_value = CStr(spnval)
                With TextBox1
                    .Text = spn_value
                    ' Putting the caret at the end keeps it past the new digits after the text is
                    ' replaced.
                    .SelectionStart = .TextLength
                End With
            End If
            'added 21/09/2004
            TextBox1.Focus()

            ' The actual delay is five times Timer1's interval, since each tick only counts this
            ' down.
            nSpinWait = 5 'clear any backlog
            nSpinDir = 1
            Timer1.Enabled = True 'allow repeating
        End If
    End Sub

    ''' <summary>
    ''' Mirror of DoUp that subtracts SmallChange. The clamp still checks both bounds, so typed text
    ''' of "50000" steps down to 32767.
    ''' </summary>
    Private Sub DoDown()
        Dim bHandled As Boolean
        Dim spn_value As String = vbNullString
        Dim spnval As Single = 0

        RaiseEvent SpinDown(bHandled)

        If Not bHandled Then
            spn_value = TextBox1.Text

            If IsNumeric(spn_value) Then
                spnval = CSng(Val(spn_value) - vSC)

                If spnval > vMax Then
                    spnval = vMax
                ElseIf spnval < vMin Then
                    spnval = vMin
                End If

                spn_value = CStr(spnval)
                With TextBox1
                    .Text = spn_value
                    .SelectionStart = .TextLength
                End With
            End If
            'added 21/09/2004
            TextBox1.Focus()

            nSpinWait = 5 'clear any backlog
            nSpinDir = -1
            Timer1.Enabled = True 'allow repeating
        End If
    End Sub

    Private Sub TextBox1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.MouseHover, btnUp.MouseHover, btnDown.MouseHover
        RaiseEvent MouseHover(sender, e)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        'added 03/04/2009
        RaiseEvent SpinTextChanged()

    End Sub

    Private Sub SpinButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If Me.Enabled Then
            btnUp.ImageKey = "ButtonUp"
            btnDown.ImageKey = "ButtonDown"
        Else
            btnUp.ImageKey = "ButtonUpDisabled"
            btnDown.ImageKey = "ButtonDownDisabled"
        End If


    End Sub

    'added 28/04/2009
    Public Function Value() As Single
        ' The text goes through Eval and the Real part of its result is narrowed to Single.
        ' Minimum and Maximum are not applied here.
        Dim dblResult As Double
        dblResult = Eval(TextBox1.Text).Real
        Value = CSng(dblResult)
    End Function

    Private Sub btnUp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnUp.MouseUp
        Timer1.Enabled = False
    End Sub

    Private Sub btnDown_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDown.MouseUp
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Example with nSpinDir -1 and SmallChange 0.5: once nSpinWait reaches 0, each tick turns "3"
    ''' into "2.5", then "2", and so on until clamped at Minimum.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim spn_value As String
        Dim spnval As Single

        'a timer can continue continues firing even after mouse button is unclicked

        If (Control.MouseButtons And MouseButtons.Left) = 0 Then
            ' The tick that detects the button was released still steps if the wait has run out.
            Timer1.Enabled = False
        End If

        If nSpinWait > 0 Then
            nSpinWait -= 1
        Else
            spn_value = TextBox1.Text

            If IsNumeric(spn_value) Then
                spnval = CSng(Val(spn_value) + (nSpinDir * vSC))

                If spnval > vMax Then
                    spnval = vMax
                ElseIf spnval < vMin Then
                    spnval = vMin
                End If
                spn_value = CStr(spnval)
                With TextBox1
                    .Text = spn_value
                    .SelectionStart = .TextLength
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' The buttons are as wide as the text box is tall and stacked on its right. With a height of
    ''' 20 and a client width of 100, the text box becomes 80 wide, the up button sits at
    ''' (80,0,20,10) and the down button at (80,10,20,10). Despite its name, h holds a width.
    ''' </summary>
    Private Sub SpinButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim w As Integer
        Dim h As Integer

        w = TextBox1.Height
        h = Me.ClientSize.Width - w

        TextBox1.Width = h
        btnUp.Bounds = New Rectangle(h, 0, w, w \ 2)
        btnDown.Bounds = New Rectangle(h, w - (w \ 2), w, w \ 2)
        ' The control's height is forced to the text box's height, so a taller setting from the
        ' designer does not stick.
        Me.SetClientSizeCore(Me.ClientSize.Width, TextBox1.Height)
    End Sub

    ''' <summary>
    ''' Narrow controls use GInputBox and apply the result only if frmInput.ReturnOK is set. Wider
    ''' controls show frmNotePad modally, always copy its text back, and restore its original
    ''' caption afterwards.
    ''' </summary>
    Public Sub F2Edit()
        Dim WindowTitle As String
        Dim Prompt As String
        Dim str As String

        RaiseEvent BeginF2Edit(Me, WindowTitle, Prompt)

        ' If a handler leaves the title or prompt empty, the top-level control's caption and a
        ' fixed prompt are used instead.
        If String.IsNullOrEmpty(WindowTitle) Then
            WindowTitle = Me.TopLevelControl.Text
        End If

        If String.IsNullOrEmpty(Prompt) Then
            Prompt = "値を編集してください。"
        End If

        If Me.Width < 200 Then
            str = GInputBox(Nothing, Prompt, WindowTitle, Text, "", "", False)
            If frmInput.ReturnOK Then
                Text = str
            End If
        Else
            CenterAlign(frmNotePad, DLG_VERTPOS.DVP_Center)
            str = frmNotePad.Text
            frmNotePad.Text = WindowTitle
            frmNotePad.TextBox1.Text = Text
            frmNotePad.ShowDialog()
            Text = frmNotePad.TextBox1.Text
            frmNotePad.Text = str
        End If
    End Sub

    ''' <summary>
    ''' The tooltip is assigned only on the first hover, and the early return stops later
    ''' ToolTipString changes from reaching the child controls.
    ''' </summary>
    Private Sub SpinButton_MouseHover(sender As Object, e As EventArgs) Handles Me.MouseHover
        Dim s As String

        If String.IsNullOrEmpty(tts) Then Return
        If Not String.IsNullOrEmpty(ToolTip1.GetToolTip(TextBox1)) Then Return
        ' A literal "\n" is added after each "。", and then every "\n" sequence, including any
        ' already in tts, becomes a real line break.
        s = Replace(tts, "。", "。\n")
        s = Replace(s, "\n", vbNewLine)
        ToolTip1.SetToolTip(TextBox1, s)
        ToolTip1.SetToolTip(btnUp, s)
        ToolTip1.SetToolTip(btnDown, s)
    End Sub
End Class
