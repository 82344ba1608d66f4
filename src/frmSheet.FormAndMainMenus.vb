' Runs the data sheet window's frame events and main menu commands, and most handlers pass the
' user's choice on to the XSheet1 control. Drop-down opening handlers read the sheet's current
' selection, clipboard and range state to check or enable items just before a menu appears. Click
' handlers write the chosen value back to the sheet. Several commands prompt through GInputBox,
' keep accepted input in a pub* field that prefills the next prompt, and act only on nonempty
' input. Indexed properties map a number to separate designer menu items so loops can reach them.
' Mode switching and table formatting go through the public DoModeChange and DoTableFormat.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Text

Partial Public Class frmSheet
    Inherits DialogForm
    ' bActivatedOnce turns True at the end of the first activation (see frmSheet_Activated).
    Private bActivatedOnce As Boolean
#Region "Form Frame"
    ''' <summary>
    ''' Each activation shows any pending ShowMessage once, applies the topmost menu setting,
    ''' restarts Timer1 and may set the sheet's edit guard.
    ''' </summary>
    Private Sub frmSheet_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Len(ShowMessage) > 0 Then
            Dim str As String = ShowMessage
            ' Cleared before the box opens, so an activation that follows when the box closes
            ' finds nothing and does not show the message again.
            ShowMessage = Nothing
            GMsgBox(str, MsgBoxStyle.Information)
        End If
        If MenuTopMost.Checked Then Me.TopMost = True
        Timer1.Enabled = True            'オートセーブの前にこっちを実行
        ' bActivatedOnce is False only on the first activation. On later activations, a pointer strictly
        ' inside the client area sets bPreventEdit, so the click that reactivates the window need
        ' not start a cell edit.
        If bActivatedOnce Then
            Dim pt As Point = PointToClient(System.Windows.Forms.Control.MousePosition)
            ' The bounds are strict, so a pointer exactly on the left or top edge (X or Y equal to
            ' 0) does not set the guard.
            If 0 < pt.X Then
                If pt.X < Me.ClientSize.Width Then
                    If 0 < pt.Y Then
                        If pt.Y < Me.ClientSize.Height Then
                            XSheet1.bPreventEdit = True
                        End If
                    End If
                End If
            End If
        End If
        bActivatedOnce = True
    End Sub

    ''' <summary>
    ''' Closing by the user, or with bCloseOnOK set, is cancelled while the sheet is working and the
    ''' form is not meant to unload. In that case XSheet1.Close runs and timHide is armed to finish
    ''' later.
    ''' </summary>
    Private Sub frmSheet_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Or bCloseOnOK Then
            If Not UnloadOnClose Then       '保存せずに閉じるのであればそのまま閉じる
                Me.Cursor = Cursors.WaitCursor
                If XSheet1.Working Then
                    XSheet1.Close()
                    e.Cancel = True
                    timHide.Enabled = True
                End If
            End If
        End If
        ' Reset on every close attempt, so the flag applies only to the close request that set it.
        bCloseOnOK = False
    End Sub

    Private Sub frmSheet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1 picks a help topic by context. The table-editing title is checked first, then text
        ' mode, and any other state shows no help from here. Shift+F5 goes to frmMain instead.
        If e.KeyCode = Keys.F1 Then
            ' Like with a pattern that has no wildcard characters only succeeds when the whole
            ' title matches the pattern.
            If Me.Text Like "テーブルの編集" Then
                ShowHelp(0, "tooltable", "")
                Exit Sub
            End If
            If XSheet1.TextMode Then
                ShowHelp(0, "wsoperator", "")
                Exit Sub
            End If
        ElseIf e.KeyCode = Keys.F5 AndAlso e.Shift Then
            frmMain.AlphaHide()
        End If
    End Sub

    Private Sub frmSheet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both mode menu pairs and the copy-as-value items follow the TableMode value that was set
        ' before loading, so they match the sheet from the start.
        MenuModes(0).Checked = Not TableMode
        MenuModes(1).Checked = TableMode
        MenuModeNWs(0).Checked = Not TableMode
        MenuModeNWs(1).Checked = TableMode
        MenuCopyAsValue.Visible = TableMode
        MenuCopyAsColValue.Visible = TableMode
        MenuCopyAsRowValue.Visible = TableMode
        MenuCopyExcgValue.Visible = TableMode
        MenuCopyBarValue.Visible = TableMode

        ' A title still equal to "frmSheet" is replaced by the first numbered name that no open
        ' frmSheet uses. For example, if windows (1) and (2) are open, cnt stops at 3. A closed
        ' gap is reused: with only (2) open, the new window gets (1).
        If Me.Text = "frmSheet" Then
            Dim cnt As Integer
            Dim uniq As Boolean
            Dim nm As String
            Dim frm As Form
            Do
                cnt += 1
                nm = "データシート(" & cnt & ")"
                uniq = True
                For Each frm In My.Application.OpenForms
                    If TypeOf frm Is frmSheet Then
                        If frm.Text = nm Then
                            uniq = False
                            Exit For
                        End If
                    End If
                Next
            Loop Until uniq
            Me.Text = nm
        End If
    End Sub

    ''' <summary>
    ''' Index 1 returns the second mode item, and any other index, including negative ones, returns
    ''' the first.
    ''' </summary>
    Private ReadOnly Property MenuModes(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            If Index = 1 Then
                MenuModes = Me.MenuModes_1
            Else
                MenuModes = Me.MenuModes_0
            End If
        End Get
    End Property
#End Region
#Region "Menu Format"
    Private Sub MenuAligns_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAligns_0.Click
        XSheet1.SelAlign = 0
    End Sub
    ''' <summary>
    ''' Menu positions and SelAlign values do not match one to one: item 1 writes 2 and item 2
    ''' writes 1. MenuCellFormat_DropDownOpening uses the same mapping through Choose(i + 1, 0, 2,
    ''' 1).
    ''' </summary>
    Private Sub MenuAligns_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAligns_1.Click
        XSheet1.SelAlign = 2
    End Sub
    Private Sub MenuAligns_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuAligns_2.Click
        XSheet1.SelAlign = 1
    End Sub
    ''' <summary>
    ''' Item 0 clears both styles, while items 1 and 2 each toggle one style and leave the other as
    ''' it is.
    ''' </summary>
    Private Sub MenuBoldItalic_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBoldItalic_0.Click
        XSheet1.SelBold = False : XSheet1.SelItalic = False
    End Sub
    Private Sub MenuBoldItalic_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBoldItalic_1.Click
        XSheet1.SelBold = Not XSheet1.SelBold
    End Sub
    Private Sub MenuBoldItalic_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuBoldItalic_2.Click
        XSheet1.SelItalic = Not XSheet1.SelItalic
    End Sub
    ''' <summary>
    ''' Indices 1 and 2 return their own items, and every other value falls back to item 0.
    ''' </summary>
    Private ReadOnly Property MenuAligns(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 1 : MenuAligns = Me.MenuAligns_1
                Case 2 : MenuAligns = Me.MenuAligns_2
                Case Else : MenuAligns = Me.MenuAligns_0
            End Select
        End Get
    End Property
    Private ReadOnly Property MenuBoldItalic(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 1 : MenuBoldItalic = Me.MenuBoldItalic_1
                Case 2 : MenuBoldItalic = Me.MenuBoldItalic_2
                Case Else : MenuBoldItalic = Me.MenuBoldItalic_0
            End Select
        End Get
    End Property
    Private ReadOnly Property MenuColors(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 1 : MenuColors = Me.MenuColors_1
                Case 2 : MenuColors = Me.MenuColors_2
                Case 3 : MenuColors = Me.MenuColors_3
                Case 4 : MenuColors = Me.MenuColors_4
                Case 5 : MenuColors = Me.MenuColors_5
                Case 6 : MenuColors = Me.MenuColors_6
                Case 7 : MenuColors = Me.MenuColors_7
                Case 8 : MenuColors = Me.MenuColors_8
                Case 9 : MenuColors = Me.MenuColors_9
                Case 10 : MenuColors = Me.MenuColors_10
                Case Else : MenuColors = Me.MenuColors_0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Index 9 returns the custom-format item MenuDisps_Last. Out-of-range indices fall back to
    ''' item 0.
    ''' </summary>
    Private ReadOnly Property MenuDisps(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 1 : MenuDisps = Me.MenuDisps_1
                Case 2 : MenuDisps = Me.MenuDisps_2
                Case 3 : MenuDisps = Me.MenuDisps_3
                Case 4 : MenuDisps = Me.MenuDisps_4
                Case 5 : MenuDisps = Me.MenuDisps_5
                Case 6 : MenuDisps = Me.MenuDisps_6
                Case 7 : MenuDisps = Me.MenuDisps_7
                Case 8 : MenuDisps = Me.MenuDisps_8
                Case 9 : MenuDisps = Me.MenuDisps_Last
                Case Else : MenuDisps = Me.MenuDisps_0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Syncs the radio marks with the selection's current alignment, style, color and display
    ''' format each time the format menu opens.
    ''' </summary>
    Private Sub MenuCellFormat_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCellFormat.DropDownOpening
        With XSheet1
            Dim Alignment As Integer = .SelAlign, i As Integer
            For i = 0 To 2
                ' For example, SelAlign = 2 checks only item 1, because Choose(2, 0, 2, 1) gives
                ' 2.
                MenuRadioCheck(MenuAligns(i), Alignment = CInt2(Choose(i + 1, 0, 2, 1)))
            Next
            ' Item 0 is marked only when the selection is neither bold nor italic. Bold and italic
            ' together mark items 1 and 2 at once.
            MenuRadioCheck(MenuBoldItalic(0), Not (.SelBold Or .SelItalic))
            MenuRadioCheck(MenuBoldItalic(1), .SelBold)
            MenuRadioCheck(MenuBoldItalic(2), .SelItalic)

            Dim Colorname As String = UCase(.SelColor)
            ' With SelDifferent set, the name becomes "diff", which matches none of the color
            ' choices, so no color item is marked.
            If .SelDifferent Then Colorname = "diff"
            For i = 0 To 9
                MenuRadioCheck(MenuColors(i), Colorname = CType(Choose(i + 1, Nothing, "BLACK", "RED", "GREEN", "BLUE", "YELLOW", "CYAN", _
                "MAGENTA", "LGREEN", "GRAY"), String))
            Next

            ' Once an item has been marked, format is set to "diff" so the custom item j = 9 is
            ' left unmarked. Only a format that matches no fixed item reaches the final Else.
            Dim format As String = .SelFormat, j As Integer
            If .SelDifferent Then format = "diff"
            j = 9
            If Len(format) = 0 Then
                MenuRadioCheck(MenuDisps(0), True) : format = "diff"
            Else
                MenuRadioCheck(MenuDisps(0), False)
            End If
            For i = 1 To j - 1
                If format = MenuDisps(i).Text Then
                    MenuRadioCheck(MenuDisps(i), True) : format = "diff"
                Else
                    MenuRadioCheck(MenuDisps(i), False)
                End If
            Next
            If format = "diff" Then
                MenuRadioCheck(MenuDisps(j), False)
            Else
                ' A format outside the fixed list marks the custom item and stores the format in
                ' its Tag. For example, "0.000" with no matching item text ends up there, and
                ' MenuDisps_Last_Click offers it as the default text.
                MenuDisps(j).Tag = format : MenuRadioCheck(MenuDisps(j), True)
            End If
        End With
    End Sub
#End Region
#Region "Menu File"
    Private Sub MenuClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuClipboard.Click
        XSheet1.Paste(False, False)
    End Sub
    Private Sub MenuClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuClose.Click
        ' UnloadOnClose decides whether the menu disposes of the window or only hides it for
        ' reuse.
        If UnloadOnClose Then Me.Close() Else Me.Hide()
    End Sub
    Private Sub MenuCloseCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCloseCancel.Click
        ' Tag and Canceled both record the cancel before hiding, so code that inspects the hidden
        ' form can tell it was dismissed this way.
        Me.Tag = "Cancel" : Canceled = True : Me.Hide()
    End Sub
#End Region
#Region "Menu View"


    ''' <summary>
    ''' An empty SelColor is the choice that the color drop-down marks on item 0.
    ''' </summary>
    Private Sub MenuColors_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_0.Click
        XSheet1.SelColor = ""
    End Sub
    Private Sub MenuColors_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_1.Click
        XSheet1.SelColor = "BLACK"
    End Sub
    Private Sub MenuColors_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_2.Click
        XSheet1.SelColor = "RED"
    End Sub
    Private Sub MenuColors_3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_3.Click
        XSheet1.SelColor = "GREEN"
    End Sub
    Private Sub MenuColors_4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_4.Click
        XSheet1.SelColor = "BLUE"
    End Sub
    Private Sub MenuColors_5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_5.Click
        XSheet1.SelColor = "YELLOW"
    End Sub
    Private Sub MenuColors_6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_6.Click
        XSheet1.SelColor = "CYAN"
    End Sub
    Private Sub MenuColors_7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_7.Click
        XSheet1.SelColor = "MAGENTA"
    End Sub
    Private Sub MenuColors_8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_8.Click
        XSheet1.SelColor = "LGREEN"
    End Sub
    Private Sub MenuColors_9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_9.Click
        XSheet1.SelColor = "GRAY"
    End Sub
    ''' <summary>
    ''' frmColor is used through its shared instance. The transparent button is disabled only while
    ''' this dialog is open and is re-enabled before the result is checked.
    ''' </summary>
    Private Sub MenuColors_10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuColors_10.Click
        With frmColor
            .btnTransparentColor.Enabled = False
            Dim CurrentColor As Integer = ColorByName(XSheet1.SelColor)
            Dim Filled As Boolean = .ShowNoPos(CurrentColor, 0, "色の設定")
            .btnTransparentColor.Enabled = True
            ' The sheet color changes only when ShowNoPos reports a selection. In that case
            ' CurrentColor goes back through ColorToName, so the sheet stores a color name, not a
            ' number.
            If Filled Then XSheet1.SelColor = ColorToName(CurrentColor)
        End With
    End Sub
#End Region
#Region "Menu Modify"
    Private Sub MenuConversion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuConversion.Click
        Dim str As String
        ' NoReplace is on only for this one prompt and is turned off again right after GInputBox
        ' returns.
        frmInput.NoReplace = True
        str = Narrow(GInputBox(Nothing, _
        "セルの値をXとして、変換式を入力してください。<BR 2>" _
        & "平方根: Sqr(X)<BR>対数: Log(X)<BR>二乗: X^2<BR>など<BR 2>" _
        & "セルの数式を値に変換するには、変換式にXと入力してください。<BR 2>" _
        & "変換式の中で0から始まる行番号変数ROWと列番号変数COLを使用できます。", "", _
        pubConversion, "Sqr(X)", pubConversionCandidate, True))
        frmInput.NoReplace = False
        ' Empty input, such as a cancelled prompt, leaves both the remembered expression and the
        ' sheet unchanged.
        If Len(str) Then
            pubConversion = str
            XSheet1.Convert(str)
        End If
    End Sub
    Private Sub MenuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCopy.Click
        XSheet1.Copy(False)
    End Sub
    Private Sub MenuCopyAsValue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCopyAsValue.Click
        XSheet1.CopyAsValue()
    End Sub
    Private Sub MenuCulling_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCulling.Click
        Dim str As String
        str = Narrow(GInputBox(Nothing, _
        "行方向にデータを間引きます。<BR>" _
        & "残す点数を正の値、間引く点数を負の値として、間引きシーケンスを入力してください。<BR>" _
        & "50点読み飛ばして次の10点を残すことを繰り返すときは、「-50,10」のように指定します。", "", pubSheetCulling, _
        "-50,10", "", False))
        ' The sequence is remembered only when it is nonempty. The sign of each number decides
        ' whether that many rows are skipped or kept, for example "-50,10".
        If Len(str) Then pubSheetCulling = str : XSheet1.Cull(str)
    End Sub
    Private Sub MenuCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCut.Click
        XSheet1.Cut(False)
    End Sub
    Private Sub MenuDelCols_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDelCols.Click
        XSheet1.DeleteCols()
    End Sub
    Private Sub MenuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDelete.Click
        XSheet1.Delete(False)
    End Sub
    Private Sub MenuDelRows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDelRows.Click
        XSheet1.DeleteRows()
    End Sub

    Private Sub MenuDisps_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDisps_0.Click
        XSheet1.SelFormat = ""
    End Sub

    Private Sub MenuDisps_Last_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDisps_Last.Click
        Dim str As String = GInputBox(Nothing, _
        "表示形式を入力してください。", "", CStr(MenuDisps_Last.Tag), "", "", False)
        If Len(str) Then XSheet1.SelFormat = str
    End Sub

    Private Sub MenuDisps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDisps_1.Click, MenuDisps_2.Click, MenuDisps_3.Click, _
MenuDisps_4.Click, MenuDisps_5.Click, MenuDisps_6.Click, MenuDisps_7.Click, MenuDisps_8.Click
        XSheet1.SelFormat = DirectCast(sender, ToolStripMenuItem).Text
    End Sub
    Private Sub MenuExtract_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExtract.Click
        Dim nunis As String = Narrow(GInputBox(Nothing, _
        "現在選択されている列のデータ（主に時間軸）を使って、指定した値に最も近い行だけを抽出します。<BR>" _
        & "「5,10,20」と入力すると、選択された列データの中から「5,10,20」の各値に最も近い値を持つ行だけを抽出します。<BR>" _
        & "「初期値:増分:終了値」で抽出する値を指定することもできます。" _
        & "たとえば、「5:10:40」は現在選択されている列のデータを使って" _
        & "「5,15,25,35」の値に最も近い値を持つ行だけを抽出します。", "", pubSheetMenuExtract, "", "", False))
        ' Extract returns an error text on failure. That text is shown and the input is not
        ' remembered, so only a successful spec, such as "5:10:40", prefills the next prompt.
        If Len(nunis) Then
            Dim msg As String = XSheet1.Extract(nunis)
            If Len(msg) > 0 Then
                GMsgBox(msg, MsgBoxStyle.Exclamation) : Exit Sub
            End If
            pubSheetMenuExtract = nunis
        End If
    End Sub
    Private Sub MenuFormat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFormat.Click
        ' An empty XFuncStr means the sheet has no table format to edit. The user is offered the
        ' plain row and column resize instead.
        If Len(XFuncStr) = 0 Then
            frmMsgBox.SetHtmlHelp("tooltable#format")
            If GMsgBox( _
            "テーブルの様式はテーブルオブジェクトからワークシートを開いたときのみ有効です。<BR>" _
            & "行と列の数を変更しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Yes Then _
                DoSetRowCols()
            Exit Sub
        End If
        DoTableFormat(False)
    End Sub
    ''' <summary>
    ''' Fills the shared frmTableFormat from the sheet and notes the layout fields, then applies the
    ''' dialog's result only if it closes with OK. bNoReset skips the question about resetting
    ''' sizes.
    ''' </summary>
    Public Sub DoTableFormat(Optional ByVal bNoReset As Boolean = False)
        With frmTableFormat
            .txtRows.Text = CStr(XSheet1.RowCount)
            .txtCols.Text = CStr(XSheet1.ColCount)
            ' 新しいテーブル（XFuncStr が空）はダイアログにある様式（初めはフォームの既定値）で始める
            If Len(XFuncStr) > 0 Then .XFuncStr = XFuncStr
            '   リセット判定のため、ダイアログ上で変更される項目をキャプチャ
            Dim bLeftWidth As Boolean = .chkLeftWidth.Checked
            Dim strLeftWidth As String = .txtLeftWidth.Text
            Dim strMinWidth As String = .txtMinWidth.Text
            Dim bTopHeight As Boolean = .chkTopHeight.Checked
            Dim strTopHeight As String = .txtTopHeight.Text
            Dim bAutoWidth As Boolean = .chkAutoWidth.Checked
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim nRows As Integer, nCols As Integer, bReset As Boolean
                ' bReset is True when any width or height setting differs from its value before
                ' the dialog opened. A change only to the row or column count does not set it.
                If bLeftWidth <> .chkLeftWidth.Checked _
                    OrElse strLeftWidth <> .txtLeftWidth.Text _
                    OrElse strMinWidth <> .txtMinWidth.Text _
                    OrElse bTopHeight <> .chkTopHeight.Checked _
                    OrElse strTopHeight <> .txtTopHeight.Text _
                    OrElse bAutoWidth <> .chkAutoWidth.Checked Then bReset = True
                '   書式例枠削除時・初期化時(bNoReset=True)を除き、リセットするかチェックする
                If Not bNoReset AndAlso Not String.IsNullOrEmpty(YFuncStr) Then
                    ' Cancel drops the whole result: there is no resize and XFuncStr stays as it
                    ' was. Yes clears YFuncStr, and No keeps it.
                    If bReset Then
                        Select Case GMsgBox( _
                        "テーブルの行高と列幅をリセットしますか。", MsgBoxStyle.YesNoCancel)
                            Case MsgBoxResult.Cancel
                                Exit Sub
                            Case MsgBoxResult.Yes
                                YFuncStr = ""
                        End Select
                    End If
                End If
                ' The counts are evaluated as expressions and rounded by CInt2, so the text fields
                ' can hold more than plain digits.
                nRows = CInt2(Eval(.txtRows.Text).Real)
                nCols = CInt2(Eval(.txtCols.Text).Real)
                ' The sheet is resized only if one of the counts is above 1. For example, 1 row by
                ' 1 column leaves the current size as it is.
                If nRows > 1 Or nCols > 1 Then XSheet1.Resize_Renamed(nRows, nCols, False)
                ' The format is stored even for a table that started with an empty XFuncStr, so
                ' such a table takes on the dialog's format.
                XFuncStr = .XFuncStr
            End If
        End With
    End Sub
    Private ReadOnly Property MenuModeNWs(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            If Index = 1 Then
                MenuModeNWs = Me.MenuModeNWs_1
            Else
                MenuModeNWs = Me.MenuModeNWs_0
            End If
        End Get
    End Property
    Private Sub MenuModeNWs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuModeNWs_0.Click, MenuModeNWs_1.Click
        Dim Index As Integer
        ' The index comes from the sender's name: a name ending in "_1" selects mode 1, and any
        ' other selects mode 0. Both menu pairs share this rule.
        If VB.Right(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Name, 2) = "_1" Then Index = 1
        DoModeChange(Index)
    End Sub
    ''' <summary>
    ''' Asks for confirmation and then switches the sheet mode. Index 0 means numeric editing and 1
    ''' means worksheet editing. The menus are then updated from the sheet's actual mode, not from
    ''' the index requested.
    ''' </summary>
    Public Sub DoModeChange(ByVal Index As Integer)
        ' On Error Resume Next lets a failing statement be skipped, so the menu updates below
        ' still run after an error in the switch.
        On Error Resume Next
        frmMsgBox.SetHtmlHelp("wsoperator")
        If GMsgBox( _
 "<blue>[数値データ編集]</col>モードは大量の数値データを編集するのに適しています。<BR 2>" _
& "<blue>[ワークシート編集]</col>モードではテキストデータの編集やワークシート関数が使えますが、大量のデータを扱うと処理速度が低下します。<BR 3>" _
& "<blue>[" & Choose(Index + 1, "数値データ編集", "ワークシート編集") & "]</col>モードに切り替えます。", _
        MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
        With XSheet1
            ' Numeric mode is set only when the sheet is in text mode. Table mode is set unless
            ' TextMode and TableMode are both already True.
            If Index = 0 Then
                If .TextMode Then .SetNumericMode()
            Else
                If Not (.TextMode = True And .TableMode = True) Then .SetTableMode()
            End If
            MenuModes(0).Checked = Not .TableMode : MenuModes(1).Checked = .TableMode
            MenuModeNWs(0).Checked = Not .TableMode : MenuModeNWs(1).Checked = .TableMode
        End With
        ' The menus are read back from XSheet1.TableMode, so they show the real mode even if the
        ' switch did not happen.
        Dim bTableMode As Boolean = MenuModes(1).Checked
        MenuCellFormat.Visible = bTableMode
        MenuCopyAsValue.Visible = bTableMode
        MenuCopyAsColValue.Visible = bTableMode
        MenuCopyAsRowValue.Visible = bTableMode
        MenuCopyExcgValue.Visible = bTableMode
        MenuCopyBarValue.Visible = bTableMode
        ' In table mode, the labels of the two-edge copy items say that values are copied.
        If bTableMode Then
            MenuCopyBothRowsValue.Text = "上端と下端の2行の値をコピー(&D)"
            MenuCopyBothColsValue.Text = "左端と右端の2列の値をコピー(&B)"
        Else
            MenuCopyBothRowsValue.Text = "上端と下端の2行をコピー(&D)"
            MenuCopyBothColsValue.Text = "左端と右端の2列をコピー(&B)"
        End If
    End Sub
#End Region
#Region "Menu Parts"
    Private Sub MenuModes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuModes_0.Click, MenuModes_1.Click
        Dim Index As Integer
        If VB.Right(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Name, 2) = "_1" Then Index = 1
        DoModeChange(Index)
    End Sub
    Private Sub MenuSelData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSelData.Click
        Dim str As String
        str = Narrow(GInputBox(Nothing, _
        "データを行方向に切り出します。<BR>" _
& "1行目を1として、切り出す範囲をカンマで区切って入力してください。<BR>" _
& "終点を指定しないと最後の行まで切り出します。<BR 2>" _
& "「11,100」と入力すると、11行目から100行目までの90行を切り出します。", "", pubSheetSelData, _
        "11,100", "", False))
        If Len(str) Then pubSheetSelData = str : XSheet1.SelData(str)
    End Sub
#End Region
#Region "Menu Edit"
    Private Sub MenuEdit_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEdit.DropDownOpening
        ' Paste and the other paste items are enabled only while the clipboard holds text.
        MenuPaste.Enabled = My.Computer.Clipboard.ContainsText()
        MenuOtherPaste.Enabled = MenuPaste.Enabled
        Dim i1 As Integer, j1 As Integer, i2 As Integer, j2 As Integer
        ' The corners of the current range decide which two-edge copies make sense. Each is
        ' enabled only when the range covers more than one index in its direction.
        XSheet1.GetRange(i1, j1, i2, j2, False)
        MenuCopyBothColsValue.Enabled = i1 <> i2
        MenuCopyBothRowsValue.Enabled = j1 <> j2
        ' The link item depends on pubRange having been set somewhere else.
        MenuLinkRange.Enabled = pubRange IsNot Nothing
    End Sub
    Private Sub MenuExchange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExchange.Click
        XSheet1.SwapRowCol()
    End Sub
    Private Sub MenuLeaveSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuLeaveSelect.Click
        XSheet1.LeaveSelect()
    End Sub
    Private Sub MenuMarks_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMarks_0.Click
        XSheet1.Value = ""
    End Sub
    Private Sub MenuMarks_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMarks_1.Click
        XSheet1.Value = "<Times>*"
    End Sub
    Private Sub MenuMarks_2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMarks_2.Click
        XSheet1.Value = "<Times><0x86>"
    End Sub
    Private Sub MenuMarks_3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuMarks_3.Click
        XSheet1.Value = "<Times><0x87>"
    End Sub
    Private Sub MenuModify_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuModify.DropDownOpening
        MenuClipboard.Enabled = My.Computer.Clipboard.ContainsText()
        ' CanDeleteColRow returns bit flags: 1 enables column delete and 2 enables row delete. For
        ' example, d = 3 enables both, and d = 2 enables rows only.
        Dim d As Integer = XSheet1.CanDeleteColRow()
        MenuDelCols.Enabled = (d And 1) > 0
        MenuDelRows.Enabled = (d And 2) > 0
    End Sub
#End Region
#Region "Operation"
    ''' <summary>
    ''' The defaults give a 100-row by 10-column sheet.
    ''' </summary>
    Public Sub NewSheet(Optional ByVal nNewRows As Integer = 100, Optional ByVal nNewCols As Integer = 10)
        XSheet1.Clear(nNewRows, nNewCols, False)
    End Sub
    Private Sub MenuNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuNew.Click
        Dim str As String, i As Integer
        ' The prompt asks for series first and then points. So Clear, which takes rows first, gets
        ' the two numbers swapped: "3,10" makes 10 rows and 3 columns.
        str = StrConv(GInputBox(Nothing, _
        "新規作成するデータシートの系列数とデータ点数（行数）をカンマで区切って入力してください。", "データシート", _
        "3,10", "", "", False), VbStrConv.Narrow)
        str = Trim(str)
        i = InStr(str, ",")
        ' Input without a comma, including a cancelled prompt, does nothing. A side that is not
        ' numeric reads as 0 through Val.
        If i Then XSheet1.Clear(CInt2(Val(Mid$(str, i + 1))), CInt2(Val(VB.Left(str, i - 1))), True)
    End Sub
    Private Sub MenuPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPaste.Click
        XSheet1.Paste(False, False)
    End Sub
    Private Sub MenuResampling_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuResampling.Click
        Dim npt As Integer
        ' The count is evaluated as an expression and rounded. A result of zero does nothing and
        ' keeps the previous remembered count.
        npt = CInt2(Eval(Narrow(GInputBox(Nothing, _
        "データを行方向に区間平均してリサンプリングします。<BR>" _
        & "リサンプリングの点数を入力してください。<BR 2>" _
& "処理点数が10のときは、先頭から10点ずつデータを平均して新しいデータ点とします。", "", pubSheetResampling, _
        "10", "", False))).Real)
        If npt Then pubSheetResampling = CStr(npt) : XSheet1.Resample(npt)
    End Sub
    Private Sub MenuSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSelectAll.Click
        XSheet1.SelectAll()
    End Sub
    Private Sub MenuSetRowCols_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSetRowCols.Click
        DoSetRowCols()
    End Sub
    ''' <summary>
    ''' Reads "rows, cols" from the user, with the current size as the default. Input with no comma
    ''' changes only the row count. For example, "50" gives 50 rows and keeps the current column
    ''' count.
    ''' </summary>
    Private Sub DoSetRowCols()
        Dim str As String, i As Integer, n1 As Integer, n2 As Integer
        With XSheet1
            str = Narrow(GInputBox(Nothing, _
            "行数と列数をカンマで区切って入力してください。", "", .RowCount & ", " & .ColCount, "", "", False))
            If Len(str) Then
                i = InStr(str, ",")
                If i > 0 Then
                    n1 = CInt2(Eval(VB.Left(str, i - 1)).Real)
                    n2 = CInt2(Eval(Mid$(str, i + 1)).Real)
                Else
                    n1 = CInt2(Eval(str).Real) : n2 = .ColCount
                End If
                ' Counts below 1 are rejected with a message before the sheet is resized.
                If n1 < 1 Or n2 < 1 Then
                    GMsgBox("行数と列数は1以上で設定してください。", MsgBoxStyle.Information) : Exit Sub
                End If
                .Resize_Renamed(n1, n2, False)
            End If
        End With
    End Sub
    ''' <summary>
    ''' After any size change the status panel shows rows×columns, for example "100×10", and the
    ''' statistics are recomputed.
    ''' </summary>
    Private Sub XSheet1_RowColCountChange(ByVal Sender As Object, ByVal e As System.EventArgs) Handles XSheet1.RowColCountChange
        Dim str As String = CStr(XSheet1.RowCount) & "×" & XSheet1.ColCount
        pnlSheetSize.Text = str
        UpdateStatusStat()
    End Sub
    ''' <summary>
    ''' Recomputes statistics only when at least one statistic panel is enabled, and updates only
    ''' the enabled panels. Values are shown as Single, which gives shorter text. Any exception from
    ''' the calculation is caught and ignored, and the panels keep their old values.
    ''' </summary>
    Private Sub UpdateStatusStat()
        Try
            If bStatusSum OrElse bStatusMean OrElse bStatusMin OrElse bStatusMax Then
                ' Panels change only when CalcStat returns True, so a failed calculation leaves
                ' the previous numbers on screen.
                If XSheet1.CalcStat(False, 0, 0, 0, 0) Then
                    If bStatusSum Then pnlSum.Text = CStr(CSng(XSheet1.StatSum))
                    If bStatusMean Then pnlMean.Text = CStr(CSng(XSheet1.StatMean))
                    If bStatusMin Then pnlMin.Text = CStr(CSng(XSheet1.StatMin))
                    If bStatusMax Then pnlMax.Text = CStr(CSng(XSheet1.StatMax))
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region
End Class
