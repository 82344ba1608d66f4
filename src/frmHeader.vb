''' <summary>
''' Dialog for editing one header/footer item held in the shared MfMake object m: caption text, font
''' and colour, and horizontal and vertical placement. Font choices are written straight into m, and
''' every caption edit or font change repaints picCaption, whose Paint handler copies the caption
''' into m and renders m onto the picture box. The outcome travels through Tag, which is cleared on
''' each activation and then set to "OK" by the OK button or to "DEL" after a confirmed delete, so
''' Tag rather than DialogResult tells the two apart.
''' </summary>
Friend Class frmHeader
        Inherits System.Windows.Forms.Form
	Public Centered As Boolean
    Public m As MfMake


    Public Sub New()

        '設計時の呼び出し

        InitializeComponent()

        ' Horizontal choices run from the paper's left edge to its right edge; index 2 (paper
        ' centre) is the default.
        With cmbHAlign
            .Items.Add("用紙の左端から")
            .Items.Add("左余白から")
            .Items.Add("用紙中央")
            .Items.Add("印刷領域中央")
            .Items.Add("右余白から")
            .Items.Add("用紙の右端から")
            ' The assignment also raises SelectedIndexChanged, so txtHLen starts disabled, since
            ' the text of index 2 contains 中央.
            .SelectedIndex = 2
        End With
        ' Vertical default index 1 is the centre of the top margin, so txtVLen also starts
        ' disabled.
        With cmbVAlign
            .Items.Add("用紙の上端から")
            .Items.Add("上余白の中央")
            .Items.Add("下余白の中央")
            .Items.Add("用紙の下端から")
            .SelectedIndex = 1
        End With
    End Sub

	Private Sub cmbHAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbHAlign.SelectedIndexChanged
        If cmbHAlign.SelectedIndex >= 0 Then
            ' The length box is enabled only for items whose text lacks 中央: indices 2 and 3
            ' disable it, while 0, 1, 4 and 5 enable it.
            txtHLen.Enabled = (InStr(cmbHAlign.Text, "中央") = 0)
        Else
            txtHLen.Enabled = False
        End If
    End Sub

	Private Sub cmbVAlign_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVAlign.SelectedIndexChanged
        If cmbVAlign.SelectedIndex >= 0 Then
            ' Here indices 1 and 2 contain 中央 and disable txtVLen, while 0 and 3 enable it.
            txtVLen.Enabled = (InStr(cmbVAlign.Text, "中央") = 0)
        Else
            txtVLen.Enabled = False
        End If
    End Sub

	Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim ret As MsgBoxResult = modMain.GMsgBox("このヘッダー/フッターを削除します。", MsgBoxStyle.OkCancel, "", Nothing, 0)
        If ret = MsgBoxResult.Ok Then
            ' DialogResult OK closes the dialog, so "DEL" in Tag is all that marks this as a
            ' delete.
            Tag = "DEL"
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

	Private Sub cmdFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFont.Click
        With FontDialog1
            ' Starts at zero (Regular), and each flag set in m is OR'd in, e.g. bold plus italic
            ' gives Bold Or Italic.
            Dim FontStyle As System.Drawing.FontStyle
            If m.FontBold Then FontStyle = FontStyle Or System.Drawing.FontStyle.Bold
            If m.FontItalic Then FontStyle = FontStyle Or System.Drawing.FontStyle.Italic
            If m.FontUnderline Then FontStyle = FontStyle Or System.Drawing.FontStyle.Underline
            If m.FontStrikethru Then FontStyle = FontStyle Or System.Drawing.FontStyle.Strikeout
            .Font = New System.Drawing.Font(m.FontName, m.FontSize, FontStyle, GraphicsUnit.Point, CType(m.FontCharSet, Byte))
            .Color = System.Drawing.ColorTranslator.FromOle(m.TextColor)
            .ShowColor = True
            .ShowEffects = True
            ' Any result other than Cancel copies every font field and the colour back into m and
            ' repaints the preview.
            If (.ShowDialog(Me) <> System.Windows.Forms.DialogResult.Cancel) Then
                m.FontCharSet = .Font.GdiCharSet
                m.FontName = CType(.Font.Name, String)
                m.FontSize = .Font.SizeInPoints
                m.FontBold = .Font.Bold
                m.FontItalic = .Font.Italic
                m.FontUnderline = .Font.Underline
                m.FontStrikethru = .Font.Strikeout
                m.TextColor = System.Drawing.ColorTranslator.ToOle(.Color)
                picCaption.Refresh()
            End If
        End With
    End Sub

    Private Sub cmdTag_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTag.Click
        ' The tag popup menu inserts into whatever txtPopupTarget points at, so it must be set
        ' before the menu is shown.
        modMain.txtPopupTarget = txtCaption

        frmFund.HTMLStr = txtCaption.SelectedText
        frmFund.PopupMenuTag_PrintPage.Visible = True
        ' The menu opens at the button's horizontal middle, on its top edge.
        frmFund.PopupMenuTag.Show(cmdTag, New System.Drawing.Point(modMain.CInt2(cmdTag.Width / 2), 0))
    End Sub

    Private Sub frmHeader_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Tag = ""
        txtCaption.Focus()
    End Sub

	Private Sub txtCaption_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCaption.KeyDown
        frmFund.HTMLKeyDown(txtCaption, e.KeyCode, e.Control)
    End Sub

    Private Sub txtCaption_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCaption.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        Call frmFund.HTMLKeyPress(KeyAscii)
        ' When HTMLKeyPress leaves KeyAscii at 0, the keystroke is swallowed.
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub txtCaption_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.TextChanged
        picCaption.Refresh()
    End Sub

    Private Sub picCaption_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picCaption.Paint
        '外観画像作成
        ' ※プレビューすることでレンダリング時の計算との誤差が生じるため
        '   一旦ファイルに書き出して読み込んで表示するなどの方法をとることが出来ない
        '   レンダリングの際等倍で出力するための倍率設定として、倍率を1に設定してある
        '   このため表示位置・大きさについてもレンダリングと異なった値となる
        modMain.pubRenderScaling = 1
        modMain.pubRenderMetafile = False
        ' The caption is copied from the text box on every paint, so the preview always reflects
        ' the current text.
        m.Caption = txtCaption.Text
        With e.Graphics
            .Clear(System.Drawing.SystemColors.Control)
            ' The device context is released straight after rendering, because the Graphics object
            ' can't be used while the handle is held.
            m.Render(.GetHdc.ToInt32, Nothing, Nothing, 0, False)
            .ReleaseHdc()
        End With
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Tag = "OK"
    End Sub

	Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        modMain.ShowHelp(0, "headerfooter", "")
    End Sub

    Private Sub frmHeader_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 opens the same help topic as the Help button.
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            modMain.ShowHelp(0, "headerfooter", "")
            e.Handled = True
        End If
    End Sub
End Class
