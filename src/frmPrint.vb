''' <summary>
''' This is a print-options dialog. Each time it is activated it refills the printer list from the
''' installed printers and reselects the remembered printer, or else the system default. Choosing a
''' printer reloads the copy limit, orientation availability and paper sizes from that printer's
''' driver. Option buttons and combo boxes enable or disable their dependent fields. OK stores the
''' chosen printer name in Tag and returns DialogResult.OK. The bNoUpdate flag skips one Activated
''' refresh after a child dialog returns focus to this form.
''' </summary>
Public Class frmPrint
    Public Centered As Boolean
    Public FirstTime As Boolean
    Public FrameStyle As Integer
    Public FrameWidth As Single
    Public FramePitch As Single
    Public FrameColor As Integer
    ''' <summary>
    ''' Give indexed access to the designer's option buttons; they are filled in New.
    ''' </summary>
    Public optWidth(1) As System.Windows.Forms.RadioButton
    Public optHeight(1) As System.Windows.Forms.RadioButton
    Public optPages(4) As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Set before a modal box is shown, so that the Activated event raised when focus returns does
    ''' not rebuild the printer list. The Activated handler clears it.
    ''' </summary>
    Private bNoUpdate As Boolean
    ''' <summary>
    ''' Becomes True after the first list fill while the form is open, and is reset on FormClosed.
    ''' </summary>
    Private bListed As Boolean
    Private Sub chkBackground_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBackground.CheckedChanged
        frmMain.bEditFlag = True
    End Sub

    Private Sub chkEqMargin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEqMargin.CheckedChanged
        ' With equal margins checked, only the left margin field stays editable.
        Dim b As Boolean = Not chkEqMargin.Checked
        txtTopMargin.Enabled = b
        txtRightMargin.Enabled = b
        txtBottomMargin.Enabled = b
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' OKボタンのクリック
        If chkPrintFine.Checked = True Then
            ' Setting this prevents closing the message box from refreshing the list. If the user
            ' picks Cancel, the dialog stays open and DialogResult is not set.
            bNoUpdate = True
            If GMsgBox("「ピクチャーを高精度で印刷する」がオンになっています。<BR>この設定ではピクチャーの印刷精度が最も高くなりますが、印刷先によっては正しく印刷できないときがあります。", Microsoft.VisualBasic.MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
        End If

        ' プリンタ名を記憶
        Me.Tag = ""
        If Combo1.Items.Count > 0 Then
            ' Tag ends up as the selected printer name, or an empty string when nothing is
            ' selected.
            If Combo1.SelectedIndex >= 0 Then Me.Tag = Combo1.Items.Item(Combo1.SelectedIndex)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Combo1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Combo1.SelectedIndexChanged
        ' プリンタドライバの能力を検出（異なるドライバの場合のみ）
        Static sLastPrinter As String
        ' A failing driver query skips only that statement, and the remaining settings are still
        ' applied.
        On Error Resume Next
        ' The Static value survives across calls. When the same name is reselected, for example
        ' after Activated rebuilds the list, the copies and paper choices are not reset.
        If sLastPrinter = Combo1.Text Then Exit Sub
        sLastPrinter = Combo1.Text
        Dim p As New System.Drawing.Printing.PrinterSettings
        p.PrinterName = Combo1.Text
        ' If the driver reports 1 copy or fewer, copies is forced to 1 and locked.
        If p.MaximumCopies <= 1 Then
            txtCopies.Text = "1"
            txtCopies.Enabled = False
        Else
            txtCopies.Maximum = p.MaximumCopies
            txtCopies.Enabled = True
        End If
        ' A LandscapeAngle of 0 means the driver has no landscape mode, so orientation is forced
        ' to index 0 (portrait).
        If p.LandscapeAngle = 0 Then
            cmbOrientation.SelectedIndex = 0
            cmbOrientation.Enabled = False
        Else
            cmbOrientation.Enabled = True
        End If
        cmbPaperSize.Items.Clear()
        Dim ps As System.Drawing.Printing.PaperSize
        For Each ps In p.PaperSizes
            cmbPaperSize.Items.Add(ps.PaperName)
        Next
        ' Preselects the driver's default paper by matching its name.
        cmbPaperSize.SelectedItem = p.DefaultPageSettings.PaperSize.PaperName
    End Sub

    Private Sub frmPrint_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' プリンタ名を検出・再設定（OS上ので設定が有効）
        Dim s As String
        Dim s2 As String
        Dim p As System.Drawing.Printing.PrinterSettings
        If bNoUpdate = True Then
            bNoUpdate = False
            Exit Sub
        End If
        Try
            s2 = Me.Tag
            ' While the dialog stays open, the printer chosen in the list is kept; each showing
            ' starts from the one saved at the last OK.
            If bListed And Combo1.SelectedIndex >= 0 Then s2 = Combo1.Items.Item(Combo1.SelectedIndex)
            ' Clearing the list resets SelectedIndex to -1, so it stays -1 unless a name below
            ' equals s2.
            bListed = True
            ' コンボボックスへ
            Combo1.Items.Clear()
            For Each s In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                Combo1.Items.Add(s)
                If Len(s2) > 0 Then
                    If s = s2 Then Combo1.SelectedIndex = Combo1.Items.Count - 1
                End If
            Next s
            ' デフォルトプリンタに合わせる
            p = New System.Drawing.Printing.PrinterSettings
            If Combo1.Items.Count > 0 Then
                If Combo1.SelectedIndex < 0 Then
                    ' Probes each listed name until one reports itself as the default printer. If
                    ' none does, the first printer is selected.
                    For i = 0 To Combo1.Items.Count - 1
                        p.PrinterName = Combo1.Items(i)
                        If p.IsDefaultPrinter = True Then
                            Combo1.SelectedIndex = i
                            Exit For
                        End If
                    Next
                    If Combo1.SelectedIndex < 0 Then Combo1.SelectedIndex = 0 ' 見つからない
                End If
            End If
        Catch ex As Exception
            ' Excel5.0印刷などの場合（プリンタが複数あるとき）にエラー
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        optWidth(0) = optWidth_0
        optWidth(1) = optWidth_1
        optHeight(0) = optHeight_0
        optHeight(1) = optHeight_1
        optPages(0) = optPages_0
        optPages(1) = optPages_1
        optPages(2) = optPages_2
        optPages(3) = optPages_3
        optPages(4) = optPages_4

        With cmbOrientation
            ' Index 0 is portrait and index 1 is landscape. Combo1_SelectedIndexChanged relies on
            ' index 0 being portrait.
            .Items.Add("縦") : .Items.Add("横") : .SelectedIndex = 0
        End With
        With cmbDivision
            ' The order matters: cmbDivision_SelectedIndexChanged treats index 0 as no division
            ' and index 4 as the 2×1 split.
            .Items.Add("1 (分割なし)")
            .Items.Add("2×2 (4分割)")
            .Items.Add("3×3 (9分割)")
            .Items.Add("4×4 (16分割)")
            .Items.Add("2×1 (縦2分割)")
            .Items.Add("4×2 (縦4横2分割)")
            .SelectedIndex = 0
        End With
        With cmbHAlign
            .Items.Add("左詰め") : .Items.Add("中央") : .Items.Add("右詰め") : .SelectedIndex = 1
        End With
        With cmbVAlign
            .Items.Add("上詰め") : .Items.Add("中央") : .Items.Add("下詰め") : .SelectedIndex = 1
        End With
    End Sub

    ''' <summary>
    ''' The custom width and custom height options exclude each other. Choosing option 1 here forces
    ''' the height back to option 0, and optHeight_CheckedChanged does the reverse.
    ''' </summary>
    Private Sub optWidth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optWidth_1.CheckedChanged, optWidth_0.CheckedChanged
        txtWidth.Enabled = optWidth_1.Checked
        If optWidth_1.Checked = True Then
            optHeight_0.Checked = True
        End If
    End Sub

    Private Sub optHeight_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optHeight_1.CheckedChanged, optHeight_0.CheckedChanged
        txtHeight.Enabled = optHeight_1.Checked
        If optHeight_1.Checked = True Then
            optWidth_0.Checked = True
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' ヘルプ
        ShowHelp(0, "printing", "")
    End Sub

    Private Sub frmPrint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            ShowHelp(0, "printing", "")
            e.Handled = True
        End If
    End Sub

    Private Sub optPages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPages_0.CheckedChanged, optPages_1.CheckedChanged, optPages_2.CheckedChanged, optPages_3.CheckedChanged, optPages_4.CheckedChanged
        ' The page range text box is usable only with page option 2.
        txtPages.Enabled = optPages_2.Checked
    End Sub

    Private Sub cmbPaperSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPaperSize.SelectedIndexChanged
        ' Shows the selected paper name as the tooltip on the paper size combo box.
        ToolTip1.SetToolTip(cmbPaperSize, cmbPaperSize.Text)
    End Sub

    Private Sub cmdFrame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFrame.Click
        ' Keeps the Activated event that follows the line-style dialog from rebuilding the printer
        ' list.
        bNoUpdate = True
        frmLineStyle.Text = "枠線の設定"
        frmLineStyle.ShowDialog_Renamed(Me, cmdFrame.Handle.ToInt32, FrameStyle, FrameWidth, FramePitch, FrameColor)
    End Sub

    Private Sub frmPrint_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        bListed = False
    End Sub

    Private Sub cmbDivision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDivision.SelectedIndexChanged
        Dim i As Integer = cmbDivision.SelectedIndex
        ' Index 0 disables both gap fields. For index 4 (2×1), horizontal is False and vertical is
        ' True. For index 1, both fields are enabled.
        txtHorzMargin.Enabled = i > 0 And Not (i = 4)
        txtVertMargin.Enabled = i > 0
    End Sub

End Class
