' Runs a modal color picker with 16 user swatches, 56 preset swatches and a transparent button,
' and returns an OLE color and a transparency flag to the caller. Each Show function first calls
' SetColor, then positions the form and calls ShowDialog. SetColor copies the user swatches from
' frmMain.picColor, clears old tick images and draws a tick on the swatch that matches the
' incoming color. A swatch or transparent click stores the result in pCol and pTrp and sets
' DialogResult to OK, which closes the dialog; only then are the ByRef arguments overwritten and
' True returned. Right-click menus let a user swatch take a pasted color or one from MfActive,
' saved per index with SaveSetting, and Deactivate copies the user swatches back to frmMain.
Imports System.Drawing.Drawing2D

Public Class frmColor

    ''' <summary>
    ''' OLE color chosen by the last swatch click or by the custom-color dialog; the Show functions
    ''' copy it to ColInOut only after an OK result.
    ''' </summary>
    Dim pCol As Integer
    ''' <summary>
    ''' 1 when the transparent button was chosen, else 0; copied to TrpInOut together with pCol.
    ''' </summary>
    Dim pTrp As Integer
    Dim bOk As Boolean
    ''' <summary>
    ''' Button that currently carries the tick bitmap, or btnTransparentColor when the color is
    ''' transparent; SetColor removes and disposes its image before choosing a new one.
    ''' </summary>
    Dim btnColorSelected As Button

    Private Sub frmColor_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Clears focus each time the form is activated, so no swatch starts out focused.
        Me.ActiveControl = Nothing

    End Sub

    Private Sub frmColor_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate

        Dim i As Integer
        Dim cnm As String

        ' Writes the 16 user swatch colors back to the same-named buttons on frmMain.picColor
        ' whenever this form loses activation, so colors edited here appear in the main palette;
        ' SetColor reads them back from there on the next show.
        With frmMain.picColor
            For i = 0 To 15
                cnm = "btnColorUser_" & i
                .Controls(cnm).BackColor = picColor.Controls(cnm).BackColor
            Next
        End With

    End Sub

    ''' <summary>
    ''' Shared by all 72 swatches: the clicked button's BackColor is the result, e.g. a pure red
    ''' (255,0,0) swatch gives ToOle = &amp;HFF, since OLE colors keep red in the low byte.
    ''' </summary>
    Private Sub btnColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles _
    btnColorUser_0.Click, btnColorUser_1.Click, btnColorUser_2.Click, btnColorUser_3.Click, _
    btnColorUser_4.Click, btnColorUser_5.Click, btnColorUser_6.Click, btnColorUser_7.Click, _
    btnColorUser_8.Click, btnColorUser_9.Click, btnColorUser_10.Click, btnColorUser_11.Click, _
    btnColorUser_12.Click, btnColorUser_13.Click, btnColorUser_14.Click, btnColorUser_15.Click, _
    btnColor_0.Click, btnColor_1.Click, btnColor_2.Click, btnColor_3.Click, _
    btnColor_4.Click, btnColor_5.Click, btnColor_6.Click, btnColor_7.Click, _
    btnColor_8.Click, btnColor_9.Click, btnColor_10.Click, btnColor_11.Click, _
    btnColor_12.Click, btnColor_13.Click, btnColor_14.Click, btnColor_15.Click, _
    btnColor_16.Click, btnColor_17.Click, btnColor_18.Click, btnColor_19.Click, _
    btnColor_20.Click, btnColor_21.Click, btnColor_22.Click, btnColor_23.Click, _
    btnColor_24.Click, btnColor_25.Click, btnColor_26.Click, btnColor_27.Click, _
    btnColor_28.Click, btnColor_29.Click, btnColor_30.Click, btnColor_31.Click, _
    btnColor_32.Click, btnColor_33.Click, btnColor_34.Click, btnColor_35.Click, _
    btnColor_36.Click, btnColor_37.Click, btnColor_38.Click, btnColor_39.Click, _
    btnColor_40.Click, btnColor_41.Click, btnColor_42.Click, btnColor_43.Click, _
    btnColor_44.Click, btnColor_45.Click, btnColor_46.Click, btnColor_47.Click, _
    btnColor_49.Click, btnColor_50.Click, btnColor_51.Click, btnColor_52.Click, _
    btnColor_53.Click, btnColor_54.Click, btnColor_55.Click, btnColor_48.Click

        pCol = System.Drawing.ColorTranslator.ToOle(CType(sender, Button).BackColor)
        pTrp = 0

        ' Setting DialogResult on a form shown with ShowDialog closes it, so the waiting
        ' ShowDialog call in a Show function returns OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btnTransparentColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransparentColor.Click

        pCol = 0 '透明色の場合0を返す
        ' Callers detect transparency through this flag, because pCol 0 is also the OLE value for
        ' black.
        pTrp = 1

        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Resets the picker to show color c: LastColor is updated, the user swatches are reloaded from
    ''' frmMain unless bNoReload, every swatch's tick image is disposed, and the tick is drawn on
    ''' the swatch whose color equals c. SetCustomColor passes bNoReload True so swatches edited
    ''' here are not overwritten by the main form's older colors.
    ''' </summary>
    Public Sub SetColor(ByVal c As Integer, ByVal bTransparent As Boolean, ByVal bNoReload As Boolean)

        Dim cc As System.Drawing.Color
        Dim cc2 As System.Drawing.Color
        Dim cc3 As Integer
        Dim btn As Button
        Dim bmp As Bitmap
        Dim s As String
        Dim intX As Integer
        Dim img As Image

        ' LastColor is the color the custom-color dialog opens with and the value SetCustomColor
        ' works on.
        LastColor = c
        ' Every Show function starts here. Mono's ShowDialog keeps the last DialogResult of this
        ' reused form, so without this a close box would report the previous OK.
        Me.DialogResult = Windows.Forms.DialogResult.None

        ' cc3 is the pen color for the tick drawn at the end, derived from c by ColorVisible.
        cc3 = ColorVisible(c)

        If Not bNoReload Then

            ' Copies each user swatch color and refreshes its tooltip; user swatch tooltips change
            ' here and wherever a swatch is edited, while presets get theirs once in Load.
            With frmMain.picColor
                For intX = 0 To 15
                    s = "btnColorUser_" & intX
                    btn = CType(picColor.Controls.Item(s), Button)
                    btn.BackColor = .Controls.Item(s).BackColor
                    ToolTip1.SetToolTip(btn, ColorTipText(btn.BackColor))
                Next
            End With

        End If

        cc = System.Drawing.ColorTranslator.FromOle(c)

        '選択状態の解除（assigned img)
        If Not btnColorSelected Is Nothing Then
            img = btnColorSelected.Image
            btnColorSelected.Image = Nothing
            If img Is Nothing = False Then
                img.Dispose()
            End If
        End If

        btnColorSelected = Nothing

        ' Every swatch image is released, not just btnColorSelected's, so at most one tick is
        ' visible after this call.
        For intX = 0 To 15
            btn = CType(picColor.Controls("btnColorUser_" & intX), Button)
            If btn.Image Is Nothing = False Then
                img = btn.Image
                btn.Image = Nothing
                If img Is Nothing = False Then
                    img.Dispose()
                End If
            End If
        Next intX
        For intX = 0 To 55
            btn = CType(picColor.Controls("btnColor_" & intX), Button)
            If btn.Image Is Nothing = False Then
                img = btn.Image
                btn.Image = Nothing
                If img Is Nothing = False Then
                    img.Dispose()
                End If
            End If
        Next intX

        ' Returns before matching, so the transparent button is selected and no swatch gets a tick
        ' even if one has color c.
        If bTransparent Then
            btnColorSelected = btnTransparentColor
            Exit Sub
        End If

        '色が色ボタン上にある場合はOBJECTへ設定
        For intX = 0 To 15
            btn = CType(picColor.Controls("btnColorUser_" & intX), Button)
            cc2 = btn.BackColor
            If (System.Drawing.ColorTranslator.ToOle(cc2) And &HFFFFFF) = c Then
                btnColorSelected = btn
            End If
        Next intX

        For intX = 0 To 55

            btn = CType(picColor.Controls("btnColor_" & intX), Button)
            cc2 = btn.BackColor
            If (System.Drawing.ColorTranslator.ToOle(cc2) And &HFFFFFF) = c Then
                btnColorSelected = btn
            End If
        Next intX

        ' The bitmap is sized to the button and filled with its own BackColor so the swatch looks
        ' unchanged, with a 2-pixel tick from (3,7) down to (6,10) and up to (12,4).
        If Not btnColorSelected Is Nothing Then

            'アイコンシンボルの設定
            bmp = New Bitmap(btnColorSelected.Width, btnColorSelected.Height)
            Using g As Graphics = Graphics.FromImage(bmp)

                g.Clear(btnColorSelected.BackColor)
                Using myPen As New Pen(System.Drawing.ColorTranslator.FromOle(cc3), 2)
                    g.DrawLine(myPen, 3, 7, 6, 10)
                    g.DrawLine(myPen, 6, 10, 12, 4)
                End Using

            End Using
            ' The button keeps this bitmap until the next SetColor removes and disposes it.
            btnColorSelected.Image = bmp

        End If

    End Sub

    ''' <summary>
    ''' Applies LastColor to the right-clicked user swatch in SelectedButton. It is reached from the
    ''' Paste and MfActive menu items, both disabled when a preset is right-clicked.
    ''' </summary>
    Private Sub SetCustomColor()

        ' Finds any button already holding LastColor, keeping the swatches as they are in the picker.
        SetColor(LastColor, False, True)
        Dim bInColor As Boolean
        ' The InStr test matches preset names only, because "btnColorUser_" does not contain
        ' "btnColor_"; a color already among the presets is refused with a message and nothing is
        ' saved.
        If Not btnColorSelected Is Nothing Then
            bInColor = InStr(btnColorSelected.Name, "btnColor_") > 0
        End If

        If bInColor Then
            GMsgBox("指定した色は色ボタンに含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        If Not SelectedButton Is Nothing Then
            Dim k As Integer
            Dim s As String
            ' If another user swatch already holds the color, it is reset to white and its setting
            ' saved as 16777215 (&HFFFFFF, white), so the color moves to SelectedButton instead of
            ' being stored twice.
            If Not btnColorSelected Is Nothing AndAlso Not btnColorSelected Is SelectedButton Then
                btnColorSelected.BackColor = System.Drawing.Color.White
                ToolTip1.SetToolTip(btnColorSelected, ColorTipText(System.Drawing.Color.White))
                s = btnColorSelected.Name
                ' The setting key is the index after the underscore in the button name, e.g.
                ' btnColorUser_7 gives key "7".
                k = CInt2(Mid$(s, InStr(s, "_") + 1))
                SaveSetting("メタファイル コンポーザ", "CustColors", CStr(k), CStr(16777215))
            End If
            SelectedButton.BackColor = System.Drawing.ColorTranslator.FromOle(LastColor)
            ToolTip1.SetToolTip(SelectedButton, ColorTipText(LastColor))
            s = SelectedButton.Name
            k = CInt2(Mid$(s, InStr(s, "_") + 1))
            SaveSetting("メタファイル コンポーザ", "CustColors", CStr(k), CStr(LastColor))
            ' A second SetColor moves the tick onto SelectedButton now that it holds the color.
            SetColor(LastColor, False, True)
        End If

    End Sub

    Private Sub frmColor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Cancel closes the modal form; the Show functions then return False and leave ColInOut
        ' and TrpInOut unchanged.
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub

    ''' <summary>
    ''' Opens the picker with its top-left at the screen point of Ctr's bottom-left corner, so it
    ''' drops just below Ctr. A nonzero TrpInOut starts in transparent mode. Only on OK are both
    ''' ByRef arguments overwritten and True returned; otherwise the function's default False is
    ''' returned.
    ''' </summary>
    Public Function ShowAt(ByVal Ctr As Control, ByRef ColInOut As Integer, ByRef TrpInOut As Integer, _
    Optional ByRef title As String = "色の設定") As Boolean

        SetColor(ColInOut, CBool(TrpInOut), False)

        Me.StartPosition = Windows.Forms.FormStartPosition.Manual
        Me.Location = Ctr.PointToScreen(New Point(0, Ctr.Height))

        ' An empty title keeps the form's current caption.
        If Len(title) > 0 Then Me.Text = title

        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ColInOut = pCol
            TrpInOut = pTrp
            Return True

        End If

    End Function

    ''' <summary>
    ''' Same contract as ShowAt, but placed at the mouse pointer, or below frmFund.cmdTag whenever
    ''' frmFund is visible.
    ''' </summary>
    Public Function ShowNoPos(ByRef ColInOut As Integer, ByRef TrpInOut As Integer, _
        Optional ByRef title As String = "色の設定") As Boolean

        SetColor(ColInOut, CBool(TrpInOut), False)

        bOk = False

        Me.StartPosition = Windows.Forms.FormStartPosition.Manual
        Me.Location = MousePosition
        If frmFund.Visible = True Then
            Me.Location = frmFund.cmdTag.PointToScreen(New Point(0, frmFund.cmdTag.Height))
        End If

        If Len(title) > 0 Then Me.Text = title

        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ColInOut = pCol
            TrpInOut = pTrp
            Return True

        End If


    End Function

    ''' <summary>
    ''' Same contract as ShowAt, placed at the top-left of the client area of the window handle
    ''' hWndPos.
    ''' </summary>
    Public Function ShowLeftTop(ByVal hWndPos As Integer, ByRef ColInOut As Integer, ByRef TrpInOut As Integer, _
    Optional ByRef title As String = "色の設定") As Boolean

        Dim lngPos(3) As Integer
        SetColor(ColInOut, CBool(TrpInOut), False)

        ' GetClientRect reports the client rectangle with left and top at 0, and ClientToScreen
        ' maps that point to screen coordinates, which then become the form's location.
        Call GetClientRect(hWndPos, lngPos(0))
        Call ClientToScreen(hWndPos, lngPos(0))
        Me.Location = New Point(lngPos(0), lngPos(1))

        If Len(title) > 0 Then Me.Text = title

        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ColInOut = pCol
            TrpInOut = pTrp
            Return True

        End If

    End Function

    ''' <summary>
    ''' Same contract as ShowAt, opened at the mouse pointer and owned by hWndOwner.
    ''' </summary>
    Public Function ShowCurrentPos(ByVal hWndOwner As Form, ByRef ColInOut As Integer, ByRef TrpInOut As Integer, _
    Optional ByRef title As String = "色の設定") As Boolean

        SetColor(ColInOut, CBool(TrpInOut), False)

        'マウスカーソルのある位置に表示する
        Me.Location = MousePosition
        If Len(title) > 0 Then Me.Text = title

        If Me.ShowDialog(hWndOwner) = Windows.Forms.DialogResult.OK Then

            ColInOut = pCol
            TrpInOut = pTrp
            Return True

        End If

    End Function

    Public Function ShowCurrentPosV(ByVal hWndOwner As Form, ByRef ColInOut As Integer, ByRef TrpInOut As Integer, _
    Optional ByRef title As String = "色の設定") As Boolean

        SetColor(ColInOut, CBool(TrpInOut), False)

        'マウスカーソルのある位置に表示する
        Dim p As Point = MousePosition
        ' Centers the form vertically on the pointer: with the pointer at Y 500 and a form 300
        ' high, the top is 500 - 150 = 350.
        Me.Location = New Point(p.X, CInt2(p.Y - Me.Height / 2))
        If Len(title) > 0 Then Me.Text = title

        If Me.ShowDialog(hWndOwner) = Windows.Forms.DialogResult.OK Then

            ColInOut = pCol
            TrpInOut = pTrp
            Return True

        End If

    End Function

    ''' <summary>
    ''' Default indexer over the user swatches by name lookup in picColor, so index 3 returns
    ''' btnColorUser_3; an index outside 0 to 15 finds no control and yields Nothing.
    ''' </summary>
    Default Public ReadOnly Property btnColorUser(ByVal Index As Integer) As Button
        Get
            Return CType(picColor.Controls("btnColorUser_" & Index), Button)
        End Get
    End Property

    ''' <summary>
    ''' Same lookup for the presets, btnColor_0 to btnColor_55.
    ''' </summary>
    Public ReadOnly Property btnColor(ByVal Index As Integer) As Button
        Get
            Return CType(picColor.Controls("btnColor_" & Index), Button)
        End Get
    End Property

    ''' <summary>
    ''' LastColor holds the color last passed to SetColor or taken from the clipboard or MfActive;
    ''' SelectedButton is the swatch last right-clicked, the target of the menu commands.
    ''' </summary>
    Dim LastColor As Integer
    Dim SelectedButton As Button

    ''' <summary>
    ''' Opens frmUserColor seeded with the 16 user swatches and LastColor, placed over picColor's
    ''' top-left. On OK its swatches are copied back here and its Color becomes the result, closing
    ''' this picker with OK as a swatch click would; any other result changes nothing.
    ''' </summary>
    Private Sub btnColorUser_Create_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColorUser_Create.Click

        Dim intX As Integer
        Dim btns As Button
        Dim btnd As Button
        Dim dlg As frmUserColor

        dlg = frmUserColor

        For intX = 0 To 15
            btns = Me.btnColorUser(intX)
            btnd = dlg.btnColorUser(intX)
            btnd.BackColor = btns.BackColor
        Next intX
        dlg.Color = ColorTranslator.FromOle(LastColor)
        dlg.StartPosition = Windows.Forms.FormStartPosition.Manual
        dlg.Location = Me.picColor.PointToScreen(New Point(0, 0))
        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            System.Windows.Forms.Application.DoEvents()

            '色ボタンへの反映
            For intX = 0 To 15
                btnd = dlg.btnColorUser(intX)
                btns = Me.btnColorUser(intX)
                btns.BackColor = btnd.BackColor
                Me.ToolTip1.SetToolTip(btns, ColorTipText(btns.BackColor))
            Next intX

            pCol = CInt2(ColorTranslator.ToOle(dlg.Color))
            pTrp = 0 '透明色はなし
            btnd = Nothing
            dlg = Nothing
            Me.DialogResult = Windows.Forms.DialogResult.OK

        End If

    End Sub


    ''' <summary>
    ''' Sizes the form so its client area exactly fits picColor, using the gap between outer and
    ''' client size. E.g. Width 216 with ClientSize.Width 200 gives spW 16, so a 300-wide picColor
    ''' makes the form 316 wide.
    ''' </summary>
    Private Sub frmColor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim spW As Integer = Me.Width - Me.ClientSize.Width
        Dim spH As Integer = Me.Height - Me.ClientSize.Height

        Me.Width = Me.picColor.Width + spW
        Me.Height = Me.picColor.Height + spH

        With frmMain
            Dim i As Integer
            ' Preset tooltips are set once here because presets are never recolored.
            For i = 0 To 55
                ToolTip1.SetToolTip(Me.btnColor(i), ColorTipText(Me.btnColor(i).BackColor))
            Next
        End With

    End Sub

    Private Sub btnColorUser_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
    btnColorUser_0.MouseDown, btnColorUser_1.MouseDown, btnColorUser_2.MouseDown, btnColorUser_3.MouseDown, _
    btnColorUser_4.MouseDown, btnColorUser_5.MouseDown, btnColorUser_6.MouseDown, btnColorUser_7.MouseDown, _
    btnColorUser_8.MouseDown, btnColorUser_9.MouseDown, btnColorUser_10.MouseDown, btnColorUser_11.MouseDown, _
    btnColorUser_12.MouseDown, btnColorUser_13.MouseDown, btnColorUser_14.MouseDown, btnColorUser_15.MouseDown

        ' Only the right button opens the menu; left clicks go to btnColor_Click.
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub


        ' Paste is always offered on user swatches; the MfActive item needs MfActive to be set.
        Me.MenuPasteRGB.Enabled = True
        Me.MenuRGBFromAO.Enabled = (Not MfActive Is Nothing)
        SelectedButton = CType(sender, Button)
        ' The menu opens at the centre of the button, half its width and height from its corner.
        Me.MenuColor.Show(SelectedButton, CInt2(SelectedButton.Width / 2), CInt2(SelectedButton.Height / 2))

    End Sub

    Private Sub MenuCopyRGB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyRGB.Click

        ' Copies the right-clicked swatch's color as an OLE value through ClipboardSetRGB.
        ClipboardSetRGB(System.Drawing.ColorTranslator.ToOle(SelectedButton.BackColor))

    End Sub

    Private Sub MenuPasteRGB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPasteRGB.Click

        Dim i As Integer

        i = ClipboardGetRGB()

        ' A negative return from ClipboardGetRGB means no usable color, and the paste is dropped.
        If i < 0 Then
            Exit Sub
        End If

        LastColor = i
        SetCustomColor()

    End Sub

    Private Sub btnColor_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
    btnColor_0.MouseDown, btnColor_1.MouseDown, btnColor_2.MouseDown, btnColor_3.MouseDown, _
    btnColor_4.MouseDown, btnColor_5.MouseDown, btnColor_6.MouseDown, btnColor_7.MouseDown, _
    btnColor_8.MouseDown, btnColor_9.MouseDown, btnColor_10.MouseDown, btnColor_11.MouseDown, _
    btnColor_12.MouseDown, btnColor_13.MouseDown, btnColor_14.MouseDown, btnColor_15.MouseDown, _
    btnColor_16.MouseDown, btnColor_17.MouseDown, btnColor_18.MouseDown, btnColor_19.MouseDown, _
    btnColor_20.MouseDown, btnColor_21.MouseDown, btnColor_22.MouseDown, btnColor_23.MouseDown, _
    btnColor_24.MouseDown, btnColor_25.MouseDown, btnColor_26.MouseDown, btnColor_27.MouseDown, _
    btnColor_28.MouseDown, btnColor_29.MouseDown, btnColor_30.MouseDown, btnColor_31.MouseDown, _
    btnColor_32.MouseDown, btnColor_33.MouseDown, btnColor_34.MouseDown, btnColor_35.MouseDown, _
    btnColor_36.MouseDown, btnColor_37.MouseDown, btnColor_38.MouseDown, btnColor_39.MouseDown, _
    btnColor_40.MouseDown, btnColor_41.MouseDown, btnColor_42.MouseDown, btnColor_43.MouseDown, _
    btnColor_44.MouseDown, btnColor_45.MouseDown, btnColor_46.MouseDown, btnColor_47.MouseDown, _
    btnColor_48.MouseDown, btnColor_49.MouseDown, btnColor_50.MouseDown, btnColor_51.MouseDown, _
    btnColor_52.MouseDown, btnColor_53.MouseDown, btnColor_54.MouseDown, btnColor_55.MouseDown

        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub

        ' Paste and the MfActive item are disabled so a preset can never become SelectedButton in
        ' SetCustomColor; copying is not affected.
        Me.MenuPasteRGB.Enabled = False
        Me.MenuRGBFromAO.Enabled = False

        SelectedButton = CType(sender, Button)
        Me.MenuColor.Show(SelectedButton, CInt2(SelectedButton.Width / 2), CInt2(SelectedButton.Height / 2))

    End Sub

    Private Sub MenuRGBFromAO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuRGBFromAO.Click

        Try
            ' Any exception from GetTypicalColor or SetCustomColor is swallowed and the command
            ' ends silently; if GetTypicalColor throws, LastColor stays as it was.
            LastColor = MfActive.GetTypicalColor()
            SetCustomColor()
        Catch ex As Exception
        End Try

    End Sub
End Class
