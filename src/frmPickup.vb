''' <summary>
''' Collects the criteria for picking drawing objects: nine check boxes keyed by object-type string,
''' plus filters on line color, text color, line width and line style. Each filter has a mode combo
''' where index 0 means "don't apply", 1 "only this" and 2 "all but this". Check enables and ticks
''' the box for a type, and ClearCheckMark resets all nine, so it belongs before a fresh round of
''' Check calls. IsChecked later maps a type string to the same box, so both tables must stay in
''' step. Holding Shift, or arming Button1, makes a box click leave only that box ticked, and cmdOK
''' stays enabled only while at least one box is ticked.
''' </summary>
Public Class frmPickup

    Public Centered As Boolean
    ''' <summary>
    ''' These hold the last nonzero color mode seen when OK was pressed, and a color dialog closing
    ''' restores it. A value of 0 means nothing has been recorded yet, so the fallback becomes 1.
    ''' </summary>
    Private iLastLineIndex As Integer, iLastTextIndex As Integer
    Private bInChkObjectsClick As Boolean

    ''' <summary>
    ''' Finds the box by the control name "chkObjects_" plus the index inside GroupBox1. Indexes 0
    ''' to 8 exist, and a lookup for any other index returns Nothing.
    ''' </summary>
    Public ReadOnly Property chkObjects(nIndex As Integer) As CheckBox
        Get
            Return GroupBox1.Controls("chkObjects_" & nIndex)
        End Get
    End Property

    Public Sub ClearCheckMark()

        Dim i As Integer

        ' All nine boxes end up unchecked and disabled, and only Check enables them again.
        For i = 0 To 8
            chkObjects(i).Checked = False
            chkObjects(i).Enabled = False
        Next i

    End Sub

    Public Sub Check(s As String, bHasCaption As Boolean)
        ' Maps a type string to a box index. "fund" uses box 2 when it has a caption and box 3
        ' without one. "func1" and "func2" share box 4, and the seven names on the longer line
        ' share box 7. "gline" and "gcurve" are matched first, so only other strings beginning
        ' with "g" reach box 8. Any remaining string changes nothing.
        Select Case s
            Case "line"
                EnableCheck(0)
            Case "curve"
                EnableCheck(1)
            Case "fund"
                If bHasCaption Then
                    EnableCheck(2)
                Else
                    EnableCheck(3)
                End If
            Case "func1", "func2"
                EnableCheck(4)
            Case "gline"
                EnableCheck(5)
            Case "gcurve"
                EnableCheck(6)
            Case "bargraph", "bunpu", "draw", "axis", "parenthesis", "threed", "implicit"
                EnableCheck(7)
            Case Else
                If Strings.Left(s, 1) = "g" Then EnableCheck(8)
        End Select
    End Sub
    Private Sub EnableCheck(nIndex As Integer)
        chkObjects(nIndex).Enabled = True
        chkObjects(nIndex).Checked = True
    End Sub
    ''' <summary>
    ''' Mirrors the table in Check. A string that maps to no box returns False, so its objects are
    ''' never counted as chosen.
    ''' </summary>
    Public Function IsChecked(s As String, bCaption As Boolean) As Boolean
        Select Case s
            Case "line"
                IsChecked = chkObjects(0).Checked
            Case "curve"
                IsChecked = chkObjects(1).Checked
            Case "fund"
                If bCaption Then
                    IsChecked = chkObjects(2).Checked
                Else
                    IsChecked = chkObjects(3).Checked
                End If
            Case "func1", "func2"
                IsChecked = chkObjects(4).Checked
            Case "gline"
                IsChecked = chkObjects(5).Checked
            Case "gcurve"
                IsChecked = chkObjects(6).Checked
            Case "bargraph", "bunpu", "draw", "axis", "parenthesis", "threed", "implicit"
                IsChecked = chkObjects(7).Checked
            Case Else
                If Strings.Left(s, 1) = "g" Then
                    IsChecked = chkObjects(8).Checked
                Else
                    IsChecked = False
                End If
        End Select
    End Function
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        With cmbLineColor
            ' The item order gives the mode positions (0 don't apply, 1 only this, 2 all but
            ' this), and the handlers below set these positions by number.
            .Items.Add("適用しない")
            .Items.Add("この色だけを選択")
            .Items.Add("この色以外を選択")
            .SelectedIndex = 0
        End With

        With cmbTextColor
            .Items.Add("適用しない")
            .Items.Add("この色だけを選択")
            .Items.Add("この色以外を選択")
            .SelectedIndex = 0
        End With

        With cmbLineWidth
            .Items.Add("適用しない")
            .Items.Add("この幅だけを選択")
            .Items.Add("この幅以外を選択")
            .SelectedIndex = 0
        End With

        With cmbLineStyle
            .Items.Add("適用しない")
            .Items.Add("このスタイルだけを選択")
            .Items.Add("このスタイル以外を選択")
            .SelectedIndex = 0
        End With

        ' Index 1 makes width "1" the default choice.
        With txtLineWidth
            .Items.Add("0.5")
            .Items.Add("1")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            .SelectedIndex = 1
        End With

        ' No item is preselected, so the text starts empty and cmdOK's non-blank test skips
        ' AddList until a key is typed or picked.
        With cmbKey
            .Items.Add("%GDO")
            .Items.Add("%GDN")
            .Items.Add("%OLY")
            .Items.Add("%OLW")
        End With

        With imcStyle
            ' The order of these items must match the cases in imcStyle_DrawItem, where index 0 is
            ' solid and index 10 is plus.
            .Items.Add(LineStyleConstants.Solid)
            .Items.Add(LineStyleConstants.Dash)
            .Items.Add(LineStyleConstants.Dot)
            .Items.Add(LineStyleConstants.DashDot)
            .Items.Add(LineStyleConstants.DashDotDot)
            .Items.Add(LineStyleConstants.Circle)
            .Items.Add(LineStyleConstants.Box)
            .Items.Add(LineStyleConstants.Triangle)
            .Items.Add(LineStyleConstants.Rhombus)
            .Items.Add(LineStyleConstants.Cross)
            .Items.Add(LineStyleConstants.Plus)
            .SelectedIndex = 0
        End With
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "unselect", "")
    End Sub

    Private Sub frmPickup_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "unselect", "")
            e.Handled = True
        End If

    End Sub

    Private Sub colLineColor_DIalogClosed() Handles colLineColor.DialogClosed
        ' Picking a color while the mode is still "don't apply" switches the mode on. For example,
        ' if OK was last pressed with index 2, a later color pick from index 0 goes back to 2.
        ' Before any OK press, it goes to 1.
        If cmbLineColor.SelectedIndex = 0 Then
            If iLastLineIndex = 0 Then iLastLineIndex = 1
            cmbLineColor.SelectedIndex = iLastLineIndex
        End If
    End Sub
    Private Sub colTextColor_DIalogClosed() Handles colTextColor.DialogClosed
        If cmbTextColor.SelectedIndex = 0 Then
            If iLastTextIndex = 0 Then iLastTextIndex = 1
            cmbTextColor.SelectedIndex = iLastTextIndex
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Only nonzero modes are remembered, so "don't apply" never overwrites a choice the color
        ' dialogs can fall back to.
        If cmbLineColor.SelectedIndex > 0 Then iLastLineIndex = cmbLineColor.SelectedIndex
        If cmbTextColor.SelectedIndex > 0 Then iLastTextIndex = cmbTextColor.SelectedIndex

        ' The key text must be non-blank after trimming, and the combo must be enabled with its
        ' menu-key box ticked.
        If cmbKey.Enabled And chkMenuKey.Checked AndAlso Len(Trim(UCase(cmbKey.Text))) > 0 Then
            cmbKey.AddList()
        End If

    End Sub

    Private Sub chkObjects_Click(sender As Object, e As EventArgs) Handles chkObjects_1.Click, chkObjects_0.Click, chkObjects_8.Click, chkObjects_7.Click, chkObjects_6.Click, chkObjects_5.Click, chkObjects_4.Click, chkObjects_3.Click, chkObjects_2.Click
        On Error Resume Next

        Dim i As Integer

        ' bInChkObjectsClick blocks re-entry while the loop below rewrites the Checked state of all nine boxes.
        If bInChkObjectsClick Then Exit Sub

        ' Exclusive mode is on when Shift is held or Button1 is highlighted, meaning its back
        ' color is not the system Control color. For example, with boxes 0 and 3 ticked, a
        ' Shift-click on box 5 leaves only box 5 ticked. The highlight is cleared here, so it
        ' applies to just one click.
        If ShiftKeyDown() Or Button1.BackColor <> System.Drawing.SystemColors.Control Then
            bInChkObjectsClick = True
            For i = 0 To 8
                chkObjects(i).Checked = chkObjects(i) Is sender
            Next
            cmdOK.Enabled = True
            bInChkObjectsClick = False
            Button1.BackColor = System.Drawing.SystemColors.Control
            Button1.UseVisualStyleBackColor = True
        Else
            ' Outside exclusive mode, OK is enabled only if at least one box is ticked.
            For i = 0 To 8
                If chkObjects(i).Checked Then
                    cmdOK.Enabled = True
                    Exit Sub
                End If
            Next
            cmdOK.Enabled = False
        End If

    End Sub

    Private Sub txtLineWidth_DropDownClosed(sender As Object, e As EventArgs) Handles txtLineWidth.DropDownClosed
        ' Picking a width always sets the mode to "only this width", even when it was "all but
        ' this".
        cmbLineWidth.SelectedIndex = 1
    End Sub

    Private Sub frmPickup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        For Each c As Control In GroupBox1.Controls
            If TypeOf c Is CheckBox Then
                ToolTip1.SetToolTip(c, "Shift+クリックで1種類のみ選択可")
            End If
        Next c

    End Sub

    ''' <summary>
    ''' Toggles a yellow highlight that arms exclusive mode for the next box click.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Button1.BackColor <> System.Drawing.SystemColors.Control Then
            Button1.BackColor = System.Drawing.SystemColors.Control
            Button1.UseVisualStyleBackColor = True
        Else
            Button1.BackColor = Color.Yellow
        End If
    End Sub

    Private Sub frmPickup_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Each activation of the form disarms any leftover highlight.
        Button1.BackColor = System.Drawing.SystemColors.Control
        Button1.UseVisualStyleBackColor = True
    End Sub

    Private Sub optSelect_CheckedChanged(sender As Object, e As EventArgs) Handles optSelect.CheckedChanged, optDelete.CheckedChanged, optLeave.CheckedChanged, optCopy.CheckedChanged
        ' A single handler serves all four option buttons. The menu-key settings are usable only
        ' under optSelect, and cmbKey also needs chkMenuKey to be ticked.
        chkMenuKey.Enabled = optSelect.Checked
        cmbKey.Enabled = optSelect.Checked And chkMenuKey.Checked
    End Sub

    Private Sub chkMenuKey_CheckedChanged(sender As Object, e As EventArgs) Handles chkMenuKey.CheckedChanged
        cmbKey.Enabled = chkMenuKey.Checked
    End Sub

    Private Sub imcStyle_DrawItem(sender As Object, e As DrawItemEventArgs) Handles imcStyle.DrawItem
        ' The style list is owner-drawn, and each index draws the image that matches the item
        ' added in New. An index outside 0 to 10, such as -1, draws nothing.
        Select Case e.Index
            Case 0
                DrawButtonImage(e, My.Resources.LS_SOLID, Color.White)
            Case 1
                DrawButtonImage(e, My.Resources.LS_DASH, Color.White)
            Case 2
                DrawButtonImage(e, My.Resources.LS_DOT, Color.White)
            Case 3
                DrawButtonImage(e, My.Resources.LS_DASHDOT, Color.White)
            Case 4
                DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, Color.White)
            Case 5
                DrawButtonImage(e, My.Resources.LS_CIRCLE, Color.White)
            Case 6
                DrawButtonImage(e, My.Resources.LS_BOX, Color.White)
            Case 7
                DrawButtonImage(e, My.Resources.LS_TRIANGLE, Color.White)
            Case 8
                DrawButtonImage(e, My.Resources.LS_RHOMBUS, Color.White)
            Case 9
                DrawButtonImage(e, My.Resources.LS_CROSS, Color.White)
            Case 10
                DrawButtonImage(e, My.Resources.LS_PLUS, Color.White)
        End Select
    End Sub

    Private Sub imcStyle_DropDownClosed(sender As Object, e As EventArgs) Handles imcStyle.DropDownClosed
        ' As with width, picking a style switches the mode to "only this style".
        cmbLineStyle.SelectedIndex = 1
    End Sub
End Class
