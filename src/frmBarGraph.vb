' Runs the bar-graph settings dialog, where the user picks a bar style, an error option, an axis
' range and marks, and either types a mean and error directly or enters raw values from which
' CalcValues derives them. Raw values typed or pasted into txtData are recomputed on each change
' and written into txtValue and txtSD. EnableButtons keeps the controls consistent with the Linked
' flag and the use-data and paste checkboxes. cmdOK validates the inputs and sets Me.Tag to "OK"
' or "PASTE" before closing with DialogResult.OK. The caller can preload the dialog through
' SetData and Zukei and read it back through GetDialogData and GetData.
Option Strict On

#Region "グラフ設定ダイアログ"

Public Class frmBarGraph
    ''' <summary>
    ''' Holds the four error-option radio buttons by index so that SetData, GetData and
    ''' EnableButtons can address them in loops; the constructor fills it.
    ''' </summary>
    Public optSD(3) As System.Windows.Forms.RadioButton
    Public Centered As Boolean
    ''' <summary>
    ''' Converted with ColorTranslator.ToOle in GetDialogData to give the mark text color of the
    ''' built object.
    ''' </summary>
    Public KeepTextColor As System.Drawing.Color
    Public SizeX As Single
    Public SizeY As Single
    Public Linked As Boolean          'テーブルにリンクされている場合は True


    '===========================================================================
    '   フォームの処理
    '===========================================================================

    Private Sub optType_0_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optType_0.Paint
        ' When the circle option is on it wins over the negative option for this button's picture;
        ' this picture never combines the two.
        If chkCircle.Checked = True Then
            DrawButtonImage(e, My.Resources.BARC1, System.Drawing.Color.White, optType_0)
        ElseIf chkNegative.Checked = True Then
            DrawButtonImage(e, My.Resources.BAR_NONE_NEG, System.Drawing.Color.White, optType_0)
        Else
            DrawButtonImage(e, My.Resources.BAR_NONE, System.Drawing.Color.White, optType_0)
        End If
    End Sub

    Private Sub optType_1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optType_1.Paint
        ' Unlike the other two type buttons, this one has a separate picture for each of the four
        ' combinations of negative and circle.
        If chkNegative.Checked = True Then
            If chkCircle.Checked = True Then
                DrawButtonImage(e, My.Resources.BARC5, System.Drawing.Color.White, optType_1)
            Else
                DrawButtonImage(e, My.Resources.BAR_SD_NEG, System.Drawing.Color.White, optType_1)
            End If
        Else
            If chkCircle.Checked = True Then
                DrawButtonImage(e, My.Resources.BARC2, System.Drawing.Color.White, optType_1)
            Else
                DrawButtonImage(e, My.Resources.BAR_SD, System.Drawing.Color.White, optType_1)
            End If
        End If
    End Sub

    Private Sub optType_2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optType_2.Paint
        If chkCircle.Checked = True Then
            DrawButtonImage(e, My.Resources.BARC3, System.Drawing.Color.White, optType_2)
        ElseIf chkNegative.Checked = True Then
            DrawButtonImage(e, My.Resources.BAR_SD2_NEG, System.Drawing.Color.White, optType_2)
        Else
            DrawButtonImage(e, My.Resources.BAR_SD2, System.Drawing.Color.White, optType_2)
        End If
    End Sub

    ''' <summary>
    ''' Maps the checked type button to 0, 1 or 2; if neither of buttons 1 and 2 is checked the
    ''' result is 0, and GetDialogData uses it as the low bits of BGStyle.
    ''' </summary>
    Public Function BarType() As Integer
        If optType_1.Checked Then
            BarType = 1
        ElseIf optType_2.Checked Then
            BarType = 2
        Else
            BarType = 0
        End If
    End Function

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim sv, t As String

        ' Both axis texts go through Eval and only their Real parts are compared; for example "10"
        ' and "5*2" are rejected as equal.
        If (Eval(txtMin.Text).Real = Eval(txtMax.Text).Real) Then
            GMsgBox("軸の最小値と最大値に同じ数値は指定できません。", MsgBoxStyle.Information)
            txtMax.Focus()
            Exit Sub
        End If

        If (txtData.Enabled = True) Then
            ' データがテキストボックスに入力されている場合、計算が成功するか確認
            sv = RTrimCrLf(txtData.Text)
            If (Len(sv) = 0) Then
                GMsgBox("データを元にグラフの値を計算する場合は、データの入力が必要です。", MsgBoxStyle.Information)
                txtData.Focus()
                Exit Sub
            Else
                VarClear()
                ' Undefined names must raise an error while the raw data is checked; the default
                ' mode is restored on both the failing and the passing path, so a later Eval is
                ' not left in the strict mode.
                SetAllowUndefined(AllowUndefinedMode.AUD_RaiseError)
                ' CalcValues returns True only when one of the data lines fails to evaluate; in
                ' that case the dialog stays open with focus on the data.
                If (CalcValues()) Then
                    SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
                    txtData.Focus()
                    Exit Sub
                End If
                SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
            End If
        End If

        If txtValue.Enabled Then
            t = Trim$(txtValue.Text)
            If (Len(t) = 0) Then
                GMsgBox("グラフの値が必要です。", MsgBoxStyle.Information)
                txtValue.Focus()
                Exit Sub
            End If
            ' The value is evaluated only to detect an error, and its result is discarded; an
            ' empty error box is allowed and skips its check.
            Eval(t)
            If (EvalError() <> 0) Then Exit Sub

            t = Trim$(txtSD.Text)
            If (Len(t) > 0) Then
                Eval(t)
                If (EvalError() <> 0) Then Exit Sub
            End If
        End If

        If (chkPasteData.Checked = True) Then
            ' With an empty clipboard the dialog neither closes nor shows a message here.
            If (IsClipboardEmpty()) Then Exit Sub
            ' The caller tells a paste request from a plain OK by this tag, because both close
            ' with DialogResult.OK.
            Me.Tag = "PASTE"
        Else
            Me.Tag = "OK"
        End If
        ' The axis entries are added to their history lists only after every check has passed.
        txtMin.AddList()
        txtMax.AddList()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdMark_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMark_1.Click
        ' Each mark button writes a fixed markup string into txtMark, and button 0 clears it.
        txtMark.Text = "<Times>*"
    End Sub

    Private Sub cmdMark_1_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles cmdMark_1.Paint
        DrawButtonImage(eventArgs, My.Resources.BAR_ASTERISK, System.Drawing.Color.White, cmdMark_1)
    End Sub

    Private Sub cmdMark_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMark_2.Click
        txtMark.Text = "<Times><0x86>"
    End Sub

    Private Sub cmdMark_2_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles cmdMark_2.Paint
        DrawButtonImage(eventArgs, My.Resources.BAR_DAGGER, System.Drawing.Color.White, cmdMark_2)
    End Sub

    Private Sub cmdMark_3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMark_3.Click
        txtMark.Text = "<Times><0x87>"
    End Sub

    Private Sub cmdMark_3_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles cmdMark_3.Paint
        DrawButtonImage(eventArgs, My.Resources.BAR_DBLDAGGER, System.Drawing.Color.White, cmdMark_3)
    End Sub

    Private Sub cmdMark_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMark_0.Click
        txtMark.Text = ""
    End Sub

    Public Sub New()
        Dim i As Integer

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' 図形の選択コンボボックスに項目を追加
        With imcMarker
            ' Fills the marker combo with the items "1" to "16"; its zero-based index is one less
            ' than the number that frmMarker uses in the Zukei property.
            For i = 1 To 16
                .Items.Add(CStr(i))
            Next
        End With

        ' The designer controls are copied into the array so that index-based code matches the
        ' order optSD_0 to optSD_3.
        optSD(0) = optSD_0
        optSD(1) = optSD_1
        optSD(2) = optSD_2
        optSD(3) = optSD_3

        ' Type 1 is the initial selection, so BarType returns 1 unless the caller changes it.
        optType_1.Checked = True
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "toolbargraph")
    End Sub

    Private Sub chkPasteData_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPasteData.CheckedChanged
        EnableButtons()
    End Sub

    Private Sub frmBarGraph_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.DoubleClick
        frmMain.AlphaHide()
    End Sub

    Private Sub frmBarGraph_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If (eventArgs.KeyCode = System.Windows.Forms.Keys.F1) Then
            ShowHelp(0, "toolbargraph")
            eventArgs.Handled = True
        ElseIf ((eventArgs.KeyCode = System.Windows.Forms.Keys.F5) AndAlso eventArgs.Shift) Then
            frmMain.AlphaHide()
        End If
    End Sub

    Private Sub chkNegative_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkNegative.Click
        ' Repaints the form so that the type buttons redraw their pictures for the new negative
        ' setting.
        Refresh()
    End Sub

    Private bPrevent As Boolean
    Private Sub txtValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtValue.TextChanged
        ' Set while this handler rewrites txtValue.Text, so that the TextChanged event raised by
        ' that write returns at once instead of splitting again.
        Static bBusy As Boolean
        Dim sv As String
        Dim i As Integer

        If bBusy Then Exit Sub
        sv = txtValue.Text
        ' A pasted row such as "12.5<Tab>0.8" is split so that txtValue gets "12.5" and txtSD gets
        ' "0.8"; anything after a second tab is dropped.
        i = InStr(sv, vbTab)
        If (i > 0) Then
            bBusy = True
            txtValue.Text = Strings.Left(sv, i - 1)
            bBusy = False
            sv = Mid$(sv, i + 1)
            i = InStr(sv, vbTab)
            If (i = 0) Then
                txtSD.Text = sv
            Else
                txtSD.Text = Strings.Left(sv, i - 1)
            End If
        Else
            ' Without a tab, a line break splits the value the same way; the text is cut two
            ' characters past the break to skip both CR and LF, so "3<CR><LF>1" gives a value of 3
            ' and an error of 1.
            i = InStr(sv, vbCrLf)
            If (i > 0) Then
                bBusy = True
                txtValue.Text = Strings.Left(sv, i - 1)
                bBusy = False
                sv = Mid$(sv, i + 2)
                i = InStr(sv, vbCrLf)
                If (i = 0) Then
                    txtSD.Text = sv
                Else
                    txtSD.Text = Strings.Left(sv, i - 1)
                End If
            End If
        End If
    End Sub

    Private Sub imcMarker_DrawItem(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.DrawItemEventArgs) Handles imcMarker.DrawItem
        DrawButtonImageForZukei(eventArgs, CType(eventSender, System.Windows.Forms.ComboBox), 1)
    End Sub

    Private Sub frmBarGraph_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Selects the second marker item when nothing is selected yet, which is the same fallback
        ' the Zukei setter uses.
        If (imcMarker.SelectedIndex < 0) Then imcMarker.SelectedIndex = 1
    End Sub

    Private Sub frmBarGraph_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        EnableButtons()
    End Sub

    Public Property Zukei() As String
        Get
            ' The combo index is zero-based and frmMarker counts from 1, so index 0 is asked for
            ' as 1.
            Return frmMarker.IndexToFundType(imcMarker.SelectedIndex + 1)
        End Get
        Set(ByVal value As String)
            Dim i As Integer

            If (Len(value) > 0) Then
                ' An empty or unknown name, where the index would come out negative, falls through
                ' and selects index 1.
                i = frmMarker.FundTypeToIndex(value) - 1
                If (i >= 0) Then
                    imcMarker.SelectedIndex = i
                    Exit Property
                End If
            End If
            imcMarker.SelectedIndex = 1
        End Set
    End Property

    Private Sub chkCircle_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCircle.CheckedChanged
        ' The circle and 3D options exclude each other, because each handler unchecks the other
        ' box; the marker combo is usable only while circle is on.
        If (chkCircle.Checked = True) And (chk3D.Checked = True) Then chk3D.Checked = False
        imcMarker.Enabled = chkCircle.Checked
        Me.Refresh()
    End Sub

    Private Sub chk3D_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chk3D.CheckedChanged
        If (chk3D.Checked = True) And (chkCircle.Checked = True) Then chkCircle.Checked = False
    End Sub

    Private Sub cmd3D_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd3D.Click
        Set3DBarSetting(cmd3D)
    End Sub
    Private bs3D As String
    Public Sub Set3DBarSetting(ByVal c As Button)
        Dim s As String, vnd As String
        Dim t() As String
        Dim v() As String
        Dim i As Integer
        ' The button's Tag holds four values separated by "|"; an empty Tag, or one without
        ' exactly four fields, is reset to "10|10|90|90" before it is shown.
        s = Trim$(CStr(c.Tag))
        If (Len(s) = 0) Then
            s = "10|10|90|90"
            c.Tag = s
        Else
            t = Split(s, "|")
            If (UBound(t) <> 3) Then
                s = "10|10|90|90"
                c.Tag = s
            End If
        End If
        s = Replace(s, "|", ",")
        frmInput.SetHtmlHelp("bargraph3d")
        vnd = Narrow(GInputBox(Nothing, "横方向の奥行き（ピクセル）, 縦方向の奥行き（ピクセル）, 天面の明るさ（％）, 側面の明るさ（％）をカンマで区切って入力してください。", _
            "立体表示の設定", s, "", bs3D, True))
        ' An empty answer, for example from cancelling, leaves the Tag unchanged.
        If (Len(vnd) = 0) Then Exit Sub
        v = Split(vnd, ",")
        ' More than four entries are ignored, while fewer replace only the leading fields: with
        ' "10|10|90|90" stored, the input "20,30" gives "20|30|90|90".
        If (UBound(v) > 3) Then Exit Sub
        t = Split(s, ",")
        For i = 0 To UBound(v)
            t(i) = v(i)
        Next i
        c.Tag = Join(t, "|")
    End Sub

    Private Sub txtData_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtData.TextChanged
        Static bBusy As Boolean
        Dim v As Boolean

        ' Guards against the TextChanged event that is raised when this handler rewrites the text
        ' itself.
        If (bBusy = True) Then Exit Sub
        Dim s As String = txtData.Text
        If (InStr(s, vbTab) > 0) Then
            bBusy = True
            ' Tabs become line breaks, so that values pasted from one spreadsheet row are read as
            ' one value per line by CalcValues.
            txtData.Text = Replace(s, vbTab, vbCrLf)
            System.Windows.Forms.Application.DoEvents()
            bBusy = False
        End If
        s = txtData.Text
        ' Copy and display need some non-blank data, so text made only of spaces disables them.
        v = (Len(Trim$(s)) > 0)
        cmdCopy.Enabled = v
        cmdDisplay.Enabled = v
        ' Exceptions from recalculating while the user is still typing are ignored; cmdOK checks
        ' the data again before closing.
        Try
            CalcValues()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MenuCopy_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCopy_0.Click
        DoCopy(0)
    End Sub

    Private Sub MenuCopy_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCopy_1.Click
        DoCopy(1)
    End Sub

    Private Sub MenuCopy_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCopy_2.Click
        DoCopy(2)
    End Sub

    Private Sub MenuCopy_3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCopy_3.Click
        DoCopy(3)
    End Sub

    Private Sub MenuCopy_4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuCopy_4.Click
        DoCopy(4)
    End Sub

    Private bFeedback As Boolean      ' フィードバック表示を行ったらTrue
    Private bYesNo As Boolean         ' コピー後に閉じるならTrue
    Private Sub DoCopy(ByVal Index As Integer)
        Try
            ' On a failure the focus goes back to the data and no confirmation is shown.
            DoCopyCommon(txtData.Text, Index, 0)
        Catch eX As Exception
            txtData.Focus()
            Exit Sub
        End Try

        ' The question is asked until frmMsgBox.Checked reports True after an answer; from then
        ' on, later copies reuse the stored bYesNo without asking.
        If (bFeedback = False) Then
            frmMsgBox.SetFeedback()
            bYesNo = (GMsgBox("コピーしました。棒グラフの設定ダイアログを閉じますか。", MsgBoxStyle.YesNo) = _
                MsgBoxResult.Yes)
            bFeedback = frmMsgBox.Checked()
        End If
        If (bYesNo = True) Then Me.Hide()
    End Sub

    Private Sub DoDisplay(ByVal Index As Integer)
        Try
            ' The text window is opened only if DoDisplayCommon returns without an exception.
            DoDisplayCommon(txtData.Text, Index, 0)
            frmInfoText.ShowDialog(Me)
        Catch eX As Exception
            txtData.Focus()
            Exit Sub
        End Try
    End Sub

    Private Sub MenuDisp_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDisp_1.Click
        DoDisplay(1)
    End Sub

    Private Sub MenuDisp_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDisp_2.Click
        DoDisplay(2)
    End Sub

    Private Sub MenuDisp_3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDisp_3.Click
        DoDisplay(3)
    End Sub

    Private Sub MenuDisp_4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuDisp_4.Click
        DoDisplay(4)
    End Sub

    Private Sub cmdPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPaste.Click
        ' Selecting all before pasting makes the clipboard text replace the whole data box instead
        ' of being inserted at the caret.
        txtData.SelectAll()
        txtData.Paste()
    End Sub

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        ApiTextSelectAll(txtData.Handle.ToInt32())
        ApiTextDelete(txtData.Handle.ToInt32())
        txtData.Focus()
    End Sub

    Private Sub chkUseData_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseData.CheckedChanged
        EnableButtons()
        CalcValues()
    End Sub

    ''' <summary>
    ''' Returns True only when a data line fails to evaluate; otherwise it returns False, including
    ''' when the use-data box is off or the data is empty, and in that case it leaves txtValue and
    ''' txtSD alone.
    ''' </summary>
    Private Function CalcValues() As Boolean
        Dim s() As String
        Dim i As Integer
        Dim j As Integer, k As Integer
        Dim v() As Double
        Dim Sum As Double, Sum2 As Double
        If (chkUseData.Checked = True) AndAlso (Len(txtData.Text) <> 0) Then
            s = Split(txtData.Text, vbCrLf)
            k = UBound(s)
            ReDim v(k)
            j = 0
            For i = 0 To k
                ' Blank lines are skipped and are not counted, so j ends as the number of values;
                ' the array is sized for every line and only its first j entries are filled.
                If (Len(Trim$(s(i))) > 0) Then
                    v(j) = Eval(s(i)).Real
                    If EvalError() <> 0 Then Return True
                    j = j + 1
                End If
            Next i
            lblNum.Text = "n = " & CStr(j)
            If (j <> 0) Then
                ' A single value becomes the mean with an error of "0", which avoids the division
                ' by j-1 = 0 below.
                If (j = 1) Then
                    bPrevent = True
                    txtValue.Text = CStr(CSng(v(0)))
                    txtSD.Text = "0"
                    bPrevent = False
                Else
                    For i = 0 To j - 1
                        Sum += v(i)
                    Next i
                    ' For example, with the values 2, 4 and 6 the mean is 4 and Sum2 is 4+0+4 = 8.
                    Sum = Sum / j
                    For i = 0 To j - 1
                        Sum2 += (v(i) - Sum) * (v(i) - Sum)
                    Next i
                    bPrevent = True
                    txtValue.Text = CStr(CSng(Sum))
                    If (optSD_0.Checked) Then
                        ' Option 0 divides by n-1: sqrt(8/2) = 2 for the example values.
                        txtSD.Text = CStr(CSng(Math.Sqrt(Sum2 / (j - 1))))
                    ElseIf (optSD_1.Checked) Then
                        ' Option 1 divides by n: sqrt(8/3) ≈ 1.633.
                        txtSD.Text = CStr(CSng(Math.Sqrt(Sum2 / j)))
                    ElseIf (optSD_2.Checked) Then
                        ' Option 2 divides the option 0 result by sqrt(n): 2/sqrt(3) ≈ 1.155.
                        txtSD.Text = CStr(CSng(Math.Sqrt(Sum2 / (j - 1)) / Math.Sqrt(CDbl(j))))
                    Else
                        ' Option 3 multiplies the option 2 result by the value that Eval returns
                        ' for inv_t(0.025, n-1), built as text with n-1 as the second argument.
                        txtSD.Text = CStr(CSng(Math.Sqrt(Sum2 / (j - 1)) / Math.Sqrt(CDbl(j)) * _
                            Eval("inv_t(0.025," & CStr(j - 1) & ")").Real))
                    End If
                    bPrevent = False
                End If
            End If
        End If
    End Function

    Private Sub optSD_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optSD_0.CheckedChanged, _
                optSD_1.CheckedChanged, optSD_2.CheckedChanged, optSD_3.CheckedChanged
        ' Every one of the four buttons triggers a recalculation, so txtSD follows the chosen
        ' error option at once.
        CalcValues()
    End Sub

    Private Sub txtData_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtData.GotFocus
        ' While the data box has focus the form has no AcceptButton, so Enter is not taken by
        ' cmdOK; LostFocus restores it.
        AcceptButton = Nothing
    End Sub

    Private Sub cmdDisplay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDisplay.Click
        ' Opens the pop-up menu from the top center of the button.
        MenuDisplay.Show(CType(cmdDisplay, Control), New System.Drawing.Point(cmdDisplay.Width \ 2, 0))
    End Sub

    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        MenuCopy.Show(CType(cmdCopy, Control), New System.Drawing.Point(cmdCopy.Width \ 2, 0))
    End Sub

    Private Sub txtData_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtData.LostFocus
        AcceptButton = cmdOK
    End Sub

    '---------------------------------------------------------------------------
    ' 機能      : テキストボックスの内容を見てボタンの有効・無効を切り替える
    '---------------------------------------------------------------------------
    Private bBusy2 As Boolean
    Private Sub EnableButtons()
        Dim v As Boolean
        Dim w As Boolean
        Dim hasText As Boolean

        ' Stops nested runs, since the changes it makes to text and check states can raise
        ' handlers that call it again.
        If bBusy2 = True Then Exit Sub
        bBusy2 = True

        ' テーブルにリンクしている場合
        If Linked Then
            txtValue.Enabled = False
            txtSD.Enabled = False
            txtData.Enabled = False
            ' A linked dialog takes its values from the table, so every data-entry control is
            ' locked; copy and display stay usable whenever there is text to pass on.
            txtData.BackColor = TextBackColor(False)
            cmdClear.Enabled = False
            cmdPaste.Enabled = False
            cmdCopy.Enabled = (txtData.Text.Length > 0)
            cmdDisplay.Enabled = cmdCopy.Enabled
            chkUseData.Enabled = False
            txtGraphDistance.Enabled = False
            lblDistance1.ForeColor = LabelForeColor(False)
            lblDistance2.ForeColor = LabelForeColor(False)
            cmdRemoveLink.Visible = True
            txtMark.Enabled = False
            lblNum.Visible = False
        Else
            ' テキストデータの有効・無効
            chkUseData.Enabled = True
            v = chkUseData.Checked
            w = chkPasteData.Checked
            ' In paste mode the data and typed values come from the clipboard at OK time, so the
            ' data box is cleared and locked, and only the tooltip tells whether the clipboard is
            ' read as raw data or as mean and error.
            If (w) Then
                If (v) Then
                    ToolTip1.SetToolTip(chkPasteData, "クリップボードの内容を元データとしてグラフを作ります。")
                Else
                    ToolTip1.SetToolTip(chkPasteData, "クリップボードの内容を平均値と誤差としてグラフを作ります。")
                End If
                txtValue.Enabled = False
                txtSD.Enabled = False
                txtData.Text = ""
                txtData.Enabled = False
                txtData.BackColor = TextBackColor(False)
                lblNum.Visible = False
                cmdClear.Enabled = False
                cmdPaste.Enabled = False
                cmdCopy.Enabled = False
                cmdDisplay.Enabled = False
            Else
                txtData.BackColor = TextBackColor(v)
                ' Turning off use-data discards any raw data, and the typed mean and error boxes
                ' become editable instead.
                If (Not v) Then txtData.Text = ""
                txtData.Enabled = v
                hasText = (txtData.TextLength > 0)
                lblNum.Visible = v
                txtValue.Enabled = Not v
                txtSD.Enabled = Not v
                cmdClear.Enabled = v
                cmdPaste.Enabled = v
                cmdCopy.Enabled = v And hasText
                cmdDisplay.Enabled = v And hasText
            End If
            ' テキストマークの有効・無効、グラフの間隔の有効・無効
            txtMark.Enabled = Not w
            txtGraphDistance.Enabled = w
            lblDistance1.ForeColor = LabelForeColor(w)
            lblDistance2.ForeColor = LabelForeColor(w)
            ' The error-bar width is needed only for types 1 and 2.
            txtSDWidth.Enabled = (optType(1).Checked Or optType(2).Checked)
            cmdRemoveLink.Visible = False
        End If

        ' 基本統計量関連
        v = chkUseData.Checked
        optSD(0).Enabled = v
        optSD(1).Enabled = v
        optSD(2).Enabled = v
        optSD(3).Enabled = v

        bBusy2 = False
    End Sub

    '---------------------------------------------------------------------------
    ' 機能      : ダイアログにデータを設定する
    ' 返り値    : なし
    '---------------------------------------------------------------------------
    Public Sub SetData(ByVal t As String)
        Dim s() As String
        Dim i As Integer, v As String = Nothing
        ' The expected format is "flag,option,value1,value2,..."; text without a comma clears the
        ' data and leaves the error option as it is.
        If (InStr(t, ",") = 0) Then
            txtData.Text = ""
            chkUseData.Checked = False
        Else
            s = Split(t, ",")
            ' A flag of 0 clears the data but still selects the error option; for example "0,1"
            ' leaves the box empty and checks option 1.
            If (Val(s(0)) = 0) Then
                txtData.Text = ""
                chkUseData.Checked = False
            Else
                ' Fields from index 2 onward are joined with line breaks, so "1,2,3,4" puts "3"
                ' and "4" on separate lines, turns use-data on and checks option 2.
                For i = 2 To UBound(s)
                    If i = 2 Then
                        v = s(i)
                    Else
                        v = v & vbCrLf & s(i)
                    End If
                Next i
                txtData.Text = v
                chkUseData.Checked = True
            End If
            ' The second field is used directly as the index into optSD.
            optSD(CInt2(Val(s(1)))).Checked = True
        End If
    End Sub

    '---------------------------------------------------------------------------
    ' 機能      : ダイアログのデータを得る
    '---------------------------------------------------------------------------
    Public Function GetData() As String
        Dim r As String
        Dim s As String
        Dim i As Integer
        If (chkUseData.Checked) Then
            ' Builds the same format that SetData reads: the use-data flag, then the index of the
            ' checked error option.
            s = "1,"
        Else
            s = "0,"
        End If
        For i = 0 To UBound(optSD)
            If (optSD(i).Checked) Then s = s & CStr(i)
        Next i

        r = Trim$(txtData.Text)
        If (Len(r) > 0) Then
            r = Replace(r, vbCrLf, ",")
            ' Trailing commas left by blank last lines are cut off one at a time; for example the
            ' data "3<CR><LF>4<CR><LF>" with option 2 and use-data on gives "1,2,3,4".
            Do While (Strings.Right(r, 1) = ",")
                r = Trim$(Strings.Left(r, Len(r) - 1))
            Loop
            If (Len(r) > 0) Then
                GetData = s & "," & r
            Else
                ' If the data becomes empty after trimming, the whole result is empty, not just
                ' the flag and option.
                GetData = ""
            End If
        Else
            GetData = s
        End If
    End Function

    ''' <summary>
    ''' Gives indexed access to the three type buttons; indexes other than 0 to 2 return Nothing.
    ''' </summary>
    Default Public ReadOnly Property optType(ByVal Index As Integer) As RadioButton
        Get
            Select Case Index
                Case 0
                    optType = optType_0
                Case 1
                    optType = optType_1
                Case 2
                    optType = optType_2
                Case Else
                    optType = Nothing
            End Select
        End Get
    End Property

    ' コントロール配列の処理
    Private Sub optType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optType_0.CheckedChanged, optType_1.CheckedChanged, optType_2.CheckedChanged
        HandleCheckButton(eventSender)
        ' The type choice decides whether the error-bar width box is enabled, so the button states
        ' are refreshed after each change.
        EnableButtons()
    End Sub

    Private Sub cmdFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFont.Click
        GMsgBox("有意差マークのフォントの種類、色、サイズは、オブジェクトを作成した後、メイン画面下のツールバーから設定してください。", MsgBoxStyle.Information)
    End Sub

    Friend Sub GetDialogData(ByRef bg As MfMake)
        With bg
            .BGMin = txtMin.Text
            .BGMax = txtMax.Text
            .BGStdWidth = txtSDWidth.Text
            .BGMarkPos = txtMarkPos.Text
            .TextColor = System.Drawing.ColorTranslator.ToOle(Me.KeepTextColor)
            .ExchangeXY = chkSwap.Checked                  ' 棒グラフを横向きにする
            ' BGStyle carries the bar type in its low value and ORs in 128 for negative, 256 for
            ' circle and 512 for 3D; for example, type 1 with negative and 3D gives 1+128+512 =
            ' 641.
            .AutoRange = True

            .BGStyle = BarType()
            If (chkNegative.Checked) Then .BGStyle = (.BGStyle Or 128)
            If (chkCircle.Checked) Then
                .BGStyle = (.BGStyle Or 256)
                ' The marker name is passed only when circle is on; otherwise it is cleared.
                .BGZukei = Me.Zukei
            Else
                .BGZukei = ""
            End If
            If chk3D.Checked Then
                .BGStyle = (.BGStyle Or 512)
                .CommentStr = Trim$(CStr(cmd3D.Tag))
                ' The 3D settings travel in CommentStr as the "|"-separated Tag string; an empty
                ' Tag falls back to "25|25|90|90", which differs from the "10|10|90|90" that
                ' Set3DBarSetting shows.
                If Len(.CommentStr) = 0 Then .CommentStr = "25|25|90|90"
            Else
                .CommentStr = ""
            End If
        End With
    End Sub

    '=========================================================================
    '   リンク解除ボタンを押した時の処理
    Private Sub cmdRemoveLink_Click(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles cmdRemoveLink.Click
        Dim ret As MsgBoxResult

        ret = GMsgBox("テーブルとのリンクを解除して、グラフの値を独立して編集できるようにします。", MsgBoxStyle.OkCancel)
        If (ret = MsgBoxResult.Ok) Then
            ' Clearing Linked and rerunning EnableButtons unlocks the value and data controls,
            ' following the unlinked branch.
            Linked = False
            EnableButtons()
            txtData.Focus()
        End If
    End Sub
End Class
#End Region
