' A TextBox that moves focus to the next or previous control on Down and Up, and opens an editing
' dialog on F2. Clicking it right after it gains focus selects all its text. Its background
' follows the Enabled state, and in AcceptsReturn mode a paste replaces the whole text.
' BeginF2Edit lets handlers supply the dialog's title and prompt before it opens.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing

Public Class XText
    Inherits TextBox

    '2018/01/11
    Public Event KeyDown(sender As Object, e As KeyEventArgs)

    ''' <summary>
    ''' Set on GotFocus and cleared on LostFocus, or by the first mouse-down that selects all, so
    ''' only the first click after focusing selects everything.
    ''' </summary>
    Dim bFocused As Boolean
    Dim m_DisableAutoSelect As Boolean
    Dim m_HandleReturn As Boolean
    Dim m_DisableF2Edit As Boolean
    Dim tts As String

    '2022/03/21
    Public Event BeginF2Edit(sender As XText, ByRef WindowTitle As String, ByRef Prompt As String)

    Public Property DisableF2Edit() As Boolean
        Get
            Return m_DisableF2Edit
        End Get
        Set(ByVal Value As Boolean)
            m_DisableF2Edit = Value
        End Set
    End Property

    'テキストボックスをクリックしたときに既定の動作を取り除きたい場合 True にしてください。
    Public Property DisableAutoSelect As Boolean
        Get
            Return m_DisableAutoSelect
        End Get
        Set(ByVal Value As Boolean)
            m_DisableAutoSelect = Value
        End Set
    End Property

    Public Property HandleReturn As Boolean
        Get
            Return m_HandleReturn
        End Get
        Set(ByVal Value As Boolean)
            m_HandleReturn = Value
        End Set
    End Property

    '完全に空。
    Public Function IsEmpty() As Boolean
        Return (TextLength = 0)
    End Function

    'トリムすれば空（スペース、タブなどの空白文字のみの状態）。
    Public Function IsBlank() As Boolean
        Return (Trim(Me.Text).Length = 0)
    End Function

    '2002/02/26 added.
    Public Function IsFilled() As Boolean
        ' Inverse of IsBlank; text of only spaces, such as "   ", gives False.
        Return (Len(Trim(Me.Text)) > 0)
    End Function

    '無理矢理文字列を数値としての評価して返す関数。
    Public Function Value() As Double
        Try
            ' If evaluation throws, the exception is swallowed and the function returns the Double
            ' default of 0.
            Return Eval(Me.Text).Real
        Catch ex As Exception
        End Try
    End Function

    'これを付けておかないとIntelliSenseが長くなって仕方がない。
    Public ReadOnly Property hWnd() As Integer
        Get
            Return Handle.ToInt32
        End Get
    End Property

    Private Sub MyKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Raised before the arrow and F2 handling, so subscribers see every key, including those
        ' handled below.
        RaiseEvent KeyDown(sender, e)

        ' Marking Down and Up as handled keeps the caret still while focus moves.
        If e.KeyCode = Keys.Down Then
            e.Handled = True
            modMain.SelectNextControl(Me)
        ElseIf e.KeyCode = Keys.Up Then
            e.Handled = True
            SelectPrevControl(Me)
        ElseIf (e.KeyCode = Keys.F2 AndAlso m_DisableF2Edit = False) Then
            e.Handled = True
            F2Edit()
        End If
    End Sub

    Public Sub F2Edit()
        Dim WindowTitle As String
        Dim Prompt As String
        ' Handlers may fill both ByRef strings; any left empty gets the fallback below.
        RaiseEvent BeginF2Edit(Me, WindowTitle, Prompt)

        If Len(WindowTitle) = 0 Then
            WindowTitle = Me.TopLevelControl.Text
        End If
        If Len(Prompt) = 0 Then
            Prompt = "値を編集してください。"
        End If

            ' Under 200 pixels wide, the input box is used, so a width of 150 gets the input box
            ' and 250 gets the notepad dialog.
            If Me.Width < 200 Then
                Dim validation As String
                validation = GInputBox(Nothing, Prompt, WindowTitle, Me.Text, "", "", False)
                ' The text is replaced only when the input form reports OK.
                If frmInput.ReturnOK Then
                    Me.Text = validation
                    Exit Sub
                End If
            Else
                CenterAlign(CType(frmNotePad, Form), DLG_VERTPOS.DVP_Center)
                ' The notepad's own title is saved and restored around the dialog, while the
                ' edited text is always copied back.
                Dim TitleSaver As String = frmNotePad.Text
                frmNotePad.Text = WindowTitle
                frmNotePad.TextBox1.Text = Me.Text
                frmNotePad.ShowDialog()
                Me.Text = frmNotePad.TextBox1.Text
                frmNotePad.Text = TitleSaver
            End If
    End Sub

    Private Sub MyKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = vbCr Then
            ' Enter is swallowed only when HandleReturn is True; otherwise normal processing
            ' continues.
            e.Handled = m_HandleReturn
        End If
    End Sub

    Private Sub MyEnabledChanged() Handles MyBase.EnabledChanged
        If Me.Enabled Then
            BackColor = SystemColors.Window
        Else
            BackColor = SystemColors.ButtonFace
        End If
    End Sub

    Private Sub MyGotFocused() Handles MyBase.GotFocus
        bFocused = True
    End Sub

    Private Sub MyLostFocus() Handles MyBase.LostFocus
        bFocused = False
    End Sub


    Private Sub MyBaseMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If bFocused AndAlso Not m_DisableAutoSelect Then
            SelectAll()
            bFocused = False
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_PASTE As Integer = &H302

        Select Case m.Msg
            Case WM_PASTE
                ' Exit Sub skips MyBase.WndProc, so the default paste at the caret does not also
                ' run.
                If Me.AcceptsReturn Then
                    Me.Text = Clipboard.GetText
                    Exit Sub
                End If
        End Select
        MyBase.WndProc(m)
    End Sub

End Class
