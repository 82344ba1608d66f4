' Handles main-form menu commands that restyle figures on the current page, set or suspend echo
' (repeated drawing) on selected figures, load or paste data, and strip link formulas from linked
' lines. Each editing command records an undo step with SetUndo(Nothing) before changing anything,
' then sets bEditFlag and calls Redraw(False). The echo commands write settings to each selected
' figure's MfHead, and the Operated flag, reset by ClearOperation, limits that to one write per
' head. Paste reads the `|`-separated pubCopySource and compares clipboard cells with the source
' table to choose between a linked paste and a normal paste.
Option Strict Off
Option Explicit On

Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
#Region " ïœêîíËã` "
#End Region
    ''' <summary>
    ''' Replaces one style value with another on the selected figures, or on every figure of the
    ''' page when nothing is selected. Index 0 of each dialog control holds the "from" value and
    ''' index 1 the "to" value. For each checked category, pList collects figures matching "from",
    ''' and pList2 collects figures matching "to" when exchange is checked. Both lists are filled
    ''' before any figure is changed, so exchanging red and blue turns red figures blue and blue
    ''' figures red. If a list were built after the other was applied, the recolored figures would
    ''' be caught again and flipped back.
    ''' </summary>
    Private Sub DoMenuAttributes()
        Dim mfChild As MfMake
        Dim iW, iEcho As Integer
        Dim rW, rEcho As Single
        Dim bChanged, bAllFlag As Boolean
        Dim pList As MfPageObj
        Dim pList2 As MfPageObj
        Dim ret As System.Windows.Forms.DialogResult
        '
        If AnySelection() = False Then
            ' AnySelection is read before FullSelection runs, so the "whole page" choice reflects
            ' the user's selection when the command started.
            bAllFlag = True
        End If
        With frmChgColor
            If MfActive Is Nothing = False Then
                ' Pre-fills only the "from" slots with the active figure's values; the "to" slots
                ' keep whatever the dialog last held.
                .colLine(0).Color = MfActive.LineColor
                .colFill(0).Color = MfActive.FillColor
                .colBack(0).Color = MfActive.BkColor
                .colText(0).Color = MfActive.TextColor
                .cmbLW(0).Text = MfActive.LineWidth
            End If
            ret = .ShowDialog
            ' Any result other than OK returns before the undo step, so cancelling leaves no undo
            ' entry and no changes.
            If ret <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' The undo snapshot must be taken before the first property is written below.
            SetUndo(Nothing)
            FullSelection()
            If .chkLine.Checked Then
                iW = .colLine(0).Color
                iEcho = .colLine(1).Color
                pList = New MfPageObj
                ' A transparent "from" matches invisible lines of any color. A colored "from"
                ' matches only visible lines, so an invisible line with a leftover LineColor equal
                ' to iW is not picked up.
                If .colLine(0).Transparent Then
                    For Each mfChild In MfCollection(MfPage)
                        If mfChild.SelectedRelatives() Or bAllFlag Then
                            If mfChild.LineStyle = LineStyleConstants.Invisible Then
                                pList.Add(mfChild, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Next
                Else
                    For Each mfChild In MfCollection(MfPage)
                        If mfChild.SelectedRelatives() Or bAllFlag Then
                            If mfChild.LineColor = iW And mfChild.LineStyle <> LineStyleConstants.Invisible Then
                                pList.Add(mfChild, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Next
                End If
                If .chkExgLine.Checked Then
                    pList2 = New MfPageObj
                    If .colLine(1).Transparent Then
                        For Each mfChild In MfCollection(MfPage)
                            If mfChild.SelectedRelatives() Or bAllFlag Then
                                If mfChild.LineStyle = LineStyleConstants.Invisible Then
                                    pList2.Add(mfChild, Nothing, Nothing, Nothing)
                                End If
                            End If
                        Next
                    Else
                        For Each mfChild In MfCollection(MfPage)
                            If mfChild.SelectedRelatives() Or bAllFlag Then
                                If mfChild.LineColor = iEcho And mfChild.LineStyle <> LineStyleConstants.Invisible Then
                                    pList2.Add(mfChild, Nothing, Nothing, Nothing)
                                End If
                            End If
                        Next
                    End If
                    If pList2.Count > 0 Then
                        bChanged = True
                        For Each mfChild In pList2
                            ' Exchanged figures receive the "from" state. A transparent "from"
                            ' hides their line; otherwise a hidden line becomes solid in color iW,
                            ' and a visible line just takes color iW.
                            If .colLine(0).Transparent Then
                                mfChild.LineStyle = LineStyleConstants.Invisible
                            Else
                                If mfChild.LineStyle = LineStyleConstants.Invisible Then
                                    mfChild.LineStyle = LineStyleConstants.Solid
                                    mfChild.LineColor = iW
                                Else
                                    mfChild.LineColor = iW
                                End If
                            End If
                        Next
                    End If
                End If
                ' pList was filled before pList2 was applied, so figures just changed by the
                ' exchange are not changed a second time here.
                If pList.Count > 0 Then
                    bChanged = True
                    For Each mfChild In pList
                        ' Mirrors the exchange loop with the "to" slot: a transparent "to" hides
                        ' the line, and otherwise the line is shown solid in iEcho.
                        If .colLine(1).Transparent Then
                            mfChild.LineStyle = LineStyleConstants.Invisible
                        Else
                            If mfChild.LineStyle = LineStyleConstants.Invisible Then
                                mfChild.LineStyle = LineStyleConstants.Solid
                                mfChild.LineColor = iEcho
                            Else
                                mfChild.LineColor = iEcho
                            End If

                        End If
                    Next
                End If
            End If
            If .chkFill.Checked Then
                iW = .colFill(0).Color
                iEcho = .colFill(1).Color
                pList = New MfPageObj
                ' Fill follows the same pattern as line: transparence is FillStyle FSTransparent,
                ' and a colored match ignores figures whose fill is transparent.
                If .colFill(0).Transparent Then
                    For Each mfChild In MfCollection(MfPage)
                        If mfChild.SelectedRelatives() Or bAllFlag Then
                            If mfChild.FillStyle = FillStyleConstants.FSTransparent Then
                                pList.Add(mfChild, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Next
                Else
                    For Each mfChild In MfCollection(MfPage)
                        If mfChild.SelectedRelatives() Or bAllFlag Then
                            If mfChild.FillColor = iW And mfChild.FillStyle <> FillStyleConstants.FSTransparent Then
                                pList.Add(mfChild, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Next
                End If
                If .chkExgFill.Checked Then
                    pList2 = New MfPageObj
                    If .colFill(1).Transparent Then
                        For Each mfChild In MfCollection(MfPage)
                            If mfChild.SelectedRelatives() Or bAllFlag Then
                                If mfChild.FillStyle = FillStyleConstants.FSTransparent Then
                                    pList2.Add(mfChild, Nothing, Nothing, Nothing)
                                End If
                            End If
                        Next
                    Else
                        For Each mfChild In MfCollection(MfPage)
                            If mfChild.SelectedRelatives() Or bAllFlag Then
                                If mfChild.FillColor = iEcho And mfChild.FillStyle <> FillStyleConstants.FSTransparent Then
                                    pList2.Add(mfChild, Nothing, Nothing, Nothing)
                                End If
                            End If
                        Next
                    End If
                    If pList2.Count > 0 Then
                        bChanged = True
                        For Each mfChild In pList2
                            ' An exchanged figure with a transparent fill becomes FSSolid when it
                            ' receives a real color, so the new color is actually painted.
                            If .colFill(0).Transparent Then
                                mfChild.FillStyle = FillStyleConstants.FSTransparent
                            Else
                                If mfChild.FillStyle = FillStyleConstants.FSTransparent Then
                                    mfChild.FillStyle = FillStyleConstants.FSSolid
                                    mfChild.FillColor = iW
                                Else
                                    mfChild.FillColor = iW
                                End If
                            End If
                        Next
                    End If
                End If
                If pList.Count > 0 Then
                    bChanged = True
                    For Each mfChild In pList
                        If .colFill(1).Transparent Then
                            mfChild.FillStyle = FillStyleConstants.FSTransparent
                        Else
                            If mfChild.FillStyle = FillStyleConstants.FSTransparent Then
                                mfChild.FillStyle = FillStyleConstants.FSSolid
                                mfChild.FillColor = iEcho
                            Else
                                mfChild.FillColor = iEcho
                            End If
                        End If
                    Next
                End If
            End If

            If .chkBack.Checked Then
                iW = .colBack(0).Color
                iEcho = .colBack(1).Color
                pList = New MfPageObj
                ' Background transparence is tracked by BkMode rather than a style, and a color
                ' match also requires BKM_OPAQUE.
                If .colBack(0).Transparent Then
                    For Each mfChild In MfCollection(MfPage)
                        If mfChild.SelectedRelatives() Or bAllFlag Then
                            If mfChild.BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT Then
                                pList.Add(mfChild, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Next
                Else
                    For Each mfChild In MfCollection(MfPage)
                        If mfChild.SelectedRelatives() Or bAllFlag Then
                            If mfChild.BkMode = MfMake.BkModeConstants.BKM_OPAQUE And mfChild.BkColor = iW Then
                                pList.Add(mfChild, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Next
                End If
                If .chkExgBack.Checked Then
                    pList2 = New MfPageObj
                    If .colBack(1).Transparent Then
                        For Each mfChild In MfCollection(MfPage)
                            If mfChild.SelectedRelatives() Or bAllFlag Then
                                If mfChild.BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT Then
                                    pList2.Add(mfChild, Nothing, Nothing, Nothing)
                                End If
                            End If
                        Next
                    Else
                        For Each mfChild In MfCollection(MfPage)
                            If mfChild.SelectedRelatives() Or bAllFlag Then
                                If mfChild.BkMode = MfMake.BkModeConstants.BKM_OPAQUE And mfChild.BkColor = iEcho Then
                                    pList2.Add(mfChild, Nothing, Nothing, Nothing)
                                End If
                            End If
                        Next
                    End If
                    If pList2.Count > 0 Then
                        bChanged = True
                        For Each mfChild In pList2
                            If .colBack(0).Transparent Then
                                mfChild.BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                            Else
                                ' Switching to a colored background always sets BkMode to opaque
                                ' as well, because BkColor alone has no effect while the mode is
                                ' transparent.
                                mfChild.BkMode = MfMake.BkModeConstants.BKM_OPAQUE
                                mfChild.BkColor = iW
                            End If

                        Next
                    End If
                End If
                If pList.Count > 0 Then
                    bChanged = True
                    For Each mfChild In pList
                        If .colBack(1).Transparent Then
                            mfChild.BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                        Else
                            mfChild.BkMode = MfMake.BkModeConstants.BKM_OPAQUE
                            mfChild.BkColor = iEcho
                        End If
                    Next
                End If
            End If
            ' Text color has no transparent option, so both lists compare TextColor directly.
            If .chkText.Checked Then
                iW = .colText(0).Color
                iEcho = .colText(1).Color
                pList = New MfPageObj
                For Each mfChild In MfCollection(MfPage)
                    If mfChild.SelectedRelatives() Or bAllFlag Then
                        If mfChild.TextColor = iW Then
                            pList.Add(mfChild, Nothing, Nothing, Nothing)
                        End If
                    End If
                Next
                If .chkExgText.Checked Then
                    pList2 = New MfPageObj
                    For Each mfChild In MfCollection(MfPage)
                        If mfChild.SelectedRelatives() Or bAllFlag Then
                            If mfChild.TextColor = iEcho Then
                                pList2.Add(mfChild, Nothing, Nothing, Nothing)
                            End If
                        End If
                    Next
                    If pList2.Count > 0 Then
                        bChanged = True
                        For Each mfChild In pList2
                            mfChild.TextColor = iW
                        Next
                    End If
                End If
                If pList.Count > 0 Then
                    bChanged = True
                    For Each mfChild In pList
                        mfChild.TextColor = iEcho
                    Next
                End If
            End If
            ' Line width has no exchange mode. Both entries go through Eval, and the match is
            ' exact Single equality: with "0.5" and "1", only widths of exactly 0.5 become 1.
            If .chkLineWidth.Checked Then
                rW = CSng(Eval(.cmbLW(0).Text).Real)
                rEcho = CSng(Eval(.cmbLW(1).Text).Real)
                For Each mfChild In MfCollection(MfPage)
                    If mfChild.SelectedRelatives() Or bAllFlag Then
                        If mfChild.LineWidth = rW Then
                            mfChild.LineWidth = rEcho
                            ' bChanged is set only when at least one width actually matched.
                            bChanged = True
                        End If
                    End If
                Next
            End If

            ' After any change, selected groups whose FundType is "draw" are rebuilt with
            ' UpdateDrawPlot, so their plots reflect the new styles.
            If bChanged Then
                For Each mfChild In MfCollection(MfPage)

                    If mfChild.SelectedRelatives() Then
                        If mfChild.FigType = FigTypeConstants.FIG_GROUP Then
                            If mfChild.FundType = "draw" Then
                                UpdateDrawPlot(mfChild, True)
                            End If
                        End If
                    End If
                Next
                ' Set only when something changed, so a swap that matched nothing does not mark
                ' the document as edited.
                bEditFlag = True
            End If
        End With
        ' The cursor is restored and the page redrawn on every path past the dialog, including
        ' when nothing matched.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Redraw(False)
    End Sub

    ''' <summary>
    ''' With On Error Resume Next here, an error raised inside DoMenuAttributes resumes at the next
    ''' statement, so EndMenu still runs.
    ''' </summary>
    Private Sub MenuSetStyles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSetStyles.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        DoMenuAttributes()
        EndMenu()
    End Sub
    ''' <summary>
    ''' Opens the echo dialog pre-filled from the active figure's head and writes the entered
    ''' settings to the head of every selected figure. EchoSizeMode packs several choices into bits:
    ''' bit 1 is the size-mode check, 2/4/8 give X alignment indexes 1–3, and 16/32/64 give Y
    ''' alignment indexes 1–3.
    ''' </summary>
    Private Sub DoMenuEcho()
        Dim mfObj As MfMake
        Dim mfChild As MfMake
        Dim iMode As Integer
        ' Echo needs an active figure; without one, the command only shows an information box with
        ' its help topic.
        If MfActive Is Nothing Then
            frmMsgBox.SetHtmlHelp("echo")
            GMsgBox("このコマンドは選択した図形を繰り返して描きます。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        CenterAlign(frmEcho, DLG_VERTPOS.DVP_Center)
        With frmEcho
            mfObj = MfActive.MfHead
            ' A zero count leaves the dialog at its previous values. A negative count, as left by
            ' DoMenuEchoClear, still pre-fills the dialog and is shown with Abs.
            If mfObj.EchoNumEchos Then
                .txtNumEcho.Text = Abs(mfObj.EchoNumEchos)
                ' Masks out the X alignment bits; if none or more than one of them is set, Case
                ' Else falls back to index 0. For example, mode 21 And 14 gives 4, which selects
                ' index 2.
                Select Case (mfObj.EchoSizeMode And (4 Or 8 Or 2))
                    Case 2
                        .cmbAlignX.SelectedIndex = 1
                    Case 4
                        .cmbAlignX.SelectedIndex = 2
                    Case 8
                        .cmbAlignX.SelectedIndex = 3
                    Case Else
                        .cmbAlignX.SelectedIndex = 0
                End Select
                .txtShiftX.Text = mfObj.EchoX
                ' Same decoding for Y: mode 21 And 112 gives 16, so index 1 is selected.
                Select Case mfObj.EchoSizeMode And (16 Or 32 Or 64)
                    Case 16
                        .cmbAlignY.SelectedIndex = 1
                    Case 32
                        .cmbAlignY.SelectedIndex = 2
                    Case 64
                        .cmbAlignY.SelectedIndex = 3
                    Case Else
                        .cmbAlignY.SelectedIndex = 0
                End Select
                .txtShiftY.Text = mfObj.EchoY
                .SetEnabled()
                .txtShiftSize.Text = mfObj.EchoSize
                .txtShiftRed.Text = mfObj.EchoRed
                .txtShiftGreen.Text = mfObj.EchoGreen
                .txtShiftBlue.Text = mfObj.EchoBlue
                .chkSizeMode.Checked = (mfObj.EchoSizeMode And 1) <> 0
                .optLineMode(mfObj.EchoLineMode).Checked = True
                .chkBkEcho.Checked = mfObj.EchoBackword
            End If
            ' Any result other than Cancel applies the settings.
            If .ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
                SetUndo(Nothing)
                ' Operated marks heads already written in this pass, so a head shared by several
                ' selected figures is updated only once.
                ClearOperation()
                For Each mfChild In MfCollection(MfPage)
                    If mfChild.Selected Then
                        mfObj = mfChild.MfHead
                        If mfObj.Operated = False Then
                            mfObj.Operated = True
                            ' Every numeric field is run through Eval, so expressions are accepted
                            ' as well as plain numbers.
                            mfObj.EchoNumEchos = CInt2(Eval(.txtNumEcho.Text).Real)
                            mfObj.EchoX = CSng(Eval(.txtShiftX.Text).Real)
                            mfObj.EchoY = CSng(Eval(.txtShiftY.Text).Real)
                            mfObj.EchoSize = CSng(Eval(.txtShiftSize.Text).Real)
                            mfObj.EchoRed = CSng(Eval(.txtShiftRed.Text).Real)
                            mfObj.EchoGreen = CSng(Eval(.txtShiftGreen.Text).Real)
                            mfObj.EchoBlue = CSng(Eval(.txtShiftBlue.Text).Real)
                            mfObj.EchoBackword = .chkBkEcho.Checked

                            iMode = 0
                            If .chkSizeMode.Checked Then
                                iMode = 1
                            End If
                            ' Encodes the X index as a power of two: indexes 1, 2 and 3 give 2, 4
                            ' and 8. Index 0 adds nothing.
                            If (.cmbAlignX.SelectedIndex > 0) Then
                                iMode = iMode + CInt2(2 ^ .cmbAlignX.SelectedIndex)
                            End If
                            If (.cmbAlignY.SelectedIndex > 0) Then
                                ' The Y index uses the same power shifted by 8: indexes 1, 2 and 3
                                ' give 16, 32 and 64. For example, size mode checked, X index 2
                                ' and Y index 1 give 1 + 4 + 16 = 21, which the decoding above
                                ' reads back.
                                iMode = iMode + CInt2(2 ^ .cmbAlignY.SelectedIndex) * 8
                            End If
                            mfObj.EchoSizeMode = iMode
                            ' If no line-mode option is checked, EchoLineMode keeps its previous
                            ' value.
                            If .optLineMode(0).Checked Then
                                mfObj.EchoLineMode = 0
                            End If
                            If .optLineMode(1).Checked Then
                                mfObj.EchoLineMode = 1
                            End If
                            If .optLineMode(2).Checked Then
                                mfObj.EchoLineMode = 2
                            End If
                            If .optLineMode(3).Checked Then
                                mfObj.EchoLineMode = 3
                            End If
                        End If
                    End If
                Next
                Redraw(False)
                bEditFlag = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Turns off echo on the selected figures while keeping their settings. The first pass checks
    ''' whether any selected top-level figure has a positive echo count. If none does, nothing is
    ''' recorded or redrawn.
    ''' </summary>
    Private Sub DoMenuEchoClear()
        Dim mfChild As MfMake
        Dim mfObj As MfMake
        Dim ex As Boolean
        For Each mfChild In MfCollection(MfPage)
            If mfChild.Selected And mfChild.NoParent Then
                If mfChild.EchoNumEchos > 0 Then
                    ex = True
                    Exit For
                End If
            End If
        Next
        If ex Then
            SetUndo(Nothing)
            ClearOperation()
            For Each mfChild In MfCollection(MfPage)
                If mfChild.Selected Then
                    mfObj = mfChild.MfHead
                    If mfObj.Operated = False Then
                        mfObj.Operated = True
                        ' Negating the magnitude keeps the count for later re-use: 5 becomes -5,
                        ' and -5 stays -5. DoMenuEcho can still show the count through Abs.
                        mfObj.EchoNumEchos = -Abs(mfObj.EchoNumEchos)
                    End If
                End If
            Next
            Redraw(False)
            bEditFlag = True
        End If
    End Sub

    Private Sub MenuEchoSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEchoSettings.Click
        ' Each menu handler sets pubDialogTitle before running the command, then calls EndMenu
        ' even if the command raised an error.
        pubDialogTitle = "エコーの設定"
        On Error Resume Next
        DoMenuEcho()
        EndMenu()
    End Sub
    Private Sub MenuEchoClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEchoClear.Click
        pubDialogTitle = "エコーの解除"
        On Error Resume Next
        DoMenuEchoClear()
        EndMenu()
    End Sub

    Private Sub MenuData_Load_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuData_Load.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        ' Argument 0 selects the load path of DoMenuLineReadSub; the paste handler passes 1.
        DoMenuLineReadSub(0)
        ' The temporary point references are released after each data command.
        ptsTemp = Nothing : pteTemp = Nothing
        EndMenu()
    End Sub
    ''' <summary>
    ''' Pastes clipboard data. When the copied cells came from a table on this page and still match
    ''' it, the user may choose a linked paste instead of a normal one.
    ''' </summary>
    Private Sub MenuData_Paste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuData_Paste.Click
        On Error Resume Next
        ' Static values keep the paste choice between calls. While nNoConfLinkPaste is nonzero,
        ' the stored nLinkPasteChoice answer is reused without asking. Once nLinkPasteChoice is 1,
        ' every later paste skips the link check and pastes normally.
        Static nNoConfLinkPaste, nLinkPasteChoice As Integer
        Dim sArray() As String
        Dim oldnClips As Integer
        Dim intTemp As Integer
        Dim lngTemp As Integer
        Dim oldifrm As Integer
        Dim rObj As MfMake
        Dim oldClips(,) As String
        Dim sClip As String
        Dim i, j, iFirst, iLast, iBottom, iTop As Integer
        Dim bFlag, bError As Boolean
        ' While bDrawFlag is set, this command scrolls with ScrollUpDown(1) instead of pasting.
        If bDrawFlag Then
            ScrollUpDown(1)
        Else
            pubDialogTitle = GetMenuName(sender)
            If nLinkPasteChoice = 1 Then
                DoMenuLineReadSub(1)
                ptsTemp = Nothing : pteTemp = Nothing
                EndMenu()
            Else
                ' pubCopySource holds page, source object key, first column, top row, last column
                ' and bottom row, separated by `|`. The link check runs only when the copy came
                ' from the current page and the object still exists.
                If Len(pubCopySource) > 0 Then
                    sArray = Split(pubCopySource, "|")
                    If Val(sArray(0)) = MfPage Then
                        AnalyzeClipboard(oldnClips, oldifrm, oldClips)
                        rObj = MfCollection(MfPage).Item(sArray(1))
                        If Not rObj Is Nothing Then
                            frmSheet.xs.TableMode = True
                            GetTableData(rObj, intTemp, lngTemp, frmSheet.xs)
                            iFirst = CInt2(sArray(2))
                            iTop = CInt2(sArray(3))
                            iLast = CInt2(sArray(4))
                            iBottom = CInt2(sArray(5))
                            bFlag = True
                            ' The clipboard block must fit inside the recorded range. For example,
                            ' iFirst 2 with oldifrm 3 columns uses columns 2–4, so iLast must be
                            ' at least 4. The same rule applies to rows with iTop and oldnClips.
                            If (iFirst + oldifrm - 1 > iLast) Then
                                bFlag = False
                            End If
                            If (iTop + oldnClips - 1 > iBottom) Then
                                bFlag = False
                            End If
                            ' A single row or single column is never offered as a linked paste.
                            If oldifrm = 1 Or oldnClips = 1 Then bFlag = False
                            If bFlag Then
                                With frmSheet.xs
                                    For i = 0 To oldnClips - 1
                                        For j = 0 To oldifrm - 1
                                            ' Empty clipboard cells are skipped. Each filled cell
                                            ' is compared with the table cell at the same offset
                                            ' after both are rounded to Single, so small
                                            ' formatting differences still count as a match.
                                            If Len(oldClips(i, j)) > 0 Then
                                                Dim re As Double
                                                re = Eval(oldClips(i, j)).Real
                                                ' A clipboard cell that fails to evaluate stops the
                                                ' whole paste: bError ends both loops and the sub
                                                ' exits after the sheet is cleared.
                                                If EvalError() Then
                                                    bError = True
                                                    Exit For
                                                End If
                                                sClip = .CellTextEx(iTop + i, iFirst + j, True)
                                                If CSng(re) <> CSng(Eval(sClip).Real) Then
                                                    bFlag = False : Exit For
                                                End If
                                            End If
                                        Next
                                        ' The inner Exit For leaves only the column loop, so the
                                        ' row loop has to check the flags itself.
                                        If bError Or Not bFlag Then
                                            Exit For
                                        End If
                                    Next
                                    ' The sheet is cleared whether or not the comparison
                                    ' succeeded, because it was loaded only for this check.
                                    .Clear(1, 1, False)
                                End With
                                If bError Then Exit Sub
                            End If
                            If bFlag Then
                                If nNoConfLinkPaste = 0 Then
                                    frmChoose.SetHtmlHelp("linkpaste")
                                    nLinkPasteChoice = ChooseBoxCheck("データの貼り付け", "", nNoConfLinkPaste, "テーブルからリンク貼り付け(&K)*", "通常の貼り付け(&D)", "キャンセル#")
                                End If
                                ' Choice 0 pastes as a linked line and choice 1 as a normal paste.
                                ' Any other choice cancels and resets nNoConfLinkPaste, so the
                                ' question is asked again next time.
                                If nLinkPasteChoice = 0 Then
                                    DoMenuLinkedLine()
                                ElseIf nLinkPasteChoice = 1 Then
                                    DoMenuLineReadSub(1)
                                Else
                                    nNoConfLinkPaste = 0
                                End If
                                ptsTemp = Nothing : pteTemp = Nothing
                                EndMenu()
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' The fallback normal paste is used when the copy source is absent, from another
                ' page, no longer present, or does not match the table.
                DoMenuLineReadSub(1)
                ptsTemp = Nothing : pteTemp = Nothing
                EndMenu()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pastes a tab-separated clipboard block across selected axes. It requires every selected
    ''' top-level figure to be an "axis" group and at least two of them; otherwise it returns False.
    ''' It also returns False when the clipboard has no tab followed later by a line break.
    ''' </summary>
    Private Function PasteToAxes() As Boolean
        Dim bError As Boolean
        Dim mfObj As MfMake
        Dim oPage As New MfPageObj
        For Each mfObj In MfCollection(MfPage)
            If mfObj.NoParent And mfObj.Selected Then
                If mfObj.FigType = FigTypeConstants.FIG_GROUP Then
                    If mfObj.FundType = "axis" Then
                        oPage.Add(mfObj, Nothing, Nothing, Nothing)
                    Else
                        bError = True : Exit For
                    End If
                Else
                    bError = True : Exit For
                End If
            End If
        Next
        Dim n As Integer = oPage.Count
        If bError Or n < 2 Then
            PasteToAxes = False : Exit Function
        End If
        Dim s As String = Clipboard.GetText
        Dim ss() As String
        Dim i, j As Integer
        If s Like "*" + vbTab + "*" + vbCrLf + "*" Then
            ' RTrim removes only spaces, so trailing line breaks are removed by the loop.
            ' "1\t2\r\n3\t4\r\n\r\n" becomes "1\t2\r\n3\t4", giving 2 rows, and the first row
            ' gives 2 columns.
            s = RTrim(s)
            While s Like "*" + vbCrLf
                s = RTrim(VB.Left(s, Len(s) - 2))
            End While
            ss = Split(s, vbCrLf)
            i = (UBound(ss) + 1)
            ' The column count comes from the first line only; later lines with more or fewer
            ' fields are passed on unchanged.
            j = (UBound(Split(ss(0), vbTab)) + 1)
            PasteToAxes = MultiplePasteText(s, i, j)
        End If
    End Function
    ''' <summary>
    ''' Clears both function strings on each linked line in the given page, which turns those lines
    ''' into plain data lines.
    ''' </summary>
    Private Sub RemoveLinkInfo(ByVal cPage As MfPageObj)
        Dim mfObj As MfMake
        For Each mfObj In cPage
            If mfObj.IsLinkedLine Then
                mfObj.XFuncStr = ""
                mfObj.YFuncStr = ""
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes links only from the direct Children of selected top-level figures, with an undo step
    ''' first. Figures nested deeper than one level are not visited.
    ''' </summary>
    Private Sub RemoveLinks()
        Dim mfObj As MfMake
        Dim mfChild As MfMake
        SetUndo(Nothing)
        For Each mfObj In MfCollection(MfPage)
            If mfObj.NoParent AndAlso mfObj.Selected Then
                For Each mfChild In mfObj.Children
                    If mfChild.IsLinkedLine Then
                        mfChild.XFuncStr = ""
                        mfChild.YFuncStr = ""
                    End If
                Next
            End If
        Next
        Redraw(False)
        bEditFlag = True
    End Sub
    ''' <summary>
    ''' With no selected figures, the active figure is dropped entirely; otherwise NoActiveSelection
    ''' handles the existing selection.
    ''' </summary>
    Private Sub ClearAnySelection()
        If SelectedNum = 0 Then
            MfActive = Nothing
        Else
            NoActiveSelection()
        End If
    End Sub
End Class
