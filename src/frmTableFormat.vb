' Edits a table's format: six kinds of line (outer top and bottom, outer left and right, inner
' horizontal, inner vertical, the line under the first row and the line right of the first
' column), background colors, sizes and a row limit. XFuncStr carries settings in and out as one
' pipe-delimited string. Its setter spreads the string over the controls and the private line
' fields, and its getter rebuilds it in the same field order. Check boxes, color pickers and line
' buttons redraw picSample, whose Paint handler draws a fixed 4-column by 5-row sample from the
' current fields, and clicks on that sample toggle the matching check box. When the user dismisses
' the form it hides instead of closing, so its fields survive for the next showing.
Option Strict Off
Option Explicit On

Public Class frmTableFormat

    Public Centered As Boolean

    ''' <summary>
    ''' Line colors as OLE color values, one per line kind; Paint converts them with
    ''' ColorTranslator.FromOle, and the setter of XFuncStr clamps negatives to 0.
    ''' </summary>
    Private colTop As Integer
    Private colHorz As Integer
    Private colOuterUD As Integer
    Private colOuterLR As Integer
    Private colVert As Integer
    Private colLeft As Integer
    ''' <summary>
    ''' Line widths; the setter of XFuncStr replaces any value of 0 or less with 1, and
    ''' PreviewPenWidth draws anything under 1 as 1 pixel.
    ''' </summary>
    Private lwTop As Single
    Private lwHorz As Single
    Private lwOuterUD As Single
    Private lwOuterLR As Single
    Private lwVert As Single
    Private lwLeft As Single
    ''' <summary>
    ''' Line style numbers, assigned straight to Pen.DashStyle in Paint, so 0 is solid, 1 dash, 2
    ''' dot and so on in DashStyle order.
    ''' </summary>
    Private lsTop As Integer
    Private lsHorz As Integer
    Private lsOuterUD As Integer
    Private lsOuterLR As Integer
    Private lsVert As Integer
    Private lsLeft As Integer
    ''' <summary>
    ''' Extra per-line values that travel with style, width and color to the line-style dialog and
    ''' into XFuncStr; nothing else in this class reads them.
    ''' </summary>
    Private lpTop As Single
    Private lpHorz As Single
    Private lpOuterUD As Single
    Private lpOuterLR As Single
    Private lpVert As Single
    Private lpLeft As Single
    ''' <summary>
    ''' Pointer position saved by MouseDown, because the Click event carries no coordinates;
    ''' picSample_Click reads these and overwrites them.
    ''' </summary>
    Private MouseX As Integer
    Private MouseY As Integer

    ''' <summary>
    ''' The getter joins 46 fields with "|" in a fixed order: min width and height, the outer
    ''' up/down and left/right lines (flag, color, width), cell and corner backgrounds, horizontal
    ''' and vertical lines, first-row and first-column lines each followed by its background,
    ''' baseline, two placeholder 1s, the six styles, the six lp values, first-row height and
    ''' first-column width with their flags, spacing, the auto-width flag and max rows.
    ''' </summary>
    Public Property XFuncStr() As String
        Get
            '旧形式の引数
            XFuncStr = txtMinWidth.Text & "|" & (txtHeight.Text & "|" & CStr(chkOuterUD.CheckState) & "|" & CStr(colOuterUD) & "|" & CStr(lwOuterUD) & "|" & CStr(chkOuterLR.CheckState)) & "|" & CStr(colOuterLR) & "|" & CStr(lwOuterLR) & "|" & CStr(colCellBack.Color2) & "|" & CStr(colLeftTop.Color2) & "|" & CStr(chkHorz.CheckState) & "|" & CStr(colHorz) & "|" & CStr(lwHorz) & "|" & CStr(chkVert.CheckState) & "|" & CStr(colVert) & "|" & CStr(lwVert) & "|" & CStr(chkTop.CheckState) & "|" & CStr(colTop) & "|" & CStr(lwTop) & "|" & CStr(colTopBack.Color2) & "|" & CStr(chkLeft.CheckState) & "|" & CStr(colLeft) & "|" & CStr(lwLeft) & "|" & CStr(colLeftBack.Color2) & "|" & txtBaseline.Text & "|1|1|" & CStr(lsOuterUD) & "|" & CStr(lsOuterLR) & "|" & CStr(lsHorz) & "|" & CStr(lsVert) & "|" & CStr(lsTop) & "|" & CStr(lsLeft) & "|" & CStr(lpOuterUD) & "|" & CStr(lpOuterLR) & "|" & CStr(lpHorz) & "|" & CStr(lpVert) & "|" & (CStr(lpTop) & "|" & CStr(lpLeft) & "|" & CStr(chkTopHeight.CheckState) & "|" & txtTopHeight.Text & "|" & CStr(chkLeftWidth.CheckState) & "|" & txtLeftWidth.Text & "|" & txtSpace.Text & "|" & CCheck2(chkAutoWidth.CheckState = System.Windows.Forms.CheckState.Unchecked)) & "|" & txtMaxRows.Text
        End Get
        Set(ByVal Value As String)

            ' Successive calls on Value yield successive fields, so the reads below must stay in
            ' exactly the getter's order; a new field has to go at the same position on both
            ' sides.
            txtMinWidth.Text = GetParam(Value)
            txtHeight.Text = GetParam(Value)

            chkOuterUD.CheckState = CType(GetParamLng(Value), System.Windows.Forms.CheckState)
            colOuterUD = GetParamLng(Value)
            lwOuterUD = GetParamSng(Value)
            ' A negative color becomes 0 and a width of 0 or less becomes 1. The same clamp
            ' follows each of the six lines, so a zero width field still gives a visible line.
            If colOuterUD < 0 Then colOuterUD = 0
            If lwOuterUD <= 0 Then lwOuterUD = 1

            chkOuterLR.CheckState = CType(GetParamLng(Value), System.Windows.Forms.CheckState)
            colOuterLR = GetParamLng(Value)
            lwOuterLR = GetParamSng(Value)
            If colOuterLR < 0 Then colOuterLR = 0
            If lwOuterLR <= 0 Then lwOuterLR = 1

            ' Background colors are kept as read, with no clamping; a negative value is what tells
            ' Paint to leave that area unfilled or use the window color.
            colCellBack.Color2 = GetParamLng(Value)
            colLeftTop.Color2 = GetParamLng(Value)

            chkHorz.CheckState = CType(GetParamLng(Value), System.Windows.Forms.CheckState)
            colHorz = GetParamLng(Value)
            lwHorz = GetParamSng(Value)
            If colHorz < 0 Then colHorz = 0
            If lwHorz <= 0 Then lwHorz = 1

            chkVert.CheckState = CType(GetParamLng(Value), System.Windows.Forms.CheckState)
            colVert = GetParamLng(Value)
            lwVert = GetParamSng(Value)
            If colVert < 0 Then colVert = 0
            If lwVert <= 0 Then lwVert = 1

            chkTop.CheckState = CType(GetParamLng(Value), System.Windows.Forms.CheckState)
            colTop = GetParamLng(Value)
            lwTop = GetParamSng(Value)
            ' For the first row and first column, the background color lies between the width and
            ' the clamp, matching where the getter writes it.
            colTopBack.Color2 = GetParamLng(Value)
            If colTop < 0 Then colTop = 0
            If lwTop <= 0 Then lwTop = 1

            chkLeft.CheckState = CType(GetParamLng(Value), System.Windows.Forms.CheckState)
            colLeft = GetParamLng(Value)
            lwLeft = GetParamSng(Value)
            colLeftBack.Color2 = GetParamLng(Value)
            If colLeft < 0 Then colLeft = 0
            If lwLeft <= 0 Then lwLeft = 1

            txtBaseline.Text = GetParam(Value)

            ' The getter writes two fixed 1 fields here; they are read and discarded only to keep
            ' the position in step.
            Dim nDummy As Integer
            nDummy = GetParamLng(Value)
            nDummy = GetParamLng(Value)

            lsOuterUD = GetParamLng(Value)
            lsOuterLR = GetParamLng(Value)
            lsHorz = GetParamLng(Value)
            lsVert = GetParamLng(Value)
            lsTop = GetParamLng(Value)
            lsLeft = GetParamLng(Value)
            lpOuterUD = GetParamSng(Value)
            lpOuterLR = GetParamSng(Value)
            lpHorz = GetParamSng(Value)
            lpVert = GetParamSng(Value)
            lpTop = GetParamSng(Value)
            lpLeft = GetParamSng(Value)
            chkTopHeight.CheckState = CType(GetParamLng(Value), System.Windows.Forms.CheckState)
            ' The size goes through GetParamSng and CStr, so the text box gets the number
            ' rewritten as a string rather than the raw field text.
            txtTopHeight.Text = CStr(GetParamSng(Value))
            chkLeftWidth.CheckState = CType(GetParamLng(Value), System.Windows.Forms.CheckState)
            txtLeftWidth.Text = CStr(GetParamSng(Value))
            txtSpace.Text = CStr(GetParamLng(Value))
            ' A field value of 0 turns auto width on and any other value turns it off; this pairs
            ' with the getter, which writes CCheck2 of the unchecked state.
            chkAutoWidth.Checked = CBool(GetParamLng(Value) = 0)


            ' A stored limit of 0 is shown as 100 rows.
            Dim maxrows As Integer = GetParamLng(Value)
            If maxrows = 0 Then
                maxrows = 100
            End If
            txtMaxRows.Text = CStr(maxrows)
        End Set
    End Property

    ''' <summary>
    ''' A close by the user only hides the form, so the same instance keeps its fields and can be
    ''' shown again. Closes for other reasons, such as application exit, go ahead.
    ''' </summary>
    Private Sub frmTableFormat_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as cmdHelp.
    ''' </summary>
    Private Sub frmTableFormat_KeyDown(ByVal TheSender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            ShowHelp(0, "tooltable", "format")
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only the first-row and first-column buttons are synced here. The others follow their check
    ''' boxes through the CheckedChanged handlers.
    ''' </summary>
    Private Sub frmTableFormat_Load(ByVal TheSender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ボタン
        cmdTop.Enabled = chkTop.Checked
        cmdLeft.Enabled = chkLeft.Checked
    End Sub

    Private Sub chkHorz_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHorz.CheckedChanged
        cmdHorz.Enabled = chkHorz.Checked
        picSample.Refresh()
    End Sub

    ''' <summary>
    ''' The corner color is enabled only while both the first row and the first column are on, which
    ''' is the same condition Paint uses to fill the corner; chkTop_CheckedChanged keeps the same
    ''' rule.
    ''' </summary>
    Private Sub chkLeft_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLeft.CheckedChanged
        cmdLeft.Enabled = chkLeft.Checked
        colLeftBack.Enabled = chkLeft.Checked
        colLeftTop.Enabled = chkLeft.Checked And chkTop.Checked
        picSample.Refresh()
    End Sub

    ''' <summary>
    ''' The width and height boxes depend on their flags but do not appear in the preview, so no
    ''' refresh is needed.
    ''' </summary>
    Private Sub chkLeftWidth_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLeftWidth.CheckedChanged
        txtLeftWidth.Enabled = chkLeftWidth.Checked
    End Sub

    Private Sub chkOuterLR_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOuterLR.CheckedChanged
        cmdOuterLR.Enabled = chkOuterLR.Checked
        picSample.Refresh()
    End Sub

    Private Sub chkOuterUD_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOuterUD.CheckedChanged
        cmdOuterUD.Enabled = chkOuterUD.Checked
        picSample.Refresh()
    End Sub

    Private Sub chkTop_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTop.CheckedChanged
        cmdTop.Enabled = chkTop.Checked
        colTopBack.Enabled = chkTop.Checked
        colLeftTop.Enabled = chkTop.Checked And chkLeft.Checked
        picSample.Refresh()
    End Sub

    Private Sub chkTopHeight_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTopHeight.CheckedChanged
        txtTopHeight.Enabled = chkTopHeight.Checked
    End Sub

    Private Sub chkVert_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkVert.CheckedChanged
        cmdVert.Enabled = chkVert.Checked
        picSample.Refresh()
    End Sub

    ''' <summary>
    ''' Runs only while the form is visible, so checks set by the XFuncStr setter before showing do
    ''' not prompt. When the user agrees, the opposite of the checked state is saved as
    ''' TableFixedWidth; for example, unchecking saves the string True.
    ''' </summary>
    Private Sub chkAutoWidth_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkAutoWidth.CheckedChanged
        If Me.Visible Then
            Dim msg As String
            If chkAutoWidth.Checked Then
                msg = "列幅を自動的に広げます。"
            Else
                msg = "列幅を固定します。"
            End If
            If GMsgBox(msg & "<BR>" & "この設定を規定値にしますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes Then
                Dim str As String
                str = Not chkAutoWidth.Checked
                SaveSetting("メタファイル コンポーザ", "Setting", "TableFixedWidth", str)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each line button passes that line's style, width, extra value and color to the shared
    ''' line-style dialog along with the button's window handle. It then redraws, so the preview
    ''' shows the fields as they stand after the dialog.
    ''' </summary>
    Private Sub cmdHorz_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHorz.Click
        frmLineStyle.Text = "横罫線の設定"
        frmLineStyle.ShowDialog_Renamed(Me, cmdHorz.Handle.ToInt32, lsHorz, lwHorz, lpHorz, colHorz)
        picSample.Refresh()
    End Sub

    Private Sub cmdLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLeft.Click
        frmLineStyle.Text = "1列目の境界線の設定"
        frmLineStyle.ShowDialog_Renamed(Me, cmdLeft.Handle.ToInt32, lsLeft, lwLeft, lpLeft, colLeft)
        picSample.Refresh()
    End Sub

    Private Sub cmdOuterLR_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOuterLR.Click
        frmLineStyle.Text = "左右の外枠の設定"
        frmLineStyle.ShowDialog_Renamed(Me, cmdOuterLR.Handle.ToInt32, lsOuterLR, lwOuterLR, lpOuterLR, colOuterLR)
        picSample.Refresh()
    End Sub

    Private Sub cmdOuterUD_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOuterUD.Click
        frmLineStyle.Text = "上下の外枠の設定"
        frmLineStyle.ShowDialog_Renamed(Me, cmdOuterUD.Handle.ToInt32, lsOuterUD, lwOuterUD, lpOuterUD, colOuterUD)
        picSample.Refresh()
    End Sub

    Private Sub cmdTop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTop.Click
        frmLineStyle.Text = "1行目の境界線の設定"
        frmLineStyle.ShowDialog_Renamed(Me, cmdTop.Handle.ToInt32, lsTop, lwTop, lpTop, colTop)
        picSample.Refresh()
    End Sub

    Private Sub cmdVert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVert.Click
        frmLineStyle.Text = "縦罫線の設定"
        frmLineStyle.ShowDialog_Renamed(Me, cmdVert.Handle.ToInt32, lsVert, lwVert, lpVert, colVert)
        picSample.Refresh()
    End Sub

    ''' <summary>
    ''' Cancel keeps focus in the box until a positive value is entered; txtTopHeight, txtLeftWidth
    ''' and txtMinWidth apply the same rule to their own boxes.
    ''' </summary>
    Private Sub txtHeight_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtHeight.Validating
        If Eval(txtHeight.Text).Real <= 0 Then
            GMsgBox("行の高さに0以下の値は設定できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            e.Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' Each background color change only redraws the sample, since Paint reads Color2 directly.
    ''' </summary>
    Private Sub colCellBack_ColorChanged() Handles colCellBack.ColorChanged
        picSample.Refresh()
    End Sub

    Private Sub colLeftTop_ColorChanged() Handles colLeftTop.ColorChanged
        picSample.Refresh()
    End Sub

    Private Sub colTopBack_ColorChanged() Handles colTopBack.ColorChanged
        picSample.Refresh()
    End Sub

    Private Sub colLeftBack_ColorChanged() Handles colLeftBack.ColorChanged
        picSample.Refresh()

    End Sub

    ''' <summary>
    ''' Uses the same geometry as Paint: with a 204x254 client area, w=200, h=250, wc=50 and hc=50.
    ''' Each hit band is 5 pixels deep, from the line's offset through offset plus 4.
    ''' </summary>
    Private Sub picSample_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picSample.Click
        Dim cols As Integer = 4
        Dim rows As Integer = 5
        Dim w, h, wc, hc As Single
        Dim bx, by As Boolean

        w = picSample.ClientRectangle.Width - 4
        h = picSample.ClientRectangle.Height - 4
        wc = w / cols
        hc = h / rows

        ' Bands are tested in order: top edge, bottom edge, first-row line, left edge, right edge,
        ' first-column line. A point inside two bands toggles only the first match; for example,
        ' (100, 52) with hc=50 toggles chkTop.
        If (0 <= MouseY And MouseY <= 4) And 4 < MouseX And MouseX < w Then
            Me.chkOuterUD.Checked = Not Me.chkOuterUD.Checked
            Exit Sub

        ElseIf (h <= MouseY And MouseY <= h + 4) And 4 < MouseX And MouseX < w Then
            Me.chkOuterUD.Checked = Not Me.chkOuterUD.Checked
            Exit Sub

        ElseIf (hc <= MouseY And MouseY <= hc + 4) And 4 < MouseX And MouseX < w Then
            Me.chkTop.Checked = Not Me.chkTop.Checked
            Exit Sub

        ElseIf (0 <= MouseX And MouseX <= 4) And 4 < MouseY And MouseY < h Then
            Me.chkOuterLR.Checked = Not Me.chkOuterLR.Checked
            Exit Sub

        ElseIf (w <= MouseX And MouseX <= w + 4) And 4 < MouseY And MouseY < h Then
            Me.chkOuterLR.Checked = Not Me.chkOuterLR.Checked
            Exit Sub

        ElseIf (wc <= MouseX And MouseX <= wc + 4) And 4 < MouseY And MouseY < h Then
            Me.chkLeft.Checked = Not Me.chkLeft.Checked
            Exit Sub

        Else
            ' Inner lines: the loop subtracts the cell width until X reaches 0 or below and sets
            ' bx if any remainder falls in 0 to 4. For X=103 and wc=50 the remainders are 53, 3
            ' (bx set) and -47; for Y=77 and hc=50 they are 27 and -23, so only chkVert toggles.
            Do While MouseX > 0
                MouseX = MouseX - CInt2(wc)
                If 0 <= MouseX And MouseX <= 4 Then bx = True
            Loop

            Do While MouseY > 0
                MouseY = MouseY - CInt2(hc)
                If 0 <= MouseY And MouseY <= 4 Then by = True
            Loop

            ' Near the crossing of an inner horizontal and an inner vertical line, both flags are
            ' set and nothing toggles.
            If bx And by Then
            Else
                If bx Then
                    Me.chkVert.Checked = Not Me.chkVert.Checked
                End If
                If by Then
                    Me.chkHorz.Checked = Not Me.chkHorz.Checked
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' MouseDown fires before Click and refreshes the position on every press, so the values
    ''' changed by the Click loops never carry over.
    ''' </summary>
    Private Sub picSample_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picSample.MouseDown
        MouseX = eventArgs.X
        MouseY = eventArgs.Y
    End Sub

    ''' <summary>
    ''' Backgrounds are drawn first and lines after, so later layers cover earlier ones. The corner
    ''' covers both heading fills, the first-row and first-column lines cover the inner lines they
    ''' share a position with, and the outer frame comes last. With a 204x254 client area, xl=200,
    ''' yl=250, wc=50, hc=50, and the horizontal lines fall at y=52, 102, 152 and 202.
    ''' </summary>
    Private Sub picSample_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles picSample.Paint
        Dim xl, yl As Integer
        Dim cols As Integer = 4
        Dim rows As Integer = 5
        Dim wc, hc As Integer
        Dim i As Integer

        xl = picSample.ClientRectangle.Width - 4
        yl = picSample.ClientRectangle.Height - 4
        wc = CInt2(xl / cols)
        hc = CInt2(yl / rows)

        With eventArgs.Graphics
            ' A negative cell color means no color is set, and the whole area falls back to the
            ' system window brush.
            If colCellBack.Color2 >= 0 Then
                Using br As New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(colCellBack.Color2))
                    .FillRectangle(br, New System.Drawing.Rectangle(2, 2, xl, yl))
                End Using
            Else
                .FillRectangle(System.Drawing.SystemBrushes.Window, New System.Drawing.Rectangle(2, 2, xl, yl))
            End If

            ' Heading fills apply only when that heading is enabled and its color is not negative.
            If chkLeft.Checked And colLeftBack.Color2 >= 0 Then
                Using br As New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(colLeftBack.Color2))
                    .FillRectangle(br, New System.Drawing.Rectangle(2, 2, wc, yl))
                End Using
            End If

            If chkTop.Checked And colTopBack.Color2 >= 0 Then
                Using br As New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(colTopBack.Color2))
                    .FillRectangle(br, New System.Drawing.Rectangle(2, 2, xl, hc))
                End Using
            End If

            If chkTop.Checked And chkLeft.Checked And colLeftTop.Color2 >= 0 Then
                Using br As New System.Drawing.SolidBrush(System.Drawing.ColorTranslator.FromOle(colLeftTop.Color2))
                    .FillRectangle(br, New System.Drawing.Rectangle(2, 2, wc, hc))
                End Using
            End If

            If chkHorz.Checked Then
                Using pen As New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(colHorz), PreviewPenWidth((lwHorz)))
                    ' The integer style is converted to the DashStyle enum implicitly, which
                    ' Option Strict Off permits.
                    pen.DashStyle = lsHorz
                    For i = 1 To rows - 1
                        .DrawLine(pen, 2, 2 + hc * i, 2 + xl, 2 + hc * i)
                    Next
                End Using
            End If

            If chkVert.Checked Then
                Using pen As New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(colVert), PreviewPenWidth((lwVert)))
                    pen.DashStyle = lsVert
                    For i = 1 To cols - 1
                        .DrawLine(pen, 2 + wc * i, 2, 2 + wc * i, 2 + yl)
                    Next
                End Using
            End If

            ' The first-row line shares its y with the first inner horizontal line, so it covers
            ' that line when both are on.
            If chkTop.Checked Then
                Using pen As New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(colTop), PreviewPenWidth((lwTop)))
                    pen.DashStyle = lsTop
                    .DrawLine(pen, 2, 2 + hc, 2 + xl, 2 + hc)
                End Using
            End If

            If chkLeft.Checked Then
                Using pen As New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(colLeft), PreviewPenWidth((lwLeft)))
                    pen.DashStyle = lsLeft
                    .DrawLine(pen, 2 + wc, 2, 2 + wc, 2 + yl)
                End Using
            End If

            If chkOuterUD.Checked Then
                Using pen As New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(colOuterUD), PreviewPenWidth((lwOuterUD)))
                    pen.DashStyle = lsOuterUD
                    .DrawLine(pen, 2, 2, 2 + xl, 2)
                    .DrawLine(pen, 2, 2 + yl, 2 + xl, 2 + yl)
                End Using
            End If

            If chkOuterLR.Checked Then
                Using pen As New System.Drawing.Pen(System.Drawing.ColorTranslator.FromOle(colOuterLR), PreviewPenWidth((lwOuterLR)))
                    pen.DashStyle = lsOuterLR
                    .DrawLine(pen, 2, 2, 2, 2 + yl)
                    .DrawLine(pen, 2 + xl, 2, 2 + xl, 2 + yl)
                End Using
            End If

        End With
    End Sub

    ''' <summary>
    ''' The width arrives as a string, converted from the Single at the call, and is run through
    ''' Eval; anything under 1, such as 0.5, draws as 1 pixel.
    ''' </summary>
    Private Function PreviewPenWidth(ByVal s As String) As Single
        PreviewPenWidth = CSng(Eval(s).Real)
        If PreviewPenWidth < 1 Then PreviewPenWidth = 1
    End Function

    ''' <summary>
    ''' Rejects only when both counts are 1 or less, so 1x3 and 3x1 pass but 1x1 does not. txtRows
    ''' runs the same check, so editing either box catches it.
    ''' </summary>
    Private Sub txtCols_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCols.Validating
        Dim rows As Integer = CInt2(Eval(txtRows.Text).Real)
        Dim cols As Integer = CInt2(Eval(txtCols.Text).Real)
        If rows <= 1 And cols <= 1 Then
            GMsgBox("テーブルのサイズを1行×1列に設定することはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            e.Cancel = True
        End If
    End Sub

    Private Sub txtLeftWidth_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLeftWidth.Validating
        If Eval(txtLeftWidth.Text).Real <= 0 Then
            GMsgBox("セルの横幅に0以下の値は設定できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            e.Cancel = True
        End If
    End Sub

    Private Sub txtMinWidth_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMinWidth.Validating
        If Eval(txtMinWidth.Text).Real <= 0 Then
            GMsgBox("セルの横幅に0以下の値は設定できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            e.Cancel = True
        End If
    End Sub


    Private Sub txtRows_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRows.Validating
        Dim rows As Integer = CInt2(Eval(txtRows.Text).Real)
        Dim cols As Integer = CInt2(Eval(txtCols.Text).Real)
        If rows <= 1 And cols <= 1 Then
            GMsgBox("テーブルのサイズを1行×1列に設定することはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            e.Cancel = True
        End If
    End Sub

    Private Sub txtTopHeight_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTopHeight.Validating
        If Eval(txtTopHeight.Text).Real <= 0 Then
            GMsgBox("行の高さに0以下の値は設定できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the same help topic as pressing F1 on the form.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "tooltable", "format")
    End Sub
End Class
