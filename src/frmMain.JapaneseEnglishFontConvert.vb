' Event handlers for the main form's menus. The font conversion menu sets a dialog title, then
' fills the frmChgFont combo boxes from the font dropdown and shows that dialog. After the dialog
' closes, it changes the fonts of captioned objects on the current page or on every page, using
' either a fixed Japanese-to-English mapping or one font name swapped for another. It counts the
' changed objects, redraws once and reports the count. The background-colour handlers always set
' picHome and picThumbnail together, and the paste-style handler always reaches EndMenu.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Gives 1 when b is True and 0 otherwise, because an Integer function result that is never
	''' assigned stays at its default of 0; for example CUnity(False) returns 0.
	''' </summary>
	Private Function CUnity(ByVal b As Boolean) As Integer
		
		If b Then CUnity = 1
		
	End Function


    '********************************************************************************
    '　機能：作図ツール：多変数関数の3次元プロット
    '********************************************************************************
    Private Sub MenuTool3Dplot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTool3Dplot.Click
        ' The 3D-plot variant is stored in FundExtra before the fundamental figure type is
        ' selected.
        FundExtra = FundExtraConstants.FUND_EX_PLOT3D
        FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)
    End Sub

    '********************************************************************************
    '　機能：「背景色の設定」ダイアログ
    '********************************************************************************
    Private Sub PopupMenuBackColor_Default_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuBackColor_Default.Click
        ' Resetting both boxes keeps the thumbnail background the same as the main drawing area.
        picHome.BackColor = System.Drawing.SystemColors.Control
        picThumbnail.BackColor = System.Drawing.SystemColors.Control
    End Sub

    Private Sub PopupMenuBackColor_User_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuBackColor_User.Click
        Dim Oleval As Integer

        Dim frm As frmColor = frmColor
        Dim flag As Boolean
        ' The transparent option is disabled only while this dialog is open and is turned back on
        ' afterwards, so other users of the shared frmColor instance still have it.
        frm.btnTransparentColor.Enabled = False
        System.Windows.Forms.Application.DoEvents()
        ' Oleval is read again after the dialog, so the chosen colour comes back through it. When
        ' flag is False, both backgrounds stay unchanged.
        Oleval = System.Drawing.ColorTranslator.ToOle(picHome.BackColor)
        flag = frm.ShowCurrentPos(Me, Oleval, 0, "背景色の設定")
        frm.btnTransparentColor.Enabled = True
        If flag Then
            picHome.BackColor = System.Drawing.ColorTranslator.FromOle(Oleval)
            picThumbnail.BackColor = System.Drawing.ColorTranslator.FromOle(Oleval)
        End If
    End Sub

    Private Sub MenuConvertFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuConvertFont.Click
        ' The title is set only for the length of the dialog and is cleared once it returns.
        pubDialogTitle = GetMenuName(sender)
        DoMenuJpnEngFont()
        pubDialogTitle = ""
    End Sub

    Private Sub DoMenuJpnEngFont()
        ' Static locals keep the last confirmed pair of fonts between calls, so the dialog opens
        ' with the previous choice selected.
        Static savFont1 As String
        Static savFont2 As String
        Dim NameStr As String
        Dim i, i1, i2 As Integer
        Dim NumFontReplace As Integer

        Dim ItemCol As System.Windows.Forms.ToolStripItemCollection
        Dim sFont1, sFont2 As Short
        Dim tItem As MfMake

        ' On the first call there is no saved font yet, so the current attribute font is
        ' preselected.
        If Len(savFont1) = 0 Then savFont1 = MfAttr.FontName
        CenterAlign(frmChgFont, DLG_VERTPOS.DVP_Center)

        ItemCol = btnFontName.DropDownItems

        With frmChgFont
            .cmbFont1.Items.Clear()
            .cmbFont2.Items.Clear()
            ' Count - 2 leaves the last dropdown item out of both lists.
            For i = 0 To ItemCol.Count - 2
                NameStr = CType(ItemCol.Item(i), System.Windows.Forms.ToolStripMenuItem).Text
                .cmbFont1.Items.Add(NameStr)
                .cmbFont2.Items.Add(NameStr)
            Next i

            For i = 0 To .cmbFont1.Items.Count - 1
                If CStr(.cmbFont1.Items(i)) = savFont1 Then
                    .cmbFont1.SelectedIndex = i
                    Exit For
                End If
            Next i

            ' A saved font that the dropdown lacks is appended to both combos, so the two lists
            ' keep the same names.
            If .cmbFont1.SelectedIndex < 0 Then
                .cmbFont1.SelectedIndex = .cmbFont1.Items.Add(savFont1)
                .cmbFont2.Items.Add(savFont1)
            End If

            If Len(savFont2) > 0 Then
                For i = 0 To .cmbFont2.Items.Count - 1
                    If CStr(.cmbFont2.Items(i)) = savFont2 Then
                        .cmbFont2.SelectedIndex = i
                        Exit For
                    End If
                Next i

                If .cmbFont2.SelectedIndex < 0 Then
                    .cmbFont2.SelectedIndex = .cmbFont2.Items.Add(savFont2)
                    .cmbFont1.Items.Add(savFont2)
                End If
            End If

            ' If nothing matched, the first font is selected, which keeps SelectedIndex valid.
            If .cmbFont1.SelectedIndex < 0 Then .cmbFont1.SelectedIndex = 0
            If .cmbFont2.SelectedIndex < 0 Then .cmbFont2.SelectedIndex = 0
            ' The extra entry is added after the selection is made, so it is always last and never
            ' the default.
            .cmbFont1.Items.Add("指定...")
            .cmbFont2.Items.Add("指定...")
            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

            My.Application.DoEvents()
            ' Undo is recorded only for the single-page mode. The all-pages mode instead asks for
            ' confirmation, because that change cannot be undone, and it covers pages 0 through
            ' MfPageMax inclusive.
            If .optMode0.Checked = True Then
                SetUndo(Nothing)
                i1 = MfPage
                i2 = MfPage
            Else
                If GMsgBox("すべてのページのフォントを置換すると元に戻せません。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
                i1 = 0
                i2 = MfPageMax
            End If

            ' The Japanese-to-English path ignores both combo boxes and uses a fixed mapping.
            If .chkJpnToEng.Checked Then
                UseWaitCursor = True
                For i = i1 To i2
                    StatusBarHelp(CStr(i) & " ページのフォントを変換中...")
                    For Each tItem In MfCollection(i)
                        ' Objects with an empty caption are skipped and are not counted.
                        If Len(tItem.Caption) > 0 Then
                            With tItem
                                ' Converting the name to wide characters lets half-width spellings
                                ' match the full-width keywords. Mincho names map to Times New
                                ' Roman and Gothic names to Arial. Any other font with GDI charset
                                ' 128 (Shift-JIS) also becomes Arial, and every converted font
                                ' gets charset 0 (ANSI).
                                NameStr = StrConv(.FontName, vbWide)
                                If (InStr(NameStr, "明朝") > 0) Then
                                    .FontName = "Times New Roman"
                                    .FontCharSet = 0
                                    NumFontReplace = NumFontReplace + 1
                                    bEditFlag = True
                                ElseIf (InStr(NameStr, "ゴシック") > 0) Then
                                    .FontName = "Arial"
                                    .FontCharSet = 0
                                    NumFontReplace = NumFontReplace + 1
                                    bEditFlag = True
                                Else
                                    If .FontCharSet = 128 Then
                                        .FontName = "Arial"
                                        .FontCharSet = 0
                                        NumFontReplace = NumFontReplace + 1
                                        bEditFlag = True
                                    End If
                                End If
                            End With
                        End If
                    Next tItem
                Next i
                ' The form is redrawn once, after every page has been processed, not once per
                ' page.
                Redraw(False)
                StatusBarHelp("")
                ' The template gets the same mapping but is not added to NumFontReplace, so the
                ' reported count covers drawing objects only.
                With MfTemplate
                    NameStr = StrConv(.FontName, vbWide)
                    If (InStr(NameStr, "明朝") > 0) Then
                        .FontName = "Times New Roman"
                        .FontCharSet = 0
                    ElseIf (InStr(NameStr, "ゴシック") > 0) Then
                        .FontName = "Arial"
                        .FontCharSet = 0
                    Else
                        If .FontCharSet = 128 Then
                            .FontName = "Arial"
                            .FontCharSet = 0
                        End If
                    End If
                End With
                UseWaitCursor = False

                If NumFontReplace = 0 Then
                    GMsgBox("文字列が有効なオブジェクトにおいて、日本語フォントは使われていませんでした。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Else
                    GMsgBox(CStr(NumFontReplace) & "個のオブジェクトの日本語フォントを英文フォントに変換しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                End If

            Else
                ' When both fonts are the same, the method returns without changing anything or
                ' saving the choice.
                If .cmbFont1.Text = .cmbFont2.Text Then Exit Sub
                ' The fonts are saved only at this point, so a cancelled dialog does not alter the
                ' remembered pair.
                savFont1 = .cmbFont1.Text
                savFont2 = .cmbFont2.Text

                ' A temporary 10-point font gives the GDI charset of each name. The replacement
                ' charset sFont2 is then written together with the new name, so an object never
                ' keeps the old font's charset. sFont1 is read but not used later.
                Using fnt1 As New System.Drawing.Font(savFont1, 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
                    sFont1 = fnt1.GdiCharSet
                End Using
                Using fnt2 As New System.Drawing.Font(savFont2, 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
                    sFont2 = fnt2.GdiCharSet
                End Using

                UseWaitCursor = True
                For i = i1 To i2
                    StatusBarHelp(CStr(i) & " ページのフォントを変換中...")
                    For Each tItem In MfCollection(i)
                        With tItem
                            If Len(.Caption) > 0 Then
                                ' An object changes only when its font name is exactly equal to
                                ' savFont1; any other font is left unchanged.
                                If .FontName = savFont1 Then
                                    .FontCharSet = sFont2
                                    .FontName = savFont2
                                    NumFontReplace = NumFontReplace + 1
                                    bEditFlag = True
                                End If
                            End If
                        End With
                    Next tItem
                Next i
                Redraw(False)
                StatusBarHelp("")
                UseWaitCursor = False

                ' The message reports the count from whichever mode ran, with the font names added
                ' when a named font was replaced.
                If NumFontReplace = 0 Then
                    GMsgBox("文字列が有効なオブジェクトにおいて、置換前フォント[" & savFont1 & "]は使われていませんでした。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Else
                    GMsgBox(CStr(NumFontReplace) & "個のオブジェクトのフォント[" & savFont1 & "]を[" & savFont2 & "]に置換しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                End If

            End If
        End With
    End Sub

    Private Sub MenuPasteStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPasteStyle.Click, PMenuPasteStyle.Click
        pubDialogTitle = GetMenuName(sender)
        ' Any exception from DoMenuPasteStyle is discarded, so EndMenu always runs and the menu is
        ' always closed.
        Try
            Call DoMenuPasteStyle()
        Catch ex As System.Exception
        End Try
        EndMenu()
    End Sub

End Class
