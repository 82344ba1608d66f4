''' <summary>
''' Dialog that edits the settings of a distribution graph (error bars, box plot or bare data
''' points) held in an MfMake object. InitDialogWith copies an object's fields into the controls,
''' and GetDialogData writes them back, with BGMark packing twelve fields in one fixed order that
''' both methods share. The OK and convert commands first run BeforeClose to validate the input,
''' then set DialogResult. They report to the caller through Tag ("OK" or "PASTE") and nToBarGraph
''' (0 plain, 1 convert, 2 copy and convert). UpdateButtons holds the enabling rules and runs after
''' every mode change and on each activation. The quartile method index is stored in the QTLmode
''' setting.
''' </summary>
Friend Class frmBunpuGraph
    Inherits DialogForm

    Public Centered As Boolean
    ''' <summary>
    ''' Set to 0 by cmdOK, 1 by MenuConvert and 2 by MenuCopyAndConvert before the dialog closes
    ''' with OK. Activated treats any nonzero value as a request to focus the OK button and then
    ''' resets it to 0.
    ''' </summary>
    Public nToBarGraph As Integer       ' 分布グラフ、箱ひげ図を棒グラフに変換する場合
    Public SizeX As Single
    Public SizeY As Single
    ''' <summary>
    ''' When True, UpdateButtons still updates the mode-dependent controls but leaves the data box,
    ''' link and data buttons as they are.
    ''' </summary>
    Public SkipUpdate As Boolean
    ''' <summary>
    ''' While True, the data box is read-only and its edit buttons are disabled. Only
    ''' cmdLinkRemove_Click clears it.
    ''' </summary>
    Public Linked As Boolean            ' データ行列にリンクしているとき
    ''' <summary>
    ''' Raised by InitDialogWith while it writes the loaded median-line width and colour, so the
    ''' change handlers do not force the override check boxes on.
    ''' </summary>
    Private bPrevent As Boolean

    ''' <summary>
    ''' Fills the combo boxes and picks the defaults. The widths start at index 1 ("1") and the size
    ''' at index 5 ("10"). The marker list gets 17 entries whose index, not their text, is mapped to
    ''' a shape by IndexToFundType.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '最初のコンポーネント初期化呼び出しの後で初期化コードを追加します。

        With cmbMarkerWidth.Items
            .Add("0.5")
            .Add("1")
            .Add("1.5")
            .Add("2")
            .Add("3")
            .Add("4")
            .Add("5")
        End With
        cmbMarkerWidth.SelectedIndex = 1
        With cmbMedLineWidth.Items
            .Add("0.5")
            .Add("1")
            .Add("1.5")
            .Add("2")
            .Add("3")
            .Add("4")
            .Add("5")
        End With
        cmbMedLineWidth.SelectedIndex = 1
        With cmbSize.Items
            .Add("5")
            .Add("6")
            .Add("7")
            .Add("8")
            .Add("9")
            .Add("10")
            .Add("12")
            .Add("14")
            .Add("16")
            .Add("18")
            .Add("20")
        End With
        cmbSize.SelectedIndex = 5

        With cmbQTL.Items
            .Add("1. 奇数個のとき中央値を含めないで計算")
            .Add("2. 奇数個のとき中央値を含めて計算")
            .Add("3. 四分位点 (n-1)*P/100 に隣接する点の加重平均")
            .Add("4. 四分位点 (n+1)*P/100-1 に隣接する点の加重平均")
        End With
        ' The saved method is restored. Index 2, the third method, is the default, the same
        ' fallback InitDialogWith uses.
        cmbQTL.SelectedIndex = CInt2(GetSetting("メタファイル コンポーザ", "Setting", "QTLmode", "2"))

        With imcMarker
            For i As Integer = 1 To 17
                .Items.Add(CStr(i))
            Next
            .SelectedIndex = 2
        End With

    End Sub

    ''' <summary>
    ''' Shared by the Click and TextChanged events of both combos. The repaint makes
    ''' PictureBox1_Paint read the new width and size text at once.
    ''' </summary>
    Private Sub cmbMarkerWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        cmbMarkerWidth.Click, cmbSize.Click, _
        cmbMarkerWidth.TextChanged, cmbSize.TextChanged
        PictureBox1.Refresh()
    End Sub

    Private Sub colMarkerFill_ColorChanged() Handles colMarkerFill.ColorChanged, colMarkerLine.ColorChanged
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Delegates to frmMarker so this dialog and the marker dialog map list index and shape name
    ''' the same way. InitDialogWith and GetDialogData depend on this round trip.
    ''' </summary>
    Public Function IndexToFundType(ByVal nIndex As Integer) As String
        Return frmMarker.IndexToFundType(nIndex)
    End Function

    Public Function FundTypeToIndex(ByVal s As String) As Integer
        Return frmMarker.FundTypeToIndex(s)
    End Function

    Private Sub imcMarker_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles imcMarker.DrawItem
        DrawButtonImageForZukei(e, sender, 0)
    End Sub

    Private Sub imcMarker_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles imcMarker.SelectedIndexChanged
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Empties the data box by selecting all of its text and deleting it through the control's
    ''' window handle, then returns focus to it.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ApiTextSelectAll(txtData.Handle.ToInt32)
        ApiTextDelete(txtData.Handle.ToInt32)
        txtData.Focus()
    End Sub

    ''' <summary>
    ''' Draws a throwaway MfMake built from the current control values, so the preview matches what
    ''' GetDialogData would store. Eval(...).Real parses the combo text. The size is clamped to at
    ''' least 1 and the line width to at least 0, so bad text still draws something.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim markerSize As Single
        Dim w As Single
        Dim m As MfMake

        markerSize = Eval(cmbSize.Text).Real
        If markerSize < 1 Then markerSize = 1

        w = Eval(cmbMarkerWidth.Text).Real
        If w < 0 Then w = 0

        m = New MfMake
        With m
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            .FundType = IndexToFundType(imcMarker.SelectedIndex)
            .SetDiagonal(0, 0, markerSize, markerSize, False)
            .CalcPoints(False)
            If colMarkerLine.Transparent Then
                .LineStyle = LineStyleConstants.Invisible
            Else
                .LineStyle = LineStyleConstants.Solid
                .LineColor = colMarkerLine.Color
            End If
            .LineWidth = w
            If colMarkerFill.Transparent Then
                .FillStyle = FillStyleConstants.FSTransparent
            Else
                .FillStyle = FillStyleConstants.FSSolid
                .FillColor = colMarkerFill.Color
            End If
            ' Render reads these globals, so they are set before each preview: unscaled, and drawn
            ' to the screen rather than a metafile.
            pubRenderScaling = 1
            pubRenderMetafile = False
            ' Centers the marker in the preview box. For example, a 74 by 66 box with size 10 gives
            ' offsets 32 and 28.
            .RenderOffsetX = (PictureBox1.ClientSize.Width - .SizeX) / 2
            .RenderOffsetY = (PictureBox1.ClientSize.Height - .SizeY) / 2
            With e.Graphics
                .Clear(PictureBox1.BackColor)
                ' The HDC taken here must be released before the Graphics object is used again,
                ' which is why ReleaseHdc follows straight after Render.
                m.Render(.GetHdc.ToInt32, Nothing, Nothing, 0, False)
                .ReleaseHdc()
            End With
        End With
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "toolbunpu", "")
    End Sub

    ''' <summary>
    ''' Fires for the option being cleared as well as the one being set, so only the checked sender
    ''' clears chkKeyPoints. Key points require box mode, because chkKeyPoints_CheckedChanged and
    ''' BeforeClose both force optBox.
    ''' </summary>
    Private Sub optNoGraph_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSE.CheckedChanged, optNoGraph.CheckedChanged, optSD.CheckedChanged, optSDn.CheckedChanged, optCI.CheckedChanged
        If CType(sender, RadioButton).Checked Then
            chkKeyPoints.Checked = False
        End If
        UpdateButtons()
    End Sub

    Private Sub optBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBox.CheckedChanged
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Central enabling logic. The median-line and SD-width controls depend on whether a graph is
    ''' drawn. The overlap, front, position and quartile controls depend on box mode. Data-entry
    ''' controls depend on Linked and paste mode, unless SkipUpdate is set.
    ''' </summary>
    Private Sub UpdateButtons()
        Dim bEnable As Boolean
        Dim bData As Boolean

        EnableMedLine(Not optNoGraph.Checked)
        txtSDWidth.Enabled = Not optNoGraph.Checked
        chkNoOverwrap.Enabled = Not optBox.Checked
        chkFront.Enabled = Not (optBox.Checked Or optNoGraph.Checked)
        txtDataPos.Enabled = Not optBox.Checked
        cmbQTL.Enabled = optBox.Checked

        ' In box mode the marker list chooses the outlier symbol, and captions show the median
        ' instead of the mean. ConvCaption swaps the word back and forth in the captions.
        If optBox.Checked Then
            lblData.Text = "外れ値の表示(&K):"
            ToolTip1.SetToolTip(imcMarker, "箱ひげ図の外れ値を表示します。")
            ConvCaption("平均値", "中央値")
            GroupBox1.Text = "外れ値のプレビュー:"
        Else
            lblData.Text = "データ点の種類(&K):"
            ToolTip1.SetToolTip(imcMarker, "データ点を表示しないときは「なし」を選択します。")
            ConvCaption("中央値", "平均値")
            GroupBox1.Text = "データ点のプレビュー:"
        End If

        If Not SkipUpdate Then
            cmdQTL.Enabled = optBox.Checked
            cmdLinkRemove.Visible = Linked
            bData = txtData.TextLength > 0
            ' With linked data, the text cannot be edited. It can still be copied or displayed,
            ' and converted to a bar graph when key-point mode is off.
            If Linked Then
                txtData.Enabled = False
                txtData.BackColor = System.Drawing.SystemColors.Control
                chkPasteData.Enabled = False
                chkKeyPoints.Enabled = False
                cmdClear.Enabled = False
                cmdPaste.Enabled = False
                cmdCopy.Enabled = bData
                cmdDisplay.Enabled = bData
                cmdBarGraph.Enabled = bData And Not chkKeyPoints.Checked
            Else
                ' In paste mode the data comes from the clipboard when OK is pressed, so the data
                ' box is disabled and emptied.
                bEnable = Not chkPasteData.Checked
                txtData.Enabled = bEnable
                txtData.BackColor = TextBackColor(bEnable)
                If Not bEnable Then txtData.Text = ""
                chkKeyPoints.Enabled = True
                cmdClear.Enabled = bEnable
                cmdPaste.Enabled = bEnable
                cmdCopy.Enabled = bEnable And bData
                cmdDisplay.Enabled = bEnable And bData

                cmdBarGraph.Enabled = bEnable And bData And Not chkKeyPoints.Checked
            End If
            ' The distance field applies only to pasted data, so it is enabled together with
            ' chkPasteData and its labels are greyed in step.
            bEnable = chkPasteData.Checked
            txtDistance.Enabled = bEnable
            lblDistance1.ForeColor = LabelForeColor(bEnable)
            lblDistance2.ForeColor = LabelForeColor(bEnable)
            lblNum.Visible = bData
        End If
    End Sub

    ''' <summary>
    ''' Returns the code for the checked graph option. SE is the fallback, so the result is defined
    ''' even when no option is checked. GetDialogData stores it as the sixth BGMark field.
    ''' </summary>
    Function BunpuType() As BunpuTypeConstants
        If optSDn.Checked Then
            BunpuType = BunpuTypeConstants.BunpuSDn
        ElseIf optSD.Checked Then
            BunpuType = BunpuTypeConstants.BunpuSD
        ElseIf optBox.Checked Then
            BunpuType = BunpuTypeConstants.BunpuBox
        ElseIf optCI.Checked Then
            BunpuType = BunpuTypeConstants.BunpuCI
        ElseIf optNoGraph.Checked Then
            BunpuType = BunpuTypeConstants.BunpuNoGraph
        Else
            BunpuType = BunpuTypeConstants.BunpuSE
        End If
    End Function

    ''' <summary>
    ''' F1 opens the same help topic as cmdHelp. Shift+F5 calls frmMain.AlphaHide.
    ''' </summary>
    Private Sub frmBunpuGraph_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "toolbunpu", "")
            e.Handled = True
        ElseIf e.KeyCode = Keys.F5 AndAlso e.Shift Then
            frmMain.AlphaHide()
        End If
    End Sub

    Private Sub frmBunpuGraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the saved quartile method if nothing is selected by the time the form loads,
        ' using the same default index 2.
        If cmbQTL.SelectedIndex < 0 Then
            cmbQTL.SelectedIndex = CInt2(GetSetting("メタファイル コンポーザ", "Setting", "QTLmode", "2"))
        End If
        SetToolTips(Me, ToolTip1)
    End Sub

    ''' <summary>
    ''' Validates before the dialog closes and returns False, after focusing the offending control,
    ''' to keep it open. Axis and marker checks always run. Data checks are skipped when txtData is
    ''' disabled (linked or paste mode), since the text is then not the source.
    ''' </summary>
    Private Function BeforeClose() As Boolean
        Dim s As String
        Dim ss() As String
        Dim i As Integer
        Dim num As Integer
        Dim dat() As Single
        Dim ret As MsgBoxResult
        Dim S1 As Single = 0, S2 As Single = 0, S3 As Single = 0, S4 As Single = 0, S0 As Single = 0

        ' Equal axis bounds are rejected, for example a minimum of 0 and a maximum of 0.
        If Eval(txtMin.Text).Real = Eval(txtMax.Text).Real Then
            GMsgBox("軸の最小値と最大値に同じ数値は指定できません。", MsgBoxStyle.Information, "", Nothing, 0)
            txtMax.Focus()
            Return False
        End If

        ' Marker index 0 is "none". With no graph, points are the only thing drawn, so that choice
        ' is refused.
        If optNoGraph.Checked AndAlso imcMarker.SelectedIndex = 0 Then
            GMsgBox("データ点のみを表示するときは、データ点の種類に「なし」は指定できません。", MsgBoxStyle.Information, "", Nothing, 0)
            imcMarker.Focus()
            Return False
        End If

        If Not txtData.Enabled Then Return True

        If Len(Trim$(txtData.Text)) = 0 Then
            GMsgBox("データを改行区切りで入力してください。", MsgBoxStyle.Information, "", Nothing, 0)
            txtData.Focus()
            Return False
        End If

        ' Normalises the text into one comma list: line breaks become commas, spaces are removed
        ' and repeated commas collapse. A leading or trailing comma is then dropped. For example,
        ' "1\r\n\r\n2" becomes "1,,2", then "1,2", giving num = 2.
        s = Replace(Trim$(txtData.Text), vbCrLf, ",")
        Do While InStr(s, ",,") > 0
            s = Replace(RemoveSpace(s), ",,", ",")
        Loop
        If Strings.Left(s, 1) = "," Then s = Mid$(s, 2)
        If Strings.Right(s, 1) = "," Then s = Strings.Left(s, Len(s) - 1)
        ss = Split(s, ",")
        num = UBound(ss) + 1
        ReDim dat(num - 1)
        For i = 0 To num - 1
            ' Every item must pass IsNumeric. Val then converts it, and the first bad item stops
            ' validation.
            If Not IsNumeric(ss(i)) Then
                GMsgBox("数値に変換できないデータが含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                txtData.Focus()
                Return False
            End If
            dat(i) = CSng(Val(ss(i)))
        Next i

        ' A box plot with no outlier marker would hide any value outside S3..S4, as computed by
        ' GetQuartile with the chosen method. The user is asked once: OK (relabelled "続行") keeps
        ' going, and Cancel ("修正") keeps the dialog open. CaptionRevert restores the button
        ' labels.
        If optBox.Checked AndAlso imcMarker.SelectedIndex = 0 Then
            GetQuartile(dat, num, S0, S1, S2, S3, S4, cmbQTL.SelectedIndex)
            For i = 0 To num - 1
                If dat(i) < S3 OrElse dat(i) > S4 Then
                    frmMsgBox.cmdOK.Text = "続行"
                    frmMsgBox.cmdCancel.Text = "修正"
                    ret = GMsgBox("箱ひげ図でデータの種類を「なし」にすると離れ値が表示されなくなります。", MsgBoxStyle.OkCancel, "", Nothing, 0)
                    frmMsgBox.CaptionRevert()
                    If ret = MsgBoxResult.Ok Then Exit For
                    Return False
                End If
            Next i
        End If

        ' Runs after the outlier check, so one value can trigger that prompt before this
        ' rejection.
        If num < 2 Then
            GMsgBox("分布グラフでは2つ以上のデータが必要です。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            txtData.Focus()
            Return False
        End If

        ' 最小値、第1四分位値、中央値、第3四分位値、最大値として扱う場合
        If chkKeyPoints.Checked Then
            ' Exactly five values are required in key-point mode. The mode also forces box mode
            ' here, in case it was turned off.
            If num <> 5 Then
                GMsgBox("データとして最小値、第1四分位値、中央値、第3四分位値、最大値を入力してください。入力は小さい順に並べ替えられます。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                txtData.Focus()
                Return False
            End If
            optBox.Checked = True
        End If

        Return True
    End Function

    ''' <summary>
    ''' After validation, Tag tells the caller whether to read data from the clipboard ("PASTE") or
    ''' from the dialog ("OK"). In paste mode an empty clipboard returns silently and leaves the
    ''' dialog open. AddList is called on the axis boxes only when OK is accepted.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Not BeforeClose() Then Exit Sub

        nToBarGraph = 0

        If chkPasteData.Checked Then
            ' クリップボードから貼り付けるとき
            If IsClipboardEmpty() Then Exit Sub
            Me.Tag = "PASTE"
        Else
            Me.Tag = "OK"
        End If
        txtMin.AddList()
        txtMax.AddList()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Counts the non-blank lines for the "n =" label and enables copy and display when there is at
    ''' least one. For example, "3\r\n\r\n5" gives n = 2.
    ''' </summary>
    Private Sub txtData_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtData.TextChanged
        Static bInDataTextChanged As Boolean
        Dim i As Integer                ' カウンタ
        Dim num As Integer              ' データの個数
        Dim s As String                 ' テキスト
        Dim ss() As String

        ' bInDataTextChanged guards against re-entry, because assigning Text below raises
        ' TextChanged again.
        If bInDataTextChanged Then Exit Sub

        s = txtData.Text
        ' Tabs become line breaks, so a row pasted from a spreadsheet gives one value per line.
        If InStr(s, vbTab) > 0 Then
            bInDataTextChanged = True
            txtData.Text = Replace(s, vbTab, vbCrLf)
            System.Windows.Forms.Application.DoEvents()
            bInDataTextChanged = False
        End If

        s = txtData.Text
        If Len(Trim$(s)) > 0 Then
            ss = Split(s, vbCrLf)
            For i = 0 To UBound(ss)
                If Len(Trim$(ss(i))) > 0 Then num += 1
            Next i
        End If
        lblNum.Text = "n = " & CStr(num)
        cmdCopy.Enabled = num > 0
        cmdDisplay.Enabled = num > 0
    End Sub

    ''' <summary>
    ''' Key points are always drawn as a box plot, so checking this forces box mode before the
    ''' buttons are refreshed.
    ''' </summary>
    Private Sub chkKeyPoints_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeyPoints.CheckedChanged
        If chkKeyPoints.Checked Then
            optBox.Checked = True
        End If
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Passes the selected quartile method to frmMain.DoQTL. Any exception it throws is ignored.
    ''' </summary>
    Private Sub CmdQTL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQTL.Click
        Try
            frmMain.DoQTL(cmbQTL.SelectedIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Selecting all first makes the paste replace the whole data box instead of inserting at the
    ''' caret.
    ''' </summary>
    Private Sub CmdPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPaste.Click
        txtData.SelectAll()
        txtData.Paste()
    End Sub

    ''' <summary>
    ''' Enables or disables all four median-line controls together. It also sets the width combo's
    ''' background, so a disabled combo looks greyed.
    ''' </summary>
    Private Sub EnableMedLine(ByVal b As Boolean)
        cmbMedLineWidth.Enabled = b
        chkMedLineWidth.Enabled = b
        If b Then
            cmbMedLineWidth.BackColor = System.Drawing.SystemColors.Window
        Else
            cmbMedLineWidth.BackColor = System.Drawing.SystemColors.Control
        End If
        colMedLine.Enabled = b
        chkMedLineColor.Enabled = b
    End Sub

    ''' <summary>
    ''' Refreshes the button states on each activation, since Linked or the clipboard may have
    ''' changed while the form was hidden.
    ''' </summary>
    Private Sub frmBunpuGraph_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        UpdateButtons()
        If nToBarGraph Then
            Me.cmdOK.Focus()
            nToBarGraph = 0
        End If
    End Sub

    ''' <summary>
    ''' Opens the conversion menu at the top centre of the button. MenuConvert and
    ''' MenuCopyAndConvert handle its items.
    ''' </summary>
    Private Sub cmdBarGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBarGraph.Click
        MenuBarGraph.Show(cmdBarGraph, New System.Drawing.Point(cmdBarGraph.Width \ 2, 0))
    End Sub

    Private Sub CopyQTL()
        Dim s() As String
        Dim i As Integer
        Dim num As Integer
        Dim dat() As Single
        Dim r(6) As Single
        Dim dbmin As Single, dbmax As Single

        On Error GoTo ErrorHandler
        s = Split(txtData.Text, vbCrLf)
        ReDim dat(UBound(s))
        For i = 0 To UBound(s)
            If Len(Trim$(s(i))) > 0 Then
                dat(num) = CSng(Eval(s(i)).Real)
                num += 1
            End If
        Next i
        If num = 0 Then Exit Sub
        dbmax = dat(0)
        dbmin = dat(0)
        For i = 0 To num - 1
            If dat(i) < dbmin Then dbmin = dat(i)
            If dat(i) > dbmax Then dbmax = dat(i)
        Next i
        GetQuartile(dat, num, r(0), r(1), r(2), r(3), r(4), cmbQTL.SelectedIndex)
        If r(4) > dbmax Then r(4) = dbmax
        If r(3) < dbmin Then r(3) = dbmin
        If ClearClipboard(ClipboardConstants.Text) Then
            Clipboard.SetText(CStr(r(3)) & vbCrLf & r(1) & vbCrLf & r(0) & vbCrLf & r(2) & vbCrLf & r(4) & vbCrLf & _
                dbmin & vbCrLf & dbmax)
        End If
        Exit Sub
ErrorHandler:
        GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' Loads an MfMake into the controls. Successive GetParam calls read the BGMark fields in the
    ''' order GetDialogData writes them with JoinStr. The Len(s) checks let a shorter BGMark load,
    ''' with defaults for the missing trailing fields. If BGMark is empty, the settings come from
    ''' BGStd and the line and fill styles instead. bNoData leaves the data box empty.
    ''' </summary>
    Friend Sub InitDialogWith(ByVal m As MfMake, Optional ByVal bNoData As Boolean = False)
        Dim s As String
        Dim lw As Single
        Dim lc As Integer
        Dim f As Double

        txtMin.Text = m.BGMin
        txtMax.Text = m.BGMax
        If bNoData Then
            txtData.Text = ""
        Else
            txtData.Text = Replace(m.BGValue, ",", vbCrLf)
        End If
        lw = m.LineWidth
        lc = m.LineColor
        s = m.BGMark
        If Len(s) > 0 Then
            imcMarker.SelectedIndex = FundTypeToIndex(GetParam(s))
            cmbMarkerWidth.Text = GetParam(s)
            colMarkerLine.Color2 = GetParamLng(s)
            colMarkerFill.Color2 = GetParamLng(s)
            cmbSize.SelectedIndex = -1
            cmbSize.Text = GetParam(s)
            ' An isotropic basic-shape child with a positive width overrides the stored size text,
            ' rounded to three decimals.
            For Each m1 As MfMake In m.Children
                If m1.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso m1.Isotropic AndAlso m1.SizeX > 0 Then
                    cmbSize.SelectedIndex = -1
                    cmbSize.Text = CStr(System.Math.Round(m1.SizeX, 3))   ' マーカーサイズ
                    Exit For
                End If
            Next
            ' Maps the stored graph-type code: 1 SD, 2 box, 3 SDn, 4 CI, 10 no graph. Any other
            ' value, including a missing one, gives SE.
            f = Val(GetParam(s))
            If f = 1 Then
                optSD.Checked = True
            ElseIf f = 2 Then
                optBox.Checked = True
            ElseIf f = 3 Then
                optSDn.Checked = True
            ElseIf f = 4 Then
                optCI.Checked = True
            ElseIf f = 10 Then
                optNoGraph.Checked = True
            Else
                optSE.Checked = True
            End If
            ' The median-line width and colour default to the object's own line width and colour
            ' when these fields are absent.
            If Len(s) > 0 Then
                lw = CSng(Val(GetParam(s)))
                lc = CInt2(Val(GetParam(s)))
            End If
            If Len(s) > 0 Then
                cmbQTL.SelectedIndex = CInt2(Val(GetParam(s)))  ' 箱ひげ図の四分位値計算方法
            Else
                ' Index 2 is the same default quartile method the constructor uses.
                cmbQTL.SelectedIndex = 2
            End If
            If Len(s) > 0 Then
                chkMedLineWidth.Checked = (Val(GetParam(s)) <> 0)    ' 中央値の線幅を別指定
                chkMedLineColor.Checked = (Val(GetParam(s)) <> 0)    ' 中央値の色を別指定
                ' When the override flag is off, the stored median value is discarded so that the
                ' median line follows the main line.
                If Not chkMedLineWidth.Checked Then lw = m.LineWidth
                If Not chkMedLineColor.Checked Then lc = m.LineColor
            Else
                ' Without flag fields, both overrides start checked.
                chkMedLineWidth.Checked = True
                chkMedLineColor.Checked = True
            End If
            If Len(s) > 0 Then
                chkFront.Checked = (Val(GetParam(s)) <> 0)
            End If
        Else
            ' Without BGMark, an ellipse with width 1 and the object's own line and fill styles is
            ' used. The sign of BGStd selects SD (positive) or SE (otherwise), and its absolute
            ' value is the marker size. For example, "-8" gives size 8 with SE. This mirrors how
            ' GetDialogData writes BGStd.
            imcMarker.SelectedIndex = FundTypeToIndex("ellipse")
            cmbMarkerWidth.Text = "1"
            If m.LineStyle = LineStyleConstants.Invisible Then
                colMarkerLine.Transparent = True
            Else
                colMarkerLine.Transparent = False
                colMarkerLine.Color = m.LineColor
            End If
            If m.FillStyle = FillStyleConstants.FSTransparent Then
                colMarkerFill.Transparent = True
            Else
                colMarkerFill.Transparent = False
                colMarkerFill.Color = m.FillColor
            End If
            cmbSize.SelectedIndex = -1
            cmbSize.Text = CStr(System.Math.Abs(Eval(m.BGStd).Real))
            ' The first child's width, if any child exists, overrides the size taken from BGStd.
            If m.ChildrenCount() > 0 Then
                cmbSize.SelectedIndex = -1
                cmbSize.Text = CStr(System.Math.Round(m.Children(1).SizeX, 3))
            End If
            If Eval(m.BGStd).Real > 0 Then
                optSD.Checked = True
            Else
                optSE.Checked = True
            End If
            cmdBarGraph.Enabled = True
            cmbQTL.SelectedIndex = 2
            chkMedLineWidth.Checked = False
            chkMedLineColor.Checked = False
            chkFront.Checked = False
        End If

        txtDataPos.Text = m.BGMarkPos
        txtSDWidth.Text = m.BGStdWidth
        chkNoOverwrap.Checked = m.BGStyle
        chkSwap.Checked = m.ExchangeXY

        ' The bPrevent guard stops these assignments from checking the override boxes that were
        ' just loaded.
        bPrevent = True
        cmbMedLineWidth.Text = CStr(lw)
        colMedLine.Color = lc
        bPrevent = False
        ' Set last because its handler may force box mode and rerun UpdateButtons.
        chkKeyPoints.Checked = m.YFuncStr = "KeyPoints"
    End Sub

    ''' <summary>
    ''' Writes the controls back into bg. bNoUpdateData leaves BGValue, ExchangeXY and YFuncStr
    ''' unchanged. The other fields are always written.
    ''' </summary>
    Friend Sub GetDialogData(ByVal bg As MfMake, Optional ByVal bNoUpdateData As Boolean = False)
        Dim s As String

        With bg
            If Not bNoUpdateData Then
                ' Line breaks become commas, and trailing commas and spaces are stripped. For
                ' example, "1\r\n2\r\n\r\n" becomes "1,2,," and then "1,2". Empty items inside the
                ' list are kept.
                s = Replace(txtData.Text, vbCrLf, ",")
                Do
                    s = Trim(s)
                    If Strings.Right(s, 1) <> "," Then Exit Do
                    s = Strings.Left(s, Len(s) - 1)
                Loop
                .BGValue = s
            End If
            .BGMin = txtMin.Text
            .BGMax = txtMax.Text
            ' The field order here must match the GetParam sequence in InitDialogWith.
            .BGMark = JoinStr(IndexToFundType(imcMarker.SelectedIndex), _
                                cmbMarkerWidth.Text, _
                                colMarkerLine.Color2, _
                                colMarkerFill.Color2, _
                                cmbSize.Text, _
                                BunpuType(), _
                                cmbMedLineWidth.Text, _
                                colMedLine.Color, _
                                cmbQTL.SelectedIndex, _
                                CCheck2(chkMedLineWidth.Checked), _
                                CCheck2(chkMedLineColor.Checked), _
                                CCheck2(chkFront.Checked))
            ' The marker size is mirrored into BGStd, positive for SD and negative for SE, and
            ' left empty for the other modes. InitDialogWith relies on this sign when BGMark is
            ' missing.
            If optSD.Checked Then
                .BGStd = CStr(Eval(cmbSize.Text).Real)
            ElseIf optSE.Checked Then
                .BGStd = CStr(-Eval(cmbSize.Text).Real)
            Else
                .BGStd = ""
            End If
            .BGMarkPos = txtDataPos.Text
            .BGStdWidth = txtSDWidth.Text
            .BGStyle = chkNoOverwrap.CheckState
            If Not bNoUpdateData Then
                .ExchangeXY = chkSwap.Checked
                If chkKeyPoints.Checked Then
                    .YFuncStr = "KeyPoints"
                Else
                    .YFuncStr = ""
                End If
            End If
        End With
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        MenuCopy.Show(cmdCopy, New System.Drawing.Point(cmdCopy.Width \ 2, 0))
    End Sub

    ''' <summary>
    ''' The Static locals persist for this form instance. Once the user ticks the feedback box, the
    ''' question is not asked again, and the last answer in bHide keeps deciding whether the form
    ''' hides. If DoCopyCommon throws, focus returns to the data box and the question is skipped.
    ''' </summary>
    Private Sub DoCopy(ByVal Index As Integer)
        Static bNoAsk As Boolean
        Static bHide As Boolean
        Try
            DoCopyCommon(txtData.Text, Index, cmbQTL.SelectedIndex)
        Catch ex As Exception
            txtData.Focus()
            Exit Sub
        End Try
        If Not bNoAsk Then
            frmMsgBox.SetFeedback()
            bHide = (GMsgBox("コピーしました。分布グラフの設定ダイアログを閉じますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes)
            bNoAsk = (frmMsgBox.Checked)
        End If
        If bHide Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' The copy menu items pass indexes 0 to 5 to DoCopy.
    ''' </summary>
    Private Sub MenuCopy_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopy_0.Click
        DoCopy(0)
    End Sub

    Private Sub MenuCopy_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopy_1.Click
        DoCopy(1)
    End Sub

    Private Sub MenuCopy_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopy_2.Click
        DoCopy(2)
    End Sub

    Private Sub MenuCopy_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopy_3.Click
        DoCopy(3)
    End Sub

    Private Sub MenuCopy4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopy_4.Click
        DoCopy(4)
    End Sub

    Private Sub MenuCopy5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopy_5.Click
        DoCopy(5)
    End Sub

    ''' <summary>
    ''' Saves the quartile method index on close. The constructor and Load read it back, and any
    ''' error while saving is ignored.
    ''' </summary>
    Private Sub frmBunpuGraph_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            SaveSetting("メタファイル コンポーザ", "Setting", "QTLmode", CStr(cmbQTL.SelectedIndex))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Validates the input the same way as OK, but requests a direct conversion to a bar graph. Tag
    ''' is not set here.
    ''' </summary>
    Private Sub MenuConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuConvert.Click
        If Not BeforeClose() Then Exit Sub
        nToBarGraph = 1         ' そのまま棒グラフに変換する
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Same as MenuConvert, but requests that a copy be made before converting.
    ''' </summary>
    Private Sub MenuCopyAndConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyAndConvert.Click
        If Not BeforeClose() Then Exit Sub
        nToBarGraph = 2         ' コピーして棒グラフに変換する
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' DoDisplayCommon prepares the output, and frmInfoText then shows it modally. If either
    ''' throws, focus returns to the data box.
    ''' </summary>
    Private Sub DoDisplay(ByVal Index As Integer)
        Try
            DoDisplayCommon(txtData.Text, Index, cmbQTL.SelectedIndex)
            frmInfoText.ShowDialog(Me)
        Catch ex As Exception
            txtData.Focus()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The display menu items pass indexes 1 to 5 to DoDisplay.
    ''' </summary>
    Private Sub MenuDisp_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisp_1.Click
        DoDisplay(1)
    End Sub

    Private Sub MenuDisp_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisp_2.Click
        DoDisplay(2)
    End Sub

    Private Sub MenuDisp_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisp_3.Click
        DoDisplay(3)
    End Sub

    Private Sub MenuDisp_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisp_4.Click
        DoDisplay(4)
    End Sub

    Private Sub MenuDisp_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisp_5.Click
        DoDisplay(5)
    End Sub

    Private Sub cmdDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDisplay.Click
        MenuDisplay.Show(cmdDisplay, New System.Drawing.Point(cmdDisplay.Width \ 2, 0))
    End Sub

    ''' <summary>
    ''' Any user change to the median-line width turns on its override, so GetDialogData stores that
    ''' width. This does not happen while InitDialogWith holds bPrevent.
    ''' </summary>
    Private Sub cmbMedLineWidth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMedLineWidth.SelectedIndexChanged
        If Not bPrevent Then chkMedLineWidth.Checked = True
    End Sub

    Private Sub cmbMedLineWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMedLineWidth.TextChanged
        If Not bPrevent Then chkMedLineWidth.Checked = True
    End Sub

    ''' <summary>
    ''' A user change to the median-line colour likewise turns on the colour override.
    ''' </summary>
    Private Sub colMedLine_ColorChanged() Handles colMedLine.ColorChanged
        If Not bPrevent Then chkMedLineColor.Checked = True

    End Sub

    ''' <summary>
    ''' Switching paste mode changes which data controls are usable, so the states are recomputed.
    ''' </summary>
    Private Sub chkPasteData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPasteData.CheckedChanged
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' After confirmation, unlinks the data so it can be edited. UpdateButtons reapplies the
    ''' unlinked rules, and the data box is enabled explicitly before it takes focus.
    ''' </summary>
    Private Sub cmdLinkRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLinkRemove.Click
        If GMsgBox("テーブルとのリンクを解除して、データを独立して編集できるようにします。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Ok Then
            Linked = False
            UpdateButtons()
            txtData.Enabled = True
            txtData.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Replaces s1 with s2 in the text of each control placed directly on the form. Controls inside
    ''' containers are not in Me.Controls and stay unchanged. An exception from any control's Text
    ''' is ignored, so the loop goes on.
    ''' </summary>
    Private Sub ConvCaption(ByVal s1 As String, ByVal s2 As String)
        Dim c As Control
        For Each c In Me.Controls
            Try
                If InStr(c.Text, s1) > 0 Then
                    c.Text = Replace(c.Text, s1, s2)
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub
End Class
