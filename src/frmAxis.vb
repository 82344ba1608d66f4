' Provides the axis settings dialog: it loads an MfMake object's axis limits, tick settings, label
' formats, grid and 3D options into its controls (SetData), keeps them consistent as the user
' edits, and writes them back (GetData). Twelve radio buttons select the axis type. ControlEnabled
' turns the dependent fields on or off for that type and for the log, tick-label and 3D check
' boxes, and each change handler calls it again. cmdOK_Click runs the validation chain (CheckLog,
' CheckTick, CheckTick2) before returning OK. Popup menu items either close with an option code or
' swap the X and Y settings.
Option Strict Off
Option Explicit On

Public Class frmAxis
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set from the last character of the clicked popup menu item's name just before the dialog
    ''' returns OK; the caller reads it after the dialog closes.
    ''' </summary>
    Public OptionMode As Integer
    Public Centered As Boolean
    ''' <summary>
    ''' Stays False until the constructor has filled the combo boxes, so the CheckedChanged raised
    ''' by checking optType_0 during construction does not run ControlEnabled too early.
    ''' </summary>
    Private bInitialized As Boolean
    ''' <summary>
    ''' Records which format combo asked for the detailed-format input box: 1 for X, 2 for Y, 0 for
    ''' none. It is set by the SelectedIndexChanged handlers and cleared by cmbTimer_Tick.
    ''' </summary>
    Private nIndexCombo As Integer

    ''' <summary>
    ''' Returns the index (0 to 11) of the first checked type button, found through the default
    ''' property, so Me(i) is optType_i. If no button is checked, the function returns the Integer
    ''' default of 0.
    ''' </summary>
    Public Function AxisType() As Integer
        Dim ControlIndex As Integer
        For ControlIndex = 0 To 11
            If Me(ControlIndex).Checked Then
                AxisType = ControlIndex
                Exit Function
            End If
        Next ControlIndex
    End Function
    ''' <summary>
    ''' Handles popup items 1 to 5. For example, PopupMenuOption_3 gives "3", which CInt2 turns into
    ''' OptionMode 3. Setting DialogResult then closes the modal dialog with OK, without the checks
    ''' in cmdOK_Click.
    ''' </summary>
    Private Sub PopupMenuOption_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuOption_1.Click, PopupMenuOption_2.Click, PopupMenuOption_3.Click, PopupMenuOption_4.Click, PopupMenuOption_5.Click
        With CType(eventSender, System.Windows.Forms.ToolStripMenuItem)
            Dim strName As String = CType(eventSender, System.Windows.Forms.ToolStripMenuItem).Name
            OptionMode = CInt2(Strings.Right(strName, 1))
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End With
    End Sub
    Private Sub cmdOption_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOption.Click
        ' Opens the option menu at the top centre of the button.
        PopupMenuOption.Show(cmdOption, New System.Drawing.Point(cmdOption.Width \ 2, 0))
    End Sub

    Private Sub frmAxis_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' This is the first ControlEnabled pass that does real work, because bInitialized is
        ' already True when Load runs.
        Call ControlEnabled()
    End Sub
    Public Sub New()
        MyBase.New()

        '---------------------------------------------------------------
        '  この呼び出しは、Windows フォーム デザイナーで必要です。
        '---------------------------------------------------------------
        InitializeComponent()
        '-------------------------------------------------------------------------
        '   編集欄の設定
        '-------------------------------------------------------------------------
        With Me.cmbXStrFormat
            ' The index comments matter: the last item ("詳細...") is not a format. Choosing it
            ' opens the free-form input box through cmbXStrFormat_SelectedIndexChanged and
            ' cmbTimer. Item 0 ("なし") is stored as an empty string by GetData.
            .Items.Add("なし")                          '0
            .Items.Add("0.0")                           '1
            .Items.Add("0.00")                          '2
            .Items.Add("0.0(0)")          '3
            .Items.Add("0.00(0)")         '4
            .Items.Add("n<pi>")                         '5
            .Items.Add("n<u.pi>")                       '6
            .Items.Add("(10E)")                         '7
            .Items.Add("(E)")                           '8
            .Items.Add("#<pi>")                         '9
            .Items.Add("#<u.pi>")                       '10
            .Items.Add("詳細...")                       '11
            ' MaxDropDownItems 12 shows all twelve entries without scrolling.
            .SelectedIndex = 0
            .MaxDropDownItems = 12
        End With
        ' Same list as the X combo; the Y handler relies on the same last-item rule.
        With Me.cmbYStrFormat
            .Items.Add("なし")                          '0
            .Items.Add("0.0")                           '1
            .Items.Add("0.00")                          '2
            .Items.Add("0.0(0)")          '3
            .Items.Add("0.00(0)")         '4
            .Items.Add("n<pi>")                         '5
            .Items.Add("n<u.pi>")                       '6
            .Items.Add("(10E)")                         '7
            .Items.Add("(E)")                           '8
            .Items.Add("#<pi>")                         '9
            .Items.Add("#<u.pi>")                       '10
            .Items.Add("詳細...")                       '11
            .SelectedIndex = 0
            .MaxDropDownItems = 12
        End With
        With Me.txtAxisWidth
            .Items.Add("0.5")
            .Items.Add("1")
            .Items.Add("1.5")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            ' Index 3 selects "2" as the default axis line width.
            .SelectedIndex = 3
        End With
        With Me.txtTickWidth
            .Items.Add("0.5")
            .Items.Add("1")
            .Items.Add("1.5")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            ' Index 0 selects "0.5" as the default grid line width.
            .SelectedIndex = 0
        End With
        ' This raises optType_CheckedChanged, but ControlEnabled does nothing yet because
        ' bInitialized is still False.
        Me.optType_0.Checked = True
        bInitialized = True
    End Sub
    ''' <summary>
    ''' Recomputes every Enabled state from scratch using the current type, log boxes, tick-string
    ''' boxes and 3D box. Calling it repeatedly gives the same result, so every change handler
    ''' simply calls it again.
    ''' </summary>
    Private Sub ControlEnabled()
        Dim ControlIndex As Integer
        Dim strType As String
        If bInitialized Then
            For ControlIndex = 0 To 11
                With Me(ControlIndex)
                    If .Checked Then
                        ' Turns the selected index into one hex digit (10 becomes "A", 11 becomes
                        ' "B"), so each type can be tested by membership in a short string with
                        ' InStr.
                        strType = Conversion.Hex(ControlIndex)
                        Exit For
                    End If
                End With
            Next ControlIndex

            ' Types 6, 7, 10 and 11 turn off the whole X-axis group.
            If InStr("67AB", strType) > 0 Then '左下,右上座標または縦横座標
                GroupBox1.Enabled = False
                txtXMin.Enabled = False
                txtXMax.Enabled = False
                txtXTickOrg.Enabled = False
                txtXTick.Enabled = False
                txtXTickLen.Enabled = False
                cmdXTickLen.Enabled = False
                txtXSubTick.Enabled = False
                txtXSubTickLen.Enabled = False
                cmdXSubTickLen.Enabled = False
                chkXLog.Enabled = False
                chkXTickStr.Enabled = False
            Else
                GroupBox1.Enabled = True
                txtXMin.Enabled = True
                txtXMax.Enabled = True
                ' With a log scale the tick origin and tick interval are not used, so they are
                ' enabled only when log is unchecked.
                txtXTickOrg.Enabled = (chkXLog.CheckState = System.Windows.Forms.CheckState.Unchecked)
                txtXTick.Enabled = (chkXLog.CheckState = System.Windows.Forms.CheckState.Unchecked)
                ' The X tick length is editable only for types 2, 3, 4, 5, 8 and 9. The sign
                ' button follows the text box, and its EnabledChanged handler swaps its image.
                txtXTickLen.Enabled = (InStr("234589", strType) > 0)
                cmdXTickLen.Enabled = txtXTickLen.Enabled
                ' X subticks exist only for types 0, 2, 4 and 8; the subtick interval also needs a
                ' linear scale, but the subtick length does not.
                txtXSubTick.Enabled = ((chkXLog.CheckState = System.Windows.Forms.CheckState.Unchecked) And (InStr("0248", strType) > 0))
                txtXSubTickLen.Enabled = (InStr("0248", strType) > 0)
                cmdXSubTickLen.Enabled = txtXSubTickLen.Enabled
                chkXLog.Enabled = True
                chkXTickStr.Enabled = True
            End If

            ' Types 4 and 5 turn off the whole Y-axis group.
            If InStr("45", strType) > 0 Then '左下,右上座標
                GroupBox2.Enabled = False
                txtYMin.Enabled = False
                txtYMax.Enabled = False
                txtYTickOrg.Enabled = False
                txtYTick.Enabled = False
                txtYTickLen.Enabled = False
                cmdYTickLen.Enabled = False
                txtYSubTick.Enabled = False
                txtYSubTickLen.Enabled = False
                cmdYSubTickLen.Enabled = False
                chkYLog.Enabled = False
                chkYTickStr.Enabled = False
            Else
                GroupBox2.Enabled = True
                txtYMin.Enabled = True
                txtYMax.Enabled = True
                txtYTickOrg.Enabled = (chkYLog.CheckState = System.Windows.Forms.CheckState.Unchecked)
                txtYTick.Enabled = (chkYLog.CheckState = System.Windows.Forms.CheckState.Unchecked)
                ' The Y tick length is editable for types 2, 3, 6, 7, 8, 9, 10 and 11.
                txtYTickLen.Enabled = (InStr("236789AB", strType) > 0)
                cmdYTickLen.Enabled = txtYTickLen.Enabled
                ' Y subticks exist for types 0, 2, 6, 8 and 10; the subtick interval also needs a
                ' linear scale.
                txtYSubTick.Enabled = ((chkYLog.CheckState = System.Windows.Forms.CheckState.Unchecked) And (InStr("0268A", strType) > 0))
                txtYSubTickLen.Enabled = (InStr("0268A", strType) > 0)
                cmdYSubTickLen.Enabled = txtYSubTickLen.Enabled
                chkYLog.Enabled = True
                chkYTickStr.Enabled = True
            End If
            ' The label spacing and format need both a checked and an enabled tick-string box. A
            ' disabled group therefore also disables its label fields, even when the box is still
            ' checked.
            txtXTickSpace.Enabled = chkXTickStr.Checked And chkXTickStr.Enabled
            txtYTickSpace.Enabled = chkYTickStr.Checked And chkYTickStr.Enabled
            cmbXStrFormat.Enabled = txtXTickSpace.Enabled
            cmbYStrFormat.Enabled = txtYTickSpace.Enabled
            ' The combo background is also set to ButtonFace when disabled, so the combo looks
            ' inactive.
            If cmbXStrFormat.Enabled Then
                cmbXStrFormat.BackColor = System.Drawing.SystemColors.Window
            Else
                cmbXStrFormat.BackColor = System.Drawing.SystemColors.ButtonFace
            End If
            If cmbYStrFormat.Enabled Then
                cmbYStrFormat.BackColor = System.Drawing.SystemColors.Window
            Else
                cmbYStrFormat.BackColor = System.Drawing.SystemColors.ButtonFace
            End If
            ' Grid width and grid colour apply only to types 0 and 1, or when the 3D axis is on.
            Dim bTickEnabled As Boolean = (InStr("01", strType) > 0) Or chk3DAxis.Checked
            txtTickWidth.Enabled = bTickEnabled
            If bTickEnabled Then
                txtTickWidth.BackColor = System.Drawing.SystemColors.Window
            Else
                txtTickWidth.BackColor = System.Drawing.SystemColors.ButtonFace
            End If
            colGridColor.Enabled = bTickEnabled
            chkGridColor.Enabled = bTickEnabled
            ' The spin buttons work only on log axes; the spin handlers step by a factor of 10.
            txtXMin.SpinDisabled = Not chkXLog.Checked
            txtXMax.SpinDisabled = Not chkXLog.Checked
            txtYMin.SpinDisabled = Not chkYLog.Checked
            txtYMax.SpinDisabled = Not chkYLog.Checked
        End If
    End Sub
    Private Sub optType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optType_0.CheckedChanged, optType_1.CheckedChanged, optType_10.CheckedChanged, optType_11.CheckedChanged, optType_2.CheckedChanged, optType_3.CheckedChanged, optType_4.CheckedChanged, optType_5.CheckedChanged, optType_6.CheckedChanged, optType_7.CheckedChanged, optType_8.CheckedChanged, optType_9.CheckedChanged
        ' CheckedChanged fires for both the button being cleared and the one being set, so
        ' ControlEnabled runs twice; the second pass sees the final state.
        HandleCheckButton(eventSender)
        Call ControlEnabled()
    End Sub
    Private Sub colGridColor_ColorChanged() Handles colGridColor.ColorChanged
        ' Choosing a colour also ticks the grid-colour box, so GetData stores the colour instead
        ' of an empty string.
        chkGridColor.Checked = True
    End Sub
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "toolaxis", "")
    End Sub
    Private Sub frmAxis_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ShowHelp(0, "toolaxis", "")
            eventArgs.Handled = True
        ElseIf KeyCode = System.Windows.Forms.Keys.F5 AndAlso eventArgs.Shift Then
            ' Shift+F5 calls frmMain.AlphaHide; F1 opens the same help topic as the Help button
            ' and marks the key handled.
            frmMain.AlphaHide()
        End If
    End Sub
    ''' <summary>
    ''' Each type button draws its own picture resource through DrawButtonImage with White as the
    ''' colour argument; the eleven handlers below differ only in resource and button.
    ''' </summary>
    Private Sub optType_0_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_0.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_GRID_SUBTICK, System.Drawing.Color.White, optType_0)
    End Sub
    Private Sub optType_1_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_1.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_GRID_TICK, System.Drawing.Color.White, optType_1)
    End Sub
    Private Sub optType_2_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_2.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_XY_SUBTICK, System.Drawing.Color.White, optType_2)
    End Sub
    Private Sub optType_3_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_3.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_XY_TICK, System.Drawing.Color.White, optType_3)
    End Sub
    Private Sub optType_4_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_4.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_X_SUBTICK, System.Drawing.Color.White, optType_4)
    End Sub
    Private Sub optType_5_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_5.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_X_TICK, System.Drawing.Color.White, optType_5)
    End Sub
    Private Sub optType_6_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_6.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_Y_SUBTICK, System.Drawing.Color.White, optType_6)
    End Sub
    Private Sub optType_7_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_7.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_Y_TICK, System.Drawing.Color.White, optType_7)
    End Sub
    Private Sub optType_8_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_8.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_BOX_SUBTICK, System.Drawing.Color.White, optType_8)
    End Sub
    Private Sub optType_9_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_9.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_BOX_TICK, System.Drawing.Color.White, optType_9)
    End Sub
    Private Sub optType_10_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_10.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_YL_SUBTICK, System.Drawing.Color.White, optType_10)
    End Sub
    Private Sub optType_11_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles optType_11.Paint
        Call DrawButtonImage(eventArgs, My.Resources.AXIS_YL_TICK, System.Drawing.Color.White, optType_11)
    End Sub
    ''' <summary>
    ''' Turning log on or off changes which tick fields and spin buttons are available.
    ''' </summary>
    Private Sub chkXLog_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkXLog.CheckedChanged
        Call ControlEnabled()
    End Sub
    Private Sub chkYLog_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkYLog.CheckedChanged
        Call ControlEnabled()
    End Sub
    Private Sub chkXTickStr_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkXTickStr.CheckedChanged
        Call ControlEnabled()
    End Sub
    Private Sub chkYTickStr_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkYTickStr.CheckedChanged
        Call ControlEnabled()
    End Sub
    ''' <summary>
    ''' Default property: Me(3) and optType(3) both find the control named "optType_3" by name. The
    ''' indexed loops and the X/Y swap depend on that naming.
    ''' </summary>
    Default Public ReadOnly Property optType(ByVal Index As Integer) As System.Windows.Forms.RadioButton
        Get
            optType = CType(Me.Controls("optType_" & CStr(Index)), System.Windows.Forms.RadioButton)
        End Get
    End Property
    Private Sub cmdXTickLen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdXTickLen.Click
        ' Flips the sign of the tick length. Val reads the leading number, so "3" becomes "-3" and
        ' "-2" becomes "2". Option Strict Off lets the Double go straight into Text. Focus returns
        ' to the box for further editing.
        txtXTickLen.Text = -Val(txtXTickLen.Text)
        txtXTickLen.Focus()
    End Sub
    Private Sub cmdXSubTickLen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdXSubTickLen.Click
        txtXSubTickLen.Text = -Val(txtXSubTickLen.Text)
        txtXSubTickLen.Focus()
    End Sub
    Private Sub cmdYTickLen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYTickLen.Click
        txtYTickLen.Text = -Val(txtYTickLen.Text)
        txtYTickLen.Focus()
    End Sub
    Private Sub cmdYSubTickLen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYSubTickLen.Click
        txtYSubTickLen.Text = -Val(txtYSubTickLen.Text)
        txtYSubTickLen.Focus()
    End Sub
    Private Sub cmdXTickLen_EnabledChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdXTickLen.EnabledChanged
        If cmdXTickLen.Enabled Then
            ' ImageList index 0 is the enabled image and 1 the disabled image; this is kept in
            ' step with ControlEnabled.
            cmdXTickLen.ImageIndex = 0
        Else
            cmdXTickLen.ImageIndex = 1
        End If
    End Sub
    Private Sub cmdYSubTickLen_EnabledChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYSubTickLen.EnabledChanged
        If cmdYSubTickLen.Enabled Then
            cmdYSubTickLen.ImageIndex = 0
        Else
            cmdYSubTickLen.ImageIndex = 1
        End If
    End Sub
    Private Sub cmdXSubTickLen_EnabledChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdXSubTickLen.EnabledChanged
        If cmdXSubTickLen.Enabled Then
            cmdXSubTickLen.ImageIndex = 0
        Else
            cmdXSubTickLen.ImageIndex = 1
        End If
    End Sub
    Private Sub cmdYTickLen_EnabledChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYTickLen.EnabledChanged
        If cmdYTickLen.Enabled Then
            cmdYTickLen.ImageIndex = 0
        Else
            cmdYTickLen.ImageIndex = 1
        End If
    End Sub
    ''' <summary>
    ''' Formats a spun log-axis value. Zero becomes "1", so a box holding 0 can still be multiplied
    ''' up from then on, because 0 times 10 stays 0. A leading "." gets a "0" in front, for example
    ''' ".5" becomes "0.5". Any error during formatting falls back to plain CStr.
    ''' </summary>
    Private Function LogStr(ByVal v As Double) As String
        On Error Resume Next
        If v = 0 Then
            LogStr = "1"
        Else
            LogStr = CStr(v)
            If Strings.Left(LogStr, 1) = "." Then
                LogStr = "0" & LogStr
            End If
        End If
        If Err.Number Then
            LogStr = CStr(v)
        End If
    End Function
    Private Sub txtXMin_SpinDown(ByRef bHandled As Boolean) Handles txtXMin.SpinDown
        ' One spin step divides by 10, for example 100 becomes "10". Setting bHandled to True
        ' tells the spin control that the text has already been updated.
        txtXMin.Text = LogStr(0.1 * Eval(txtXMin.Text).Real)
        bHandled = True
    End Sub
    Private Sub txtXMin_SpinUp(ByRef bHandled As Boolean) Handles txtXMin.SpinUp
        ' One spin step multiplies by 10, for example 0.1 becomes "1".
        txtXMin.Text = LogStr(10 * Eval(txtXMin.Text).Real)
        bHandled = True
    End Sub
    Private Sub txtXMax_SpinDown(ByRef bHandled As Boolean) Handles txtXMax.SpinDown
        txtXMax.Text = LogStr(0.1 * Eval(txtXMax.Text).Real)
        bHandled = True
    End Sub
    Private Sub txtXMax_SpinUp(ByRef bHandled As Boolean) Handles txtXMax.SpinUp
        txtXMax.Text = LogStr(10 * Eval(txtXMax.Text).Real)
        bHandled = True
    End Sub
    Private Sub txtYMin_SpinDown(ByRef bHandled As Boolean) Handles txtYMin.SpinDown
        txtYMin.Text = LogStr(0.1 * Eval(txtYMin.Text).Real)
        bHandled = True
    End Sub
    Private Sub txtYMin_SpinUp(ByRef bHandled As Boolean) Handles txtYMin.SpinUp
        txtYMin.Text = LogStr(10 * Eval(txtYMin.Text).Real)
        bHandled = True
    End Sub
    Private Sub txtYMax_SpinDown(ByRef bHandled As Boolean) Handles txtYMax.SpinDown
        txtYMax.Text = LogStr(0.1 * Eval(txtYMax.Text).Real)
        bHandled = True
    End Sub
    Private Sub txtYMax_SpinUp(ByRef bHandled As Boolean) Handles txtYMax.SpinUp
        txtYMax.Text = LogStr(10 * Eval(txtYMax.Text).Real)
        bHandled = True
    End Sub
    Private Sub txtXMin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub
    ''' <summary>
    ''' The checks run in order; the first failure focuses the field, shows a message and returns
    ''' without setting DialogResult, so the dialog stays open. The equal-limits check is skipped
    ''' when that axis group is disabled.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If Eval(txtXMin.Text).Real = Eval(txtXMax.Text).Real AndAlso txtXMin.Enabled Then
            txtXMin.Focus()
            GMsgBox("X軸の最小値と最大値が同じです。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        If Eval(txtYMin.Text).Real = Eval(txtYMax.Text).Real AndAlso txtYMin.Enabled Then
            txtYMin.Focus()
            GMsgBox("Y軸の最小値と最大値が同じです。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' Both substrings are tested because "(10E)" does not contain "(E)". These exponent
        ' formats require a log scale on that axis.
        If ((InStr(cmbXStrFormat.Text, "(E)") > 0) Or (InStr(cmbXStrFormat.Text, "(10E)") > 0)) _
             AndAlso (chkXLog.Checked = False) Then
            cmbXStrFormat.Focus()
            GMsgBox("文字列の書式(E)と(10E)は対数目盛でないと使えません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        If ((InStr(cmbYStrFormat.Text, "(E)") > 0) Or (InStr(cmbYStrFormat.Text, "(10E)") > 0)) _
             AndAlso (chkYLog.Checked = False) Then
            cmbYStrFormat.Focus()
            GMsgBox("文字列の書式(E)と(10E)は対数目盛でないと使えません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        ' GetData later converts this text with CSng, so it must be numeric before OK is allowed.
        If Not IsNumeric(txtAxisWidth.Text) Then
            txtAxisWidth.Focus()
            GMsgBox("軸の線幅には数値を指定してください。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If
        ' Each Check function returns True to cancel OK.
        If CheckLog() Then Exit Sub
        If CheckTick() Then Exit Sub
        If CheckTick2() Then Exit Sub

        ' A 3D axis with no depth entered gets the default "10|10", which GetData later reads as
        ' two ratios of 10.
        If chk3DAxis.Checked AndAlso Len(cmd3DAxis.Tag) = 0 Then
            cmd3DAxis.Tag = "10|10"
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
    ''' <summary>
    ''' Returns True if a log axis has a limit of 0 or less. Each later failing test overwrites
    ''' Code, so the last failure is focused: for example, X min -1 and Y max 0 give Code 4 and
    ''' focus txtYMax. An Eval error jumps to L0 and shows the same log message, and focuses a field
    ''' only if Code was already set.
    ''' </summary>
    Private Function CheckLog() As Boolean
        Dim Code As Integer
        On Error GoTo L0
        If chkXLog.Checked Then
            If Eval(txtXMin.Text).Real <= 0 Then Code = 1
            If Eval(txtXMax.Text).Real <= 0 Then Code = 2
        End If
        If chkYLog.Checked Then
            If Eval(txtYMin.Text).Real <= 0 Then Code = 3
            If Eval(txtYMax.Text).Real <= 0 Then Code = 4
        End If
        If Code = 0 Then Exit Function
L0:
        GMsgBox("対数目盛りでは最小値や最大値に0以下の数値を指定できません。", MsgBoxStyle.Information, "", Nothing, 0)

        Select Case Code
            Case 1
                txtXMin.Focus()
            Case 2
                txtXMax.Focus()
            Case 3
                txtYMin.Focus()
            Case 4
                txtYMax.Focus()
        End Select
        CheckLog = True
    End Function
    ''' <summary>
    ''' Only the first non-positive interval, in the order X tick, X subtick, Y tick, Y subtick, is
    ''' reported and focused.
    ''' </summary>
    Private Function CheckTick() As Boolean
        Dim Code As Integer
        On Error GoTo L0
        ' And does not short-circuit, so Eval also runs on a disabled field's text, and an error
        ' there still blocks OK. An error jumps to L0, shows its description and returns True.
        If ((txtXTick.Enabled) And (Eval(txtXTick.Text).Real <= 0)) Then
            Code = 1
        ElseIf ((txtXSubTick.Enabled) And (Eval(txtXSubTick.Text).Real <= 0)) Then
            Code = 2
        ElseIf ((txtYTick.Enabled) And (Eval(txtYTick.Text).Real <= 0)) Then
            Code = 3
        ElseIf ((txtYSubTick.Enabled) And (Eval(txtYSubTick.Text).Real <= 0)) Then
            Code = 4
        Else
            Exit Function
        End If
        ' On this normal path execution falls into L0 with Err.Number 0, so only this message is
        ' shown.
        GMsgBox("目盛り間隔に0以下の数値は指定できません。" & "<BR 2>軸の最大値が最小値よりも小さい場合でも、目盛り間隔は正の値で指定してください。", MsgBoxStyle.Information, "", Nothing, 0)
L0:
        If Err.Number <> 0 Then GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)

        Select Case Code
            Case 1
                txtXTick.Focus()
            Case 2
                txtXSubTick.Focus()
            Case 3
                txtYTick.Focus()
            Case 4
                txtYSubTick.Focus()
        End Select
        CheckTick = True
    End Function
    ''' <summary>
    ''' Warns when a tick interval would give more than 100 ticks. For example, X from 0 to 1000
    ''' with tick 5 gives 1000 / 5 = 200, so Code becomes 1. AndAlso skips the division for disabled
    ''' fields. CheckTick has already rejected intervals of 0 or less on enabled fields.
    ''' </summary>
    Public Function CheckTick2() As Boolean
        Dim Code As Integer
        On Error GoTo L0
        Dim f As Double = Math.Abs(Eval(txtXMax.Text).Real - Eval(txtXMin.Text).Real)
        If txtXTick.Enabled AndAlso f / Eval(txtXTick.Text).Real > 100 Then Code = 1
        If Code = 0 AndAlso txtXSubTick.Enabled AndAlso f / Eval(txtXSubTick.Text).Real > 100 Then Code = 2
        If Code = 0 Then
            ' f is recomputed for Y only when no X check failed, so the Y-subtick test below,
            ' which also requires Code 0, always divides the Y range.
            f = Math.Abs(Eval(txtYMax.Text).Real - Eval(txtYMin.Text).Real)
            If txtYTick.Enabled AndAlso f / Eval(txtYTick.Text).Real > 100 Then Code = 3
        End If
        If Code = 0 AndAlso txtYSubTick.Enabled AndAlso f / Eval(txtYSubTick.Text).Real > 100 Then Code = 4
        If Code = 0 Then Exit Function
L0:
        If Err.Number = 0 Then
            Dim axis As String
            If Code = 1 Or Code = 2 Then axis = "X" Else axis = "Y"
            ' The warning defaults to No. Yes returns False so OK continues; No focuses the
            ' offending field and returns True.
            If GMsgBox("現在の設定では" & axis & "軸の目盛りが100個を越えます。" _
                & "<BR>続行しますか。<BR 2>なお、パフォーマンスの観点から、[はい]を選択したときでも目盛り文字列は表示しません。", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "", Nothing, 0) = MsgBoxResult.Yes Then
                Exit Function
            End If
        Else
            ' An Eval error shows its own description and cancels OK; Code may still be 0, in
            ' which case no field is focused.
            GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End If

        Select Case Code
            Case 1
                txtXTick.Focus()
            Case 2
                txtXSubTick.Focus()
            Case 3
                txtYTick.Focus()
            Case 4
                txtYSubTick.Focus()
        End Select
        CheckTick2 = True
    End Function
    Private Sub cmbXStrFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbXStrFormat.SelectedIndexChanged
        ' The last item is the "detailed" entry, not a format. Its selection is cleared at once
        ' and the input box is left to cmbTimer_Tick rather than opened inside this handler.
        ' Setting the index to -1 raises this event again, but -1 never equals Count - 1, so it
        ' does not loop.
        If cmbXStrFormat.SelectedIndex = cmbXStrFormat.Items.Count - 1 Then
            cmbXStrFormat.SelectedIndex = -1
            nIndexCombo = 1
            cmbTimer.Enabled = True
        End If
    End Sub
    Private Sub cmbYStrFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbYStrFormat.SelectedIndexChanged
        If cmbYStrFormat.SelectedIndex = cmbYStrFormat.Items.Count - 1 Then
            cmbYStrFormat.SelectedIndex = -1
            nIndexCombo = 2
            cmbTimer.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Swaps every X setting with its Y counterpart, including the log and tick-label boxes,
    ''' without closing the dialog. The check-box assignments raise their CheckedChanged handlers,
    ''' which rerun ControlEnabled. Any exception inside the swap is caught and ignored.
    ''' </summary>
    Private Sub PopupMenuOption_7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PopupMenuOption_7.Click
        Try
            Dim s As String
            '========= X座標とY座標の交換 ================
            '--- X軸の最小値等を入れ替え ---
            s = txtXMin.Text
            txtXMin.Text = txtYMin.Text
            txtYMin.Text = s
            s = txtXMax.Text
            txtXMax.Text = txtYMax.Text
            txtYMax.Text = s

            s = txtXTickOrg.Text
            txtXTickOrg.Text = txtYTickOrg.Text
            txtYTickOrg.Text = s

            s = txtXTick.Text
            txtXTick.Text = txtYTick.Text
            txtYTick.Text = s

            s = txtXTickLen.Text
            txtXTickLen.Text = txtYTickLen.Text
            txtYTickLen.Text = s

            s = txtXSubTick.Text
            txtXSubTick.Text = txtYSubTick.Text
            txtYSubTick.Text = s

            s = txtXSubTickLen.Text
            txtXSubTickLen.Text = txtYSubTickLen.Text
            txtYSubTickLen.Text = s

            s = txtXTickSpace.Text
            txtXTickSpace.Text = txtYTickSpace.Text
            txtYTickSpace.Text = s

            s = cmbXStrFormat.Text
            cmbXStrFormat.Text = cmbYStrFormat.Text
            cmbYStrFormat.Text = s

            Dim b As Boolean
            b = chkXLog.Checked
            chkXLog.Checked = chkYLog.Checked
            chkYLog.Checked = b

            b = chkXTickStr.Checked
            chkXTickStr.Checked = chkYTickStr.Checked
            chkYTickStr.Checked = b

            '--- 座標軸のタイプの入れ替え ---
            If optType(4).Checked Then
                optType(6).Checked = True
            ElseIf optType(5).Checked Then
                optType(7).Checked = True
            ElseIf optType(6).Checked Then
                optType(4).Checked = True
            ElseIf optType(7).Checked Then
                optType(5).Checked = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmbTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTimer.Tick
        ' Disabling the timer first makes the input box open only once per request.
        cmbTimer.Enabled = False
        frmInput.SetHtmlHelp("toolaxis#format")
        ' The prompt is markup for GInputBox: it defines a pi macro and lists each format code
        ' with its meaning, one per line.
        Dim value As String = _
"<DEF pai <CUR+20><POS+20><pi><POS-20><CUR+30>>" & _
"0.0<LTEXT 10>小数1桁まで表示<BR>" & _
"0.00<LTEXT 10>小数2桁まで表示<BR>" & _
"0.0(0)<LTEXT 10>小数1桁まで表示. ただし、0は0と表示<BR>" & _
"0.00(0)<LTEXT 10>小数2桁まで表示. ただし、0は0と表示<BR>" & _
"n<lt>pi<gt><LTEXT 10>値が<pai>のn倍のとき、Symbolでn<pai>と表示<BR>" & _
"n<lt>u.pi<gt><LTEXT 10>値が<pai>のn倍のとき、Unicodeでn<pai>と表示<BR>" & _
"(10E)<LTEXT 10>値が10のn乗のとき、10<sup>n</sup>と表示<BR>" & _
"(E)<LTEXT 10>値が10のn乗のとき、nと表示<BR>" & _
"(10^)<LTEXT 10>値がnのとき10のn乗を表示<BR>" & _
"#<lt>pi<gt><LTEXT 10>値の末尾にSymbolで<pai>を追加して表示<BR>" & _
"#<lt>u.pi<gt><LTEXT 10>値の末尾にUnicodeで<pai>を追加して表示<BR>" & _
"<lt>*10<gt><LTEXT 10>値を10倍して表示<BR>" & _
"<lt>/60<gt><LTEXT 10>値を1/60にして表示<BR>" & _
"<lt>+20<gt><LTEXT 10>値に20を加えて表示<BR>" & _
"<lt>/10-5<gt><LTEXT 10>値を1/10にしてから5を引いて表示<BR>" & _
"<lt>*(-1)+5<gt><LTEXT 10>値を5から引いて表示<BR>" & _
"<lt>#,0<gt><LTEXT 10>3桁区切りのカンマを表示"
        Dim s As String = ""
        value = GInputBox(Nothing, value, "目盛り文字列の書式", "", "", s, False)
        ' An empty answer becomes "なし", which GetData stores as no format.
        If Len(value) = 0 Then value = "なし"
        Select Case nIndexCombo
            Case 1
                ' Writes into whichever combo made the request and selects the text. nIndexCombo
                ' is then reset so a stray tick does nothing.
                cmbXStrFormat.Text = value
                cmbXStrFormat.SelectAll()
            Case 2
                cmbYStrFormat.Text = value
                cmbYStrFormat.SelectAll()
        End Select
        nIndexCombo = 0
    End Sub
    ''' <summary>入力されたデータをMfMakeに反映させる</summary>
    ''' <param name="gg">MfMakeオブジェクト</param>
    Friend Sub GetData(ByRef gg As MfMake)
        ' The ratios stay 0 unless the 3D setting changed; in that case they become the 3D depths
        ' and are appended as the last field of each axis data string.
        Dim nRatio1 As Single
        Dim nRatio2 As Single
        With gg
            '------------------- X-Y軸データ -----------------------------------
            Dim nAxis As Integer = AxisType()
            ' The &H100 flag and ratios are emitted only when chk3DAxis or cmd3DAxis marked the
            ' tag "CHANGED". The tag is cleared here, so a later GetData without further edits
            ' leaves the 3D state alone.
            If chk3DAxis.Tag = "CHANGED" Then
                chk3DAxis.Tag = vbNullString
                nAxis = nAxis Or &H100
                If chk3DAxis.Checked Then
                    nRatio1 = 10
                    nRatio2 = 10
                    ' The tag has the form "x|y" or "x|y|1". The two GetParam calls read the
                    ' depths, and any remaining value that Val sees as non-zero sets &H200. For
                    ' example, type 3 with "15|20|1" gives &H303 with ratios 15 and 20.
                    Dim s As String = cmd3DAxis.Tag
                    nRatio1 = CSng(Eval(GetParam(s)).Real)
                    nRatio2 = CSng(Eval(GetParam(s)).Real)
                    If Val(s) <> 0 Then nAxis = nAxis Or &H200
                ElseIf chk2ndYAxis.Checked Then
                    nAxis = nAxis Or &H80
                End If
            ElseIf chk2ndYAxis.Checked Then
                nAxis = nAxis Or &H80
            End If
            .GAStyle = nAxis

            .LimX1Str = txtXMin.Text
            .LimX2Str = txtXMax.Text
            .LogX = chkXLog.Checked
            Dim strStr As String = cmbXStrFormat.Text
            ' "なし" is the "none" entry, so it is stored as an empty format. SetData then selects
            ' index 0 for an empty field.
            If strStr = "なし" Then strStr = ""
            ' Nine '|' fields in this order: origin, tick, tick length, subtick, subtick length,
            ' tick-label state (the CheckState number), label spacing, format, 3D ratio. SetData
            ' reads the first eight in the same order.
            .GAXData = txtXTickOrg.Text _
                & "|" & txtXTick.Text _
                & "|" & txtXTickLen.Text _
                & "|" & txtXSubTick.Text _
                & "|" & txtXSubTickLen.Text _
                & "|" & CStr(chkXTickStr.CheckState) _
                & "|" & txtXTickSpace.Text _
                & "|" & strStr & "|" & CStr(nRatio1)

            .LimY1Str = txtYMin.Text
            .LimY2Str = txtYMax.Text
            .LogY = chkYLog.Checked
            strStr = cmbYStrFormat.Text
            If strStr = "なし" Then strStr = ""
            .GAYData = txtYTickOrg.Text _
                & "|" & txtYTick.Text _
                & "|" & txtYTickLen.Text _
                & "|" & txtYSubTick.Text _
                & "|" & txtYSubTickLen.Text _
                & "|" & CStr(chkYTickStr.CheckState) _
                & "|" & txtYTickSpace.Text _
                & "|" & strStr & "|" & CStr(nRatio2)

            .GAGridWidth = txtTickWidth.Text
            ' Safe to convert here only because cmdOK_Click has already checked that the text is
            ' numeric.
            .LineWidth = CSng(txtAxisWidth.Text)
            If chkGridColor.Checked Then
                ' An empty string means no custom grid colour; SetData uses the length to restore
                ' the check box.
                .GAGridColor = CStr(colGridColor.Color)
            Else
                .GAGridColor = ""
            End If
        End With
    End Sub
    ''' <summary>
    ''' Loads gg into the controls. Each Checked assignment that changes a value raises its handler,
    ''' so ControlEnabled reruns during loading, and a change to chk3DAxis marks its tag "CHANGED".
    ''' </summary>
    Friend Sub SetData(ByVal gg As MfMake)
        Dim c As MfMake
        Dim strXData As String
        Dim strYData As String
        With gg
            txtXMin.Text = .LimX1Str
            txtXMax.Text = .LimX2Str
            chkXLog.Checked = .LogX
            txtYMin.Text = .LimY1Str
            txtYMax.Text = .LimY2Str
            chkYLog.Checked = .LogY
            '-----------------------------------------------
            txtAxisWidth.SelectedIndex = -1
            txtAxisWidth.Text = CStr(.LineWidth)
            txtTickWidth.SelectedIndex = -1
            txtTickWidth.Text = .GAGridWidth
            If Len(.GAGridColor) > 0 Then
                chkGridColor.Checked = True
                colGridColor.Color = CInt2(.GAGridColor)
            Else
                chkGridColor.Checked = False
            End If
            ' The low 7 bits choose the type button, and &H80 means second Y axis. For example,
            ' &H303 selects type 3 with no second Y axis.
            optType(.GAStyle And &H7F).Checked = True
            chk2ndYAxis.Checked = ((.GAStyle And &H80) = &H80)
            '-----------------------------------------------
            chk3DAxis.Checked = False
            For Each c In .Children
                If c.ObjectName = "%%3DAXIS%%" Then
                    With c.Children.First
                        ' The depths come from the first child's first two points, with Y negated.
                        ' For example, DataX 0 to 15 and DataY 0 to -20 give "15|20", plus "|1"
                        ' when &H200 is set, matching what GetData parses.
                        Dim nRatio1 As Single = (.DataX(1) - .DataX(0))
                        Dim nRatio2 As Single = -(.DataY(1) - .DataY(0))
                        Dim s As String = Math.Round(nRatio1, 3) & "|" & Math.Round(nRatio2, 3)
                        If (gg.GAStyle And &H200) = &H200 Then s &= "|1"
                        cmd3DAxis.Tag = s
                        chk3DAxis.Checked = True
                        chk2ndYAxis.Checked = False
                    End With
                    Exit For
                End If
            Next
            '-----------------------------------------------
            strXData = .GAXData
            strYData = .GAYData
            '-----------------------------------------------
        End With
        Dim strValue As String
        ' Fields are read with GetParam in the order GetData joins them. A missing tick-label
        ' field unchecks the box, a missing spacing defaults to "10", and a missing format selects
        ' index 0.
        txtXTickOrg.Text = GetParam(strXData)
        txtXTick.Text = GetParam(strXData)
        txtXTickLen.Text = GetParam(strXData)
        txtXSubTick.Text = GetParam(strXData)
        txtXSubTickLen.Text = GetParam(strXData)
        strValue = GetParam(strXData)
        If Len(strValue) > 0 Then
            chkXTickStr.Checked = Not (Eval(strValue).Real = 0)
        Else
            chkXTickStr.Checked = False
        End If
        strValue = GetParam(strXData)
        If Len(strValue) > 0 Then
            txtXTickSpace.Text = strValue
        Else
            txtXTickSpace.Text = "10"
        End If
        strValue = GetParam(strXData)
        If Len(strValue) > 0 Then
            ' The index is cleared first so a custom format string that is not in the list can be
            ' shown as text.
            cmbXStrFormat.SelectedIndex = -1
            cmbXStrFormat.Text = strValue
        Else
            cmbXStrFormat.SelectedIndex = 0
        End If

        txtYTickOrg.Text = GetParam(strYData)
        txtYTick.Text = GetParam(strYData)
        txtYTickLen.Text = GetParam(strYData)
        txtYSubTick.Text = GetParam(strYData)
        txtYSubTickLen.Text = GetParam(strYData)
        strValue = GetParam(strYData)
        If Len(strValue) > 0 Then
            chkYTickStr.Checked = (Eval(strValue).Real <> 0)
        Else
            chkYTickStr.Checked = False
        End If
        strValue = GetParam(strYData)
        If Len(strValue) > 0 Then
            txtYTickSpace.Text = strValue
        Else
            txtYTickSpace.Text = "10"
        End If
        strValue = GetParam(strYData)
        If Len(strValue) > 0 Then
            cmbYStrFormat.SelectedIndex = -1
            cmbYStrFormat.Text = strValue
        Else
            cmbYStrFormat.SelectedIndex = 0
        End If
    End Sub

    Private Sub chk2ndYAxis_CheckedChanged(sender As Object, e As EventArgs) Handles chk2ndYAxis.CheckedChanged
        ' The second Y axis and the 3D axis exclude each other.
        If chk2ndYAxis.Checked Then
            chk3DAxis.Checked = False
        End If
    End Sub
    Private Sub chk3DAxis_CheckedChanged(sender As Object, e As EventArgs) Handles chk3DAxis.CheckedChanged
        If chk3DAxis.Checked Then
            chk2ndYAxis.Checked = False
        End If
        ' Any change, including unchecking, marks the tag so that the next GetData rewrites the 3D
        ' flags and ratios.
        chk3DAxis.Tag = "CHANGED"
        ControlEnabled()
    End Sub
    ''' <summary>立体表示の縦横幅を入力する</summary>
    Private Sub cmd3DAxis_Click(sender As Object, e As EventArgs) Handles cmd3DAxis.Click
        ' The stored "x|y|1" tag is shown to the user with commas. "10,10" is passed to GInputBox
        ' as the default.
        Dim s As String = Replace(Trim(cmd3DAxis.Tag), "|", ",")
        frmInput.SetHtmlHelp("toolaxis#axis3d")
        Dim v As String = "立体表示の横方向の奥行きと縦方向の奥行き（ピクセル）をカンマで区切って入力してください。<BR>3つ目の引数として「1」を指定すると、背面の座標軸のみを表示します。"
        v = Narrow(GInputBox(Nothing, v, "", s, "10,10", "", False))
        ' An empty result leaves the tag unchanged.
        If Len(v) = 0 Then Exit Sub
        ' Spaces are removed and commas become pipes, so "15, 20" is stored as "15|20". The tag is
        ' marked changed only when this differs from the old value.
        v = Replace(Replace(v, " ", ""), ",", "|")
        If v <> Replace(s, ",", "|") Then
            cmd3DAxis.Tag = v
            chk3DAxis.Tag = "CHANGED"
        End If
    End Sub

    ''' <summary>
    ''' Edits the font of the active MfMake, or of the main template when none is active. The new
    ''' font is written straight to that object when the font dialog is accepted, independently of
    ''' this dialog's OK or Cancel.
    ''' </summary>
    Private Sub cmdFont_Click(sender As Object, e As EventArgs) Handles cmdFont.Click
        With FontDialog1
            Dim mf As MfMake
            If MfActive IsNot Nothing Then
                mf = MfActive
            Else
                mf = frmMain.MfTemplate
            End If
            ' FontStyle flags are combined from the four boolean properties to seed the dialog,
            ' and the same four are read back afterwards.
            Dim f2 As FontStyle
            If mf.FontBold Then f2 = f2 Or FontStyle.Bold
            If mf.FontItalic Then f2 = f2 Or FontStyle.Italic
            If mf.FontStrikethru Then f2 = f2 Or FontStyle.Strikeout
            If mf.FontUnderline Then f2 = f2 Or FontStyle.Underline
            .Font = New System.Drawing.Font(mf.FontName, mf.FontSize, f2)
            If .ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                mf.FontName = .Font.Name
                mf.FontSize = .Font.Size
                mf.FontBold = .Font.Bold
                mf.FontItalic = .Font.Italic
                mf.FontStrikethru = .Font.Strikeout
                mf.FontUnderline = .Font.Underline
            End If
        End With
    End Sub
End Class
