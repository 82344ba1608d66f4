' Maps shape keywords to positions in the owner-drawn ComboBox1 and back, and moves group vertical
' alignment and wrap mode between radio buttons and numeric or enum values. SelectFundType,
' GetFundType and ComboBox1_DrawItem all follow one index order (0 rect … 20 oellipse), so a new
' shape must be added to all three at the same position. Any change of shape runs ItemChanged,
' which enables or locks the normal checkbox, the alignment group and the rounded-radius controls.
' cmdCode_Click saves txtCaption's selection, and the code popup then opens pnlCode as a 16-column
' by 14-row chart of 224 glyphs. A click on the chart becomes a character tag pasted over that
' saved selection. The tag popup menus paste into txtPopupTarget through the same nSelectionStart
' and nSelectionLength fields.
#Region "Imports"
#End Region

Partial Friend Class frmFund
    Inherits System.Windows.Forms.Form

#Region "Members"

    ' コードページ操作関連

    ' 現在のキャレット位置
    ' (選択範囲の解除によりキャレット位置が不明になる対策用)

#End Region

#Region "Controls"
#End Region

#Region "File type"
    ''' <summary>
    ''' Sets ComboBox1 from a shape keyword. A keyword not listed here, other than "", leaves the
    ''' selection as it is because there is no Case Else. Setting a different index raises
    ''' SelectedIndexChanged, so ItemChanged runs as a side effect.
    ''' </summary>
    Sub SelectFundType(ByVal sFundType As String)
        Select Case sFundType
            Case ""                                     '*1
                ' An empty keyword keeps the current shape unless it is one of the two area types
                ' (11 rectarea, 12 pagearea) or nothing is selected (-1); both cases fall back to
                ' rect at index 0.
                If ComboBox1.SelectedIndex = 11 Or ComboBox1.SelectedIndex = 12 Then
                    ComboBox1.SelectedIndex = 0
                End If
                If ComboBox1.SelectedIndex < 0 Then
                    ComboBox1.SelectedIndex = 0
                End If
            Case "rect"
                ComboBox1.SelectedIndex = 0
            Case "ellipse"
                ComboBox1.SelectedIndex = 1
            Case "rrect"
                ComboBox1.SelectedIndex = 2
            Case "triup"
                ComboBox1.SelectedIndex = 3
            Case "tridown"
                ComboBox1.SelectedIndex = 4
            Case "trileft"
                ComboBox1.SelectedIndex = 5
            Case "triright"
                ComboBox1.SelectedIndex = 6
            Case "rhombus"
                ComboBox1.SelectedIndex = 7
            Case "product"
                ComboBox1.SelectedIndex = 8
            Case "cross"
                ComboBox1.SelectedIndex = 9
            Case "string"
                ComboBox1.SelectedIndex = 10
            Case "rectarea"
                ComboBox1.SelectedIndex = 11
            Case "pagearea"
                ComboBox1.SelectedIndex = 12
            Case "dbl_ellipse"
                ComboBox1.SelectedIndex = 13
            Case "ellipse_product"
                ComboBox1.SelectedIndex = 14
            Case "ellipse_cross"
                ComboBox1.SelectedIndex = 15
            Case "dbl_rect"
                ComboBox1.SelectedIndex = 16
            Case "rect_product"
                ComboBox1.SelectedIndex = 17
            Case "rect_cross"
                ComboBox1.SelectedIndex = 18
            Case "rect_rhombus"
                ComboBox1.SelectedIndex = 19
            Case "oellipse"
                ComboBox1.SelectedIndex = 20
        End Select
    End Sub
    ' *1 そんなファイルを扱っている人なんていないだろ〜な

    Function GetFundType() As String
        ' Inverse of SelectFundType. For example, index 13 gives "dbl_ellipse", and
        ' SelectFundType("dbl_ellipse") selects 13 again. No selection (-1), or any index past 20,
        ' returns "".
        Select Case ComboBox1.SelectedIndex
            Case 0
                GetFundType = "rect"
            Case 1
                GetFundType = "ellipse"
            Case 2
                GetFundType = "rrect"
            Case 3
                GetFundType = "triup"
            Case 4
                GetFundType = "tridown"
            Case 5
                GetFundType = "trileft"
            Case 6
                GetFundType = "triright"
            Case 7
                GetFundType = "rhombus"
            Case 8
                GetFundType = "product"
            Case 9
                GetFundType = "cross"
            Case 10
                GetFundType = "string"
            Case 11
                GetFundType = "rectarea"
            Case 12
                GetFundType = "pagearea"
            Case 13
                GetFundType = "dbl_ellipse"
            Case 14
                GetFundType = "ellipse_product"
            Case 15
                GetFundType = "ellipse_cross"
            Case 16
                GetFundType = "dbl_rect"
            Case 17
                GetFundType = "rect_product"
            Case 18
                GetFundType = "rect_cross"
            Case 19
                GetFundType = "rect_rhombus"
            Case 20
                GetFundType = "oellipse"
            Case Else
                GetFundType = ""
        End Select
    End Function
#End Region

#Region "Picture"
    ''' <summary>
    ''' The getter returns the stored name unchanged. The setter stores a new name only while
    ''' cmdPicture is enabled. Otherwise it keeps the old m_PictureName and only shows the
    ''' multi-selection notice.
    ''' </summary>
    Property PictureName() As String
        Get
            PictureName = m_PictureName
        End Get

        Set(ByVal Value As String)
            ' A statement that throws inside this setter is skipped and execution continues with
            ' the next one, so a failed lookup or substring leaves lblPicInfo without the new text
            ' instead of raising.
            On Error Resume Next
            If cmdPicture.Enabled = False Then
                lblPicInfo.Text = "ピクチャー:" & vbCrLf & "オブジェクトを複数選択した状態では" & vbCrLf & "ピクチャーを編集できません。"
                ToolTip1.SetToolTip(lblPicInfo, "")
            Else
                m_PictureName = Value
                If Len(Value) > 0 Then
                    ' The value is read as "name size", split at the last space. For "logo.emf
                    ' 2048", n is 9, the name shown is "logo.emf" and the size is "2048". The
                    ' whole string, size included, is the key into MfPicCollection.
                    Dim n As Integer = InStrRev(Value, " ")
                    Dim theMfPic As MfPicture
                    theMfPic = MfPicCollection.Item(Value)
                    lblPicInfo.Text = "ピクチャー: " & Microsoft.VisualBasic.Left(Value, n - 1) & vbCrLf & _
                                "ファイルサイズ: " & Mid(Value, n + 1) & "バイト" & vbCrLf & _
                                "ピクチャーサイズ: " & CStr(theMfPic.GetWidth()) & "×" & theMfPic.GetHeight()
                    theMfPic = Nothing
                    ToolTip1.SetToolTip(lblPicInfo, "クリックでピクチャーを表示")
                Else
                    lblPicInfo.Text = "ピクチャー: なし"
                    ToolTip1.SetToolTip(lblPicInfo, "")
                End If
            End If
        End Set
    End Property
#End Region

#Region "Group VAlign"
    ''' <summary>
    ''' Top gives 1, bottom gives 2, and anything else (middle, or no button checked) gives 0.
    ''' </summary>
    Function GetGVAlign() As Integer
        If optGVAlignTop.Checked Then
            GetGVAlign = 1
        ElseIf optGVAlignBottom.Checked Then
            GetGVAlign = 2
        Else
            GetGVAlign = 0
        End If
    End Function

    ''' <summary>
    ''' Any number other than 1 or 2 checks middle, so a round trip through SetGVAlign and
    ''' GetGVAlign turns out-of-range values into 0.
    ''' </summary>
    Sub SetGVAlign(ByVal nIndex As Integer)
        Select Case nIndex
            Case 1
                optGVAlignTop.Checked = True
            Case 2
                optGVAlignBottom.Checked = True
            Case Else
                optGVAlignMiddle.Checked = True
        End Select
    End Sub
#End Region

#Region "Wrap Mode"
    ''' <summary>
    ''' Fold and autosize are tested explicitly, and any other state, including no button checked,
    ''' reads as WRAP_NOFOLD.
    ''' </summary>
    Function GetWrapMode() As MfMake.WrapModeConstants
        If optWrap_Fold.Checked Then
            GetWrapMode = MfMake.WrapModeConstants.WRAP_FOLD
        ElseIf optWrap_AutoSize.Checked Then
            GetWrapMode = MfMake.WrapModeConstants.WRAP_AUTOSIZE
        Else
            GetWrapMode = MfMake.WrapModeConstants.WRAP_NOFOLD
        End If
    End Function

    ''' <summary>
    ''' An enum value other than WRAP_FOLD or WRAP_AUTOSIZE checks the no-fold button, matching
    ''' GetWrapMode's fallback.
    ''' </summary>
    Sub SetWrapMode(ByVal nMode As MfMake.WrapModeConstants)
        Select Case nMode
            Case MfMake.WrapModeConstants.WRAP_FOLD
                optWrap_Fold.Checked = True
            Case MfMake.WrapModeConstants.WRAP_AUTOSIZE
                optWrap_AutoSize.Checked = True
            Case Else
                optWrap_NoFold.Checked = True
        End Select
    End Sub
#End Region

#Region "ComboBox1"
    ''' <summary>
    ''' Owner-draw handler for ComboBox1. It clears the item with the window brush, draws a 16×16
    ''' icon 4 px from the left, adds a dotted outline when the item is selected, and writes the
    ''' item text starting at x = 24. The icon order must match the keyword table in SelectFundType
    ''' and GetFundType.
    ''' </summary>
    Private Sub ComboBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBox1.DrawItem
        Dim gg As Graphics = e.Graphics
        Dim rc As Rectangle = e.Bounds

        gg.FillRectangle(SystemBrushes.Window, rc)

        Dim attr As New System.Drawing.Imaging.ImageAttributes
        ' A colour key from white to white makes pure-white icon pixels transparent, so the window
        ' background shows through them.
        attr.SetColorKey(Color.White, Color.White)

        Select Case e.Index
            Case 0
                gg.DrawImage(My.Resources.FUND_RECT, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 1
                gg.DrawImage(My.Resources.FUND_ELLIPSE, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 2
                gg.DrawImage(My.Resources.FUND_RRECT, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 3
                gg.DrawImage(My.Resources.FUND_TRIUP, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 4
                gg.DrawImage(My.Resources.FUND_TRIDOWN, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 5
                gg.DrawImage(My.Resources.FUND_TRILEFT, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 6
                gg.DrawImage(My.Resources.FUND_TRIRIGHT, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 7
                gg.DrawImage(My.Resources.FUND_RHOMB, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 8
                gg.DrawImage(My.Resources.FUND_PRODUCT, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 9
                gg.DrawImage(My.Resources.FUND_CROSS, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 10
                gg.DrawImage(My.Resources.FUND_FONT, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 11
                gg.DrawImage(My.Resources.FUND_AREA, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 12
                gg.DrawImage(My.Resources.FUND_PAGEAREA, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 13
                gg.DrawImage(My.Resources.FUND_DBLCIRCLE, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 14
                gg.DrawImage(My.Resources.FUNC_CIRCPROD, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 15
                gg.DrawImage(My.Resources.FUNC_CIRCPLUS, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 16
                gg.DrawImage(My.Resources.FUND_DBLRECT, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 17
                gg.DrawImage(My.Resources.FUND_RECTPROD, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 18
                gg.DrawImage(My.Resources.FUND_RECTPLUS, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 19
                gg.DrawImage(My.Resources.FUND_RECTRHOMB, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            Case 20
                gg.DrawImage(My.Resources.FUND_OELLIPSE, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
            ' Index -1, drawn when no item is selected, falls here and shows the rect icon
            ' together with the "不明" text below.
            Case Else
                gg.DrawImage(My.Resources.FUND_RECT, New Rectangle(rc.X + 4, rc.Y, 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel, attr)
        End Select
        attr.Dispose()

        ' The rectangle is narrowed by 1 px on the left and 2 px overall, and 1 px in height.
        ' DrawRectangle paints the right and bottom edges at X+Width and Y+Height. Bounds of
        ' 0,0,100,18 become 1,0,98,17, so the outline ends at x = 99 and y = 17, inside the item.
        If (e.State And DrawItemState.Selected) > 0 Then
            rc.X += 1
            rc.Width -= 2
            rc.Height -= 1
            Dim pen As New Pen(Color.Black, 1)
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            gg.DrawRectangle(pen, rc)
            pen.Dispose()
        End If

        ' The text is centred vertically using the line height of "A", plus 1 px. For an 18 px
        ' item and a 12 px line, the text starts at top + 3 + 1 = top + 4.
        Dim size As SizeF = gg.MeasureString("A", e.Font)
        Dim sItem As String
        If e.Index >= 0 Then
            sItem = ComboBox1.Items(e.Index)
        Else
            sItem = "不明"
        End If
        gg.DrawString(sItem, e.Font, SystemBrushes.WindowText, 24, e.Bounds.Top + CInt2((e.Bounds.Height - size.Height) / 2) + 1)

        gg = Nothing
    End Sub

    Private Sub ComboBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.GotFocus
        hs = "figure"
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ItemChanged()
    End Sub

    ''' <summary>
    ''' Applies shape-dependent rules. rectarea forces the normal checkbox off, and pagearea forces
    ''' it on with top alignment. Both lock the checkbox, and every other shape unlocks it without
    ''' changing its value. Radius controls are live only for rrect.
    ''' </summary>
    Private Sub ItemChanged()
        Dim sys As String = GetFundType()

        If sys = "rectarea" Then
            chkNormal.Enabled = False
            chkNormal.Checked = False
        ElseIf sys = "pagearea" Then
            chkNormal.Enabled = False
            chkNormal.Checked = True
            optGVAlignTop.Checked = True
        Else
            chkNormal.Enabled = True
        End If
        ' The group is usable only when the checkbox is both checked and enabled. For pagearea,
        ' checked but disabled, the group therefore ends up locked, with top already forced.
        GroupGVAlign.Enabled = chkNormal.Checked And chkNormal.Enabled
        If sys = "rrect" Then
            lblRoundRadius.Enabled = True
            txtRoundRadius.Enabled = True
            cmbRadius.Enabled = True
            cmbRadius.BackColor = SystemColors.Window
            ' Each switch to rrect reloads the radius controls from MaxStr and MinStr. Val of a
            ' non-numeric MaxStr gives 0, and an empty MinStr falls back to "50". Switching away
            ' resets cmbRadius to 0.
            cmbRadius.SelectedIndex = CInt2(Val(MaxStr))
            If Len(MinStr) > 0 Then
                txtRoundRadius.Text = Eval(MinStr).Real
            Else
                txtRoundRadius.Text = "50"
            End If
        Else
            lblRoundRadius.Enabled = False
            txtRoundRadius.Enabled = False
            cmbRadius.Enabled = False
            cmbRadius.BackColor = SystemColors.ButtonFace
            cmbRadius.SelectedIndex = 0
        End If
    End Sub
#End Region

#Region "PopupMenuFont"
    ''' <summary>
    ''' Each of the four escapement items writes its fixed angle (0, 90, 180 or 270) into
    ''' txtEscapement and moves focus there.
    ''' </summary>
    Private Sub PopupMenuFont_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_0.Click
        txtEscapement.Text = "0"
        txtEscapement.Focus()
    End Sub

    Private Sub PopupMenuFont_90_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_90.Click
        txtEscapement.Text = "90"
        txtEscapement.Focus()
    End Sub

    Private Sub PopupMenuFont_180_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_180.Click
        txtEscapement.Text = "180"
        txtEscapement.Focus()
    End Sub

    Private Sub PopupMenuFont_270_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuFont_270.Click
        txtEscapement.Text = "270"
        txtEscapement.Focus()
    End Sub

    Private Sub cmdEscapement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEscapement.Click
        ' Opens the angle menu at the button's horizontal centre, on its top edge.
        PopupMenuFont.Show(cmdEscapement, New Point(cmdEscapement.Width \ 2, 0))
    End Sub
#End Region

#Region "PopupMenuCode"
    Private Sub PopupMenuCode_Times_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCode_Times.Click
        DoMenuCode("Times New Roman", 0)
    End Sub

    Private Sub PopupMenuCode_Arial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCode_Arial.Click
        DoMenuCode("Arial", 0)
    End Sub

    Private Sub PopupMenuCode_Courier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCode_Courier.Click
        DoMenuCode("Courier New", 0)
    End Sub

    Private Sub PopupMenuCode_Tahoma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCode_Tahoma.Click
        DoMenuCode("Tahoma", 0)
    End Sub

    Private Sub PopupMenuCode_Symbol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCode_Symbol.Click
        ' Symbol is the only fixed choice passed character set 2, the GDI symbol set. The other
        ' named fonts use 0, the ANSI set.
        DoMenuCode("Symbol", 2)
    End Sub

    Private Sub PopupMenuCode_Current_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCode_Current.Click
        DoMenuCode(FontInUse.Name, FontInUse.GdiCharSet)
    End Sub

    ''' <summary>
    ''' Opens the chart in a 12-point regular font. With "User", FontDialog1 is seeded from
    ''' FontInUse, and Cancel exits before the panel is touched. Any other name is used directly
    ''' with the given character set.
    ''' </summary>
    Private Sub DoMenuCode(ByVal FontName As String, ByVal CharSet As Byte)

        With pnlCode
            If FontName = "User" Then
                With FontDialog1
                    .Font = FontInUse
                    .AllowScriptChange = True
                    .ShowEffects = False
                    If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    pnlCode.Font = New Font(.Font.Name, 12, FontStyle.Regular, GraphicsUnit.Point, .Font.GdiCharSet)
                End With
            Else
                pnlCode.Font = New Font(FontName, 12, FontStyle.Regular, GraphicsUnit.Point, CharSet)
            End If
            ' Child controls without their own font inherit the panel's font. These buttons are
            ' set back to the form font so they keep their usual look when the chart font changes.
            cmdCodeClose.Font = Me.Font

            cmdUnicode.Font = Me.Font
            cmdCodeNext.Font = Me.Font
            cmdCodePrev.Font = Me.Font

            cmdCodeNext.Visible = False
            cmdCodePrev.Visible = False

            ' The panel covers the whole client area, with the close button 8 px from its right
            ' edge. BringToFront keeps it above the other controls.
            .Bounds = Me.ClientRectangle
            cmdCodeClose.Location = New Point(.ClientSize.Width - cmdCodeClose.Width - 8, 4)

            .BringToFront()
            .Show()
        End With
    End Sub

    ''' <summary>
    ''' Turns a click into a cell index p = 16·row + column. The grid starts below the close button
    ''' plus 16 px. Its remaining height is split into 256\16−2 = 14 rows and its width into 16
    ''' columns. For a 320×400 panel with a 24 px button, a click at (100, 220) gives row 180·14/360
    ''' = 7, column 5 and p = 117.
    ''' </summary>
    Private Sub pnlCode_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlCode.MouseClick
        Dim x As Single = e.X
        Dim pos_y As Integer = CInt2(e.Y - (cmdCodeClose.Height + 16))
        ' Clicks in the band holding the close button fall above the grid and are ignored.
        If pos_y < 0 Then Exit Sub
        pos_y = CInt2(pos_y * (256 \ 16 - 2) / (pnlCode.ClientSize.Height - cmdCodeClose.Height - 16))
        Dim pos_x As Integer = CInt2(x * 16 / pnlCode.ClientSize.Width)
        ' Scaling near the right or bottom edge can reach column 16 or row 14. Such clicks are
        ' dropped rather than mapped to a cell.
        If pos_x > 15 Or pos_y > 13 Then Exit Sub

        Dim p As Integer = 16 * pos_y + pos_x
        Dim s As String
        Dim sCode As String

        ' When the chart font differs by name from FontInUse, the code is wrapped in a font tag.
        ' Times New Roman and Courier New are shortened, Arial, Tahoma and Symbol keep their name,
        ' and others get "FONT ". For Symbol with p = 117 in byte mode, the code is
        ' "<Symbol><0x95></Font>". Only names are compared, so a different character set alone
        ' adds no tag.
        If pnlCode.Font.Name <> FontInUse.Name Then
            s = pnlCode.Font.Name
            Select Case UCase(s)
                Case "TIMES NEW ROMAN" : s = "Times"
                Case "COURIER NEW" : s = "Courier"
                Case "ARIAL", "TAHOMA", "SYMBOL"
                Case Else
                    s = "FONT " & s
            End Select
            ' Byte mode offsets by 32, so the first cell is code 20 hex. Unicode mode offsets from
            ' nUnicode. Both use the same p, matching the cell numbering in pnlCode_Paint.
            If bUnicode Then
                sCode = "<" & s & "><0u" & Hex(nUnicode + p) & "></Font>"
            Else
                sCode = "<" & s & "><0x" & Hex(32 + p) & "></Font>"
            End If
        Else
            If bUnicode Then
                sCode = "<0u" & Hex(nUnicode + p) & ">"
            Else
                sCode = "<0x" & Hex(32 + p) & ">"
            End If
        End If
        If Len(sCode) > 0 Then
            ' カーソル位置を復帰
            txtCaption.SelectionStart = nSelectionStart
            txtCaption.SelectionLength = nSelectionLength
            ' Paste replaces the restored selection, or inserts at the saved caret when the length
            ' is 0. TagUnderline then runs on the caption box before the chart closes.
            txtCaption.Paste(sCode)
            TagUnderline(txtCaption)
        End If

        pnlCode.Hide()
    End Sub

    ''' <summary>
    ''' Draws the chart through GDI on the panel's device context. It creates an HFONT from
    ''' pnlCode.Font, selects it, switches the background mode to 1 (transparent), then draws one
    ''' glyph per cell. The mode and the old font are restored before the handle is released, and
    ''' that order has to stay.
    ''' </summary>
    Private Sub pnlCode_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlCode.Paint
        Dim i, x, y As Integer
        Dim s(1) As Byte
        Dim hFont, hdc, hOldFont, nOldBkMode As Integer

        With e.Graphics
            hFont = pnlCode.Font.ToHfont.ToInt32
            hdc = .GetHdc.ToInt32
            hOldFont = SelectObject(hdc, hFont)
            nOldBkMode = SetBkMode(hdc, 1)

            If Not bUnicode Then
                For i = 32 To 255
                    ' The column is multiplied before the integer division. For width 320 and i =
                    ' 149, the column is 5 and x = 5·320\16 + 4 = 104. The row is 7, so y =
                    ' 7·360\14 + 40 = 220, the cell the click example maps to p = 117.
                    x = ((i - 32) Mod 16) * pnlCode.ClientSize.Width \ 16 + 4
                    ' Rows are spaced over the height left below the close button, split into 14
                    ' rows, the same as in pnlCode_MouseClick. Positions use the panel's client
                    ' size, so they match the click mapping.
                    y = ((i - 32) \ 16) * (pnlCode.ClientSize.Height - cmdCodeClose.Height - 16) \ 14 + cmdCodeClose.Height + 16
                    ' Byte mode draws characters 32 to 255 one byte at a time. Each value fits in
                    ' a Byte.
                    s(0) = i
                    TextOutNum(hdc, x, y, s(0), 1)
                Next
            Else
                ' Unicode mode draws 224 characters starting at nUnicode in the same 16×14 layout.
                ' Cell i holds nUnicode + i, which pnlCode_MouseClick reproduces as nUnicode + p.
                For i = 0 To 223
                    x = (i Mod 16) * pnlCode.ClientSize.Width \ 16 + 4
                    y = (i \ 16) * (pnlCode.ClientSize.Height - cmdCodeClose.Height - 16) \ 14 + cmdCodeClose.Height + 16
                    TextOutW(hdc, x, y, ChrW(nUnicode + i), 1)
                Next
            End If

            SetBkMode(hdc, nOldBkMode)
            ' SelectObject hands back the font being deselected, the HFONT from ToHfont, so that
            ' handle is deleted here. Each paint creates and frees one font handle.
            DeleteObject(SelectObject(hdc, hOldFont))
            .ReleaseHdc()
        End With
    End Sub

    ''' <summary>
    ''' Switches the chart back to byte mode. The caption selection is saved before the menu takes
    ''' focus, because pnlCode_MouseClick restores it before pasting.
    ''' </summary>
    Private Sub cmdCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCode.Click
        bUnicode = False
        nSelectionStart = txtCaption.SelectionStart
        nSelectionLength = txtCaption.SelectionLength
        PopupMenuCode.Show(cmdCode, New Point(cmdCode.Width \ 2, 0))
    End Sub

    ''' <summary>
    ''' Hides the chart without inserting anything, leaving txtCaption unchanged.
    ''' </summary>
    Private Sub cmdCodeClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCodeClose.Click
        pnlCode.Hide()
    End Sub
#End Region

#Region "PopupForHTMLtags"
    ''' <summary>
    ''' After MenuTagTask runs with the clicked item, a non-empty HTMLStr is pasted over the
    ''' selection saved in nSelectionStart and nSelectionLength on txtPopupTarget, and focus returns
    ''' there. An empty result inserts nothing.
    ''' </summary>
    Private Sub PopupMenuTag_Tags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuTag_Sup.Click, PopupMenuTag_SupEnd.Click, PopupMenuTag_Sub.Click, PopupMenuTag_SubEnd.Click, PopupMenuTag_Bold.Click, PopupMenuTag_BoldEnd.Click, PopupMenuTag_Italic.Click, PopupMenuTag_ItalicEnd.Click, PopupMenuTag_Under.Click, PopupMenuTag_UnderEnd.Click, PopupMenuTag_Strike.Click, PopupMenuTag_StrikeEnd.Click, PopupMenuTag_FWidth.Click, PopupMenuTag_FWidthEnd.Click, PopupMenuTag_Big.Click, PopupMenuTag_BigEnd.Click, PopupMenuTag_Small.Click, PopupMenuTag_SmallEnd.Click, PopupMenuTag_FSize.Click, PopupMenuTag_FSizeEnd.Click
        MenuTagTask(sender, HTMLStr)
        If Len(HTMLStr) > 0 Then
            With txtPopupTarget
                .SelectionStart = nSelectionStart
                .SelectionLength = nSelectionLength
                .Paste(HTMLStr)
                .Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same paste path as PopupMenuTag_Tags_Click, but the string comes from MenuTag2Task. It
    ''' relies on the same saved selection fields that the character chart uses.
    ''' </summary>
    Private Sub PopupMenuTag_Tags2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuTag_Tab.Click, PopupMenuTag_Br.Click, PopupMenuTag_Pos.Click, PopupMenuTag_Cur.Click, PopupMenuTag_OvWrt.Click, PopupMenuTag_Push.Click, PopupMenuTag_Pop.Click, PopupMenuTag_Line.Click, PopupMenuTag_Mov.Click, PopupMenuTag_RTab.Click, PopupMenuTag_CTab.Click, PopupMenuTag_LText.Click, PopupMenuTag_RText.Click, PopupMenuTag_Bullet.Click, PopupMenuTag_Number.Click, PopupMenuTag_Frac.Click, PopupMenuTag_Par.Click, PopupMenuTag_Def.Click, PopupMenuTag_Calc.Click, PopupMenuTag_FormatTag.Click, PopupMenuTag_CText.Click, PopupMenuTag_Get.Click, PopupMenuTag_Indent.Click
        MenuTag2Task(sender, HTMLStr)
        If Len(HTMLStr) > 0 Then
            With txtPopupTarget
                .SelectionStart = nSelectionStart
                .SelectionLength = nSelectionLength
                .Paste(HTMLStr)
                .Focus()
            End With
        End If
    End Sub
#End Region

End Class
