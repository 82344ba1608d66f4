''' <summary>
''' ComboBox with keyboard navigation and an F2 editor. Down and Up move focus to the next or
''' previous control. F2 opens a dialog to edit the text after BeginF2Edit lets the owner supply its
''' title and prompt. It also selects all text on the first click after gaining focus, can swallow
''' Enter, shades its background when disabled, and offers helpers to test, evaluate and remember
''' the text.
''' </summary>
Public Class XCombo
    Inherits System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Raised first from the base KeyDown handler. Setting e.Handled here does not stop the arrow
    ''' and F2 handling that follows.
    ''' </summary>
    Event KeyDown(sender As Object, e As KeyEventArgs)
    Public Overloads Property Text As String
        Get
            Return (MyBase.Text)
        End Get
        Set(value As String)
            ' Clears any list selection before the text is assigned.
            SelectedIndex = -1
            MyBase.Text = value
        End Set
    End Property

    Private bFocused As Boolean

    Private m_DisableAutoSelect As Boolean

    Public Property DisableAutoSelect() As Boolean
        Get
            DisableAutoSelect = m_DisableAutoSelect
        End Get
        Set(ByVal Value As Boolean)
            m_DisableAutoSelect = Value
        End Set
    End Property
    Public Property HandleReturn() As Boolean
        Get
            Return m_HandleReturn
        End Get
        Set(value As Boolean)
            m_HandleReturn = value
        End Set
    End Property
    Private m_HandleReturn As Boolean
    Private m_DisableF2Edit As Boolean
    Public Event BeginF2Edit(ByVal sender As XCombo, ByRef WindowTitle As String, ByRef Prompt As String)
    Public Property DisableF2Edit() As Boolean
        Get
            Return m_DisableF2Edit
        End Get
        Set(value As Boolean)
            m_DisableF2Edit = value
        End Set
    End Property
    Function IsEmpty() As Boolean
        IsEmpty = Text.Length = 0
    End Function
    Function IsBlank() As Boolean
        IsBlank = Trim(Text).Length = 0
    End Function
    Function IsFilled() As Boolean
        IsFilled = Trim(Text).Length > 0
    End Function
    Function Value() As Double
        Try
            ' Any failure in Eval yields the Double default of 0.
            Return (Eval(Text).Real)
        Catch ex As Exception

        End Try
    End Function
    ReadOnly Property hWnd As Int32
        Get
            Return (Handle.ToInt32())
        End Get
    End Property
    Private Sub MyKeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        RaiseEvent KeyDown(sender, e)

        If e.KeyCode = Keys.Down Then
            e.Handled = True
            Call modMain.SelectNextControl(Me)
        ElseIf e.KeyCode = Keys.Up Then
            e.Handled = True
            Call SelectPrevControl(Me)
        ElseIf e.KeyCode = Keys.F2 Then
            If Not m_DisableF2Edit Then
                e.Handled = True
                F2Edit()
            End If
        End If
    End Sub
    Sub F2Edit()
        Dim Title As String
        Dim C As String
        Dim CC As String

        Title = ""
        C = ""
        RaiseEvent BeginF2Edit(Me, Title, C)
        ' Handlers may fill Title and C through ByRef, and blank values fall back to the form
        ' caption and a fixed prompt.
        If Len(Title) = 0 Then Title = Me.TopLevelControl.Text
        If Len(C) = 0 Then C = "値を編集してください。"
        ' Narrow combos use the single-line input box and keep its result only when frmInput
        ' reports OK. Wider ones use the notepad dialog, whose caption is saved and restored, and
        ' its text is always applied.
        If Me.Width < 200 Then
            CC = GInputBox(Nothing, C, Title, Text, "", "", False)
            If frmInput.ReturnOK Then Text = CC
        Else
            CenterAlign(frmNotePad, DLG_VERTPOS.DVP_Center)
            CC = frmNotePad.Text
            frmNotePad.Text = Title
            frmNotePad.TextBox1.Text = Text
            frmNotePad.ShowDialog()
            Text = frmNotePad.TextBox1.Text
            frmNotePad.Text = CC
        End If
    End Sub
    Private Sub MyKeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        If e.KeyChar = ControlChars.Cr Then
            ' With HandleReturn set, Enter is marked handled so the control does not process it.
            e.Handled = m_HandleReturn
        End If

    End Sub
    Private Sub MyEnabledChanged() Handles Me.EnabledChanged
        If Me.Enabled Then
            Me.BackColor = System.Drawing.SystemColors.Window
        Else
            Me.BackColor = System.Drawing.SystemColors.ButtonFace
        End If
    End Sub
    Private Sub MyGotFocused() Handles Me.GotFocus
        bFocused = True
    End Sub
    Private Sub MyLostFocus() Handles Me.LostFocus
        bFocused = False
    End Sub
    Private Sub MyBaseMouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        ' bFocused is set on GotFocus, so only the first click after entering the control selects
        ' all. Clearing it lets later clicks place the caret.
        If bFocused Then

            SelectAll()
            bFocused = False

        End If
    End Sub
    Sub AddList()
        Dim i As String
        Dim j As Integer

        i = Text
        If Len(i) = 0 Then Return

        If Items.Count = 0 Then
            Items.Add(i)
            Return

        End If

        ' Compares each item's text with an exact, case-sensitive match, so duplicates and empty
        ' text are not added.
        For j = 0 To Items.Count - 1
            If Items(j).ToString = i Then
                i = ""
                Exit For

            End If
        Next
        If Len(i) > 0 Then
            Items.Add(i)
        End If
    End Sub

End Class
