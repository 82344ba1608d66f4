''' <summary>
''' Lets the user build a colour from red, green and blue scroll bars with mirrored text fields,
''' previewed in picColor, and store it into one of sixteen swatch buttons. Every input path (scroll
''' bar, typed or pasted text, the Color property, the system colour dialog) ends in UpdateColor,
''' which recomputes the preview from the scroll bars and rewrites the text fields. The shared
''' bInternal flag is raised during those rewrites so the text and scroll handlers do not feed the
''' change back into the scroll bars. Clicking a swatch copies the preview colour into it and sets
''' DialogResult to OK.
''' </summary>
Public Class frmUserColor
    '色の作成

    Public Centered As Boolean
    ''' <summary>
    ''' True only while code is writing the text fields; the TextChanged and Scroll handlers exit
    ''' early while it is set.
    ''' </summary>
    Private bInternal As Boolean

    Private Declare Function DeleteMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal nFlag As Integer) As Integer
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As Integer, ByVal bRevert As Integer) As Integer

    ''' <summary>
    ''' The scroll bars are the source of truth; the text fields are only echoed back under
    ''' bInternal so their TextChanged handlers skip.
    ''' </summary>
    Private Sub UpdateColor()
        'フォームのデータ更新
        Dim R As Integer
        Dim G As Integer
        Dim B As Integer
        R = txtRed.Value
        G = txtGreen.Value
        B = txtBlue.Value
        picColor.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(R, G, B))
        bInternal = True
        txtRedIn.Text = R
        txtGreenIn.Text = G
        txtBlueIn.Text = B
        bInternal = False
    End Sub

    Public Property Color() As System.Drawing.Color
        '色取得・設定
        Get
            Color = picColor.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Dim Value2 As Integer
            picColor.BackColor = Value
            ' ToOle packs the colour as &H00BBGGRR, so red is the low byte; for pure blue
            ' (0,0,255) it gives &HFF0000, and &HFF0000 \ &H10000 = 255.
            Value2 = System.Drawing.ColorTranslator.ToOle(Value)
            bInternal = True
            txtRed.Value = Value2 And &HFF
            txtGreen.Value = (Value2 And &HFF00) \ &H100
            txtBlue.Value = (Value2 And &HFF0000) \ &H10000
            UpdateColor()
        End Set
    End Property

    Private Sub btnColorUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColorUser_0.Click, btnColorUser_1.Click, btnColorUser_10.Click, btnColorUser_11.Click, btnColorUser_12.Click, btnColorUser_13.Click, btnColorUser_14.Click, btnColorUser_15.Click, btnColorUser_2.Click, btnColorUser_3.Click, btnColorUser_4.Click, btnColorUser_5.Click, btnColorUser_6.Click, btnColorUser_7.Click, btnColorUser_8.Click, btnColorUser_9.Click
        'ユーザー色のクリック
        CType(sender, Control).BackColor = picColor.BackColor
        ' When the form is shown modally, setting DialogResult closes it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Default Public ReadOnly Property btnColorUser(ByVal Index As Integer) As Button
        Get
            ' Looks the swatch up by name, so only indices 0 to 15 match the sixteen buttons; any
            ' other index finds no control and returns Nothing.
            btnColorUser = Me.GroupBox1.Controls("btnColorUser_" & Index)
        End Get
    End Property

    Private Sub txtRedIn_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRedIn.TextChanged
        If bInternal = True Then Exit Sub
        'RGB適用
        Try
            Dim InStr2 As String
            InStr2 = txtRedIn.Text
            ' A tab-separated value pasted into the red field, such as "10<tab>20<tab>30", sets
            ' all three channels at once. With fewer than three parts, it falls through and is
            ' treated as a red value.
            If InStr(InStr2, vbTab) > 0 Then
                Dim Work() As String
                Work = Split(InStr2, vbTab)
                If UBound(Work) >= 2 Then
                    txtRed.Value = CInt2(Work(0))
                    txtGreen.Value = CInt2(Work(1))
                    txtBlue.Value = CInt2(Work(2))
                    UpdateColor()
                    Exit Sub
                End If
            End If
            ' Any exception from conversion or an out-of-range scroll value is swallowed by the
            ' Catch, so invalid input is ignored.
            txtRed.Value = CInt2(txtRedIn.Value)
            UpdateColor()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGreenIn_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGreenIn.TextChanged
        If bInternal = True Then Exit Sub
        'RGB適用
        Try
            txtGreen.Value = CInt2(txtGreenIn.Value)
            UpdateColor()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBlueIn_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBlueIn.TextChanged
        If bInternal = True Then Exit Sub
        'RGB適用
        Try
            txtBlue.Value = CInt2(txtBlueIn.Value)
            UpdateColor()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBlue_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles txtBlue.Scroll
        ' Scroll events come from the user, so each one refreshes the preview and the text fields.
        If bInternal = True Then Exit Sub
        UpdateColor()
    End Sub

    Private Sub txtGreen_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles txtGreen.Scroll
        If bInternal = True Then Exit Sub
        UpdateColor()
    End Sub

    Private Sub txtRed_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles txtRed.Scroll
        If bInternal = True Then Exit Sub
        UpdateColor()
    End Sub

    Private Sub picColor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picColor.DoubleClick
        '色の作成ダイアログ(詳細設定)表示
        Dim CustomColors2(0 To 15) As Integer
        With ColorDialog1
            .FullOpen = True
            ' The dialog's custom colours are filled from the sixteen swatches in the same BGR
            ' integer form that ToOle produces.
            For tmpLoop1 As Integer = 0 To 15
                CustomColors2(tmpLoop1) = System.Drawing.ColorTranslator.ToOle(btnColorUser(tmpLoop1).BackColor)
            Next
            .CustomColors = CustomColors2
            .Color = picColor.BackColor
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim Value2 As Integer
                Value2 = System.Drawing.ColorTranslator.ToOle(.Color)
                txtRed.Value = Value2 And &HFF
                txtGreen.Value = (Value2 And &HFF00) \ &H100
                txtBlue.Value = (Value2 And &HFF0000) \ &H10000
                UpdateColor()
            End If
        End With
    End Sub

    Private Sub frmUserColor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Removes the Move command (SC_MOVE, &HF010, by command) from the window's system menu.
        DeleteMenu(GetSystemMenu(Me.Handle.ToInt32, 0), &HF010, 0)
    End Sub

    Private Sub frmUserColor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'キー制御
        If e.Control = True Then
            If e.KeyCode = System.Windows.Forms.Keys.V Then
                'Ctrl+V(クリップボードより貼付)
                Dim buf As String
                buf = Trim(System.Windows.Forms.Clipboard.GetText)
                Dim Delimiter As String = vbTab
                ' The delimiter is tab if one is present, otherwise a comma, otherwise a space. If
                ' none occurs, the paste is ignored and the key is left unhandled.
                If InStr(buf, Delimiter) = 0 Then Delimiter = ","
                If InStr(buf, Delimiter) = 0 Then Delimiter = " "
                If InStr(buf, Delimiter) > 0 Then
                    Dim Work() As String
                    Work = Split(buf, Delimiter)
                    If UBound(Work) >= 0 Then
                        ' Each assignment fires that field's TextChanged handler, because
                        ' bInternal is false here. So "12,34,56" sets red 12, green 34 and blue
                        ' 56, and a two-part paste leaves blue unchanged.
                        txtRedIn.Text = Work(0)
                        If UBound(Work) >= 1 Then
                            txtGreenIn.Text = Work(1)
                            If UBound(Work) >= 2 Then
                                txtBlueIn.Text = Work(2)
                            End If
                        End If
                        e.Handled = True
                        e.SuppressKeyPress = True
                    End If
                End If
            End If
        End If
    End Sub
End Class
