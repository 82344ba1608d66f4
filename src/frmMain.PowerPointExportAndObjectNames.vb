' Handlers on the main form for menu, popup and toolbar commands: exporting the current page to an
' open PowerPoint presentation, ordering hide animations, naming objects with link handling for
' tables, interpolating line vertices and several small popup actions. Most handlers work on the
' current page's objects in MfCollection(MfPage) and the active object MfActive, then set
' bEditFlag and call Redraw. Export works by setting shared render globals (outPPT, outPPTSlide,
' pubRenderScaling, pubRenderMetafile), drawing the page into a throwaway MFDraw, and restoring
' the globals. Right-clicking some toolbar buttons without dragging runs a second command for that
' button.
Imports System.ComponentModel
Imports System.Drawing

Partial Friend Class frmMain
    Inherits Form

#Region "Menu Sub"

    ''' <summary>
    ''' Exports the current page only when it has objects and PowerPoint has an active presentation.
    ''' Otherwise it shows a message with the "powerpoint" help topic and returns. The choice box
    ''' picks the mode: the first (default) choice gives Mode 1 (word-level with tag parsing), the
    ''' second gives Mode 2 (basic shapes), the third opens help and the fourth cancels.
    ''' </summary>
    Private Sub DoMenuPowerPoint()
        If MfCollection(MfPage).Count = 0 Then
            frmMsgBox.SetHtmlHelp("powerpoint")
            GMsgBox("このページにはエクスポートするオブジェクトがありません。", MsgBoxStyle.Information)
            Exit Sub
        End If

        'PowerPointが起動しているか確かめて、一段レベルが高い開き方だけを許可する
        Dim app As Object, ppt As Object
        Try
            ' Creation failures are swallowed, so app stays Nothing and the presentation check
            ' below reports the problem.
            app = CreateObject("PowerPoint.Application")
        Catch ex As Exception

        End Try
        If app IsNot Nothing Then
            Try
                ' ActivePresentation throws when no presentation is open, which leaves ppt as
                ' Nothing.
                ppt = app.ActivePresentation
            Catch ex As Exception

            End Try
        End If
        If ppt Is Nothing Then
            If app IsNot Nothing Then
                Try
                    app.Close()

                Catch ex As Exception

                End Try
            End If
            frmMsgBox.SetHtmlHelp("powerpoint")
            GMsgBox("このコマンドは挿入先のMicrosoft PowerPointを開いた状態で実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If

        '単純出力か、文字を解析するかを問い合わせる
        Dim rcount As Integer = MfCollection(MfPage).Count
        ' The return value is the zero-based index of the chosen button, as the Select Case below
        ' maps it: 0 and any other unlisted value fall to Case Else.
        Dim ret As Integer = ChooseBoxEx("", "このページのオブジェクトをPowerPointにエクスポートします。オブジェクトのエクスポートには時間がかかることがあります。", New Object(3) {"文字列を単語単位でエクスポート(&W)*|文字列のタグを解析してエクスポートします。",
                                                                                                             "文字列を基本図形単位でエクスポート(&O)|文字列を解析せずにエクスポートします。",
                                                                                                             "ヘルプ(&H)",
                                                                                                             "キャンセル#"})
        Dim Mode As Integer
        Select Case ret
            Case 1
                Mode = 2
            Case 2
                ppt = Nothing
                app = Nothing
                ShowHelp(0, "powerpoint", "")
                Exit Sub
            Case 3
                ppt = Nothing
                app = Nothing
                Exit Sub
            Case Else
                Mode = 1
        End Select

        Cursor.Current = Cursors.WaitCursor
        ' The page thumbnail is rendered at fine quality for the export; the previous flag is
        ' saved in bFine so the end of this method can restore it.
        Dim bFine As Boolean = bShowFineThumbnail
        bShowFineThumbnail = True
        ThumbnailRender(MfPage)

        Dim TestMF As New MFDraw
        Dim tmpRenderMetafile As Boolean = pubRenderMetafile
        Dim tmpRenderScaling As Single = pubRenderScaling
        pubRenderMetafile = True
        With ppt.Slides

            ' The new slide goes at index Count+1, so it becomes the last slide. The drawing code
            ' reads it through outPPTSlide while outPPT is nonzero.
            outPPTSlide = .Add(CInt2(.Count) + 1, 12)
        End With
        ' Uses the smaller of the width and height ratios so the whole canvas fits the slide with
        ' its aspect kept. For example, a 960x540 slide and a 1000x500 canvas give 0.96 and 1.08,
        ' so 0.96 is used.
        pubRenderScaling = CSng(ppt.SlideMaster.Width) / CanvasWidth
        Dim scy As Single = CSng(ppt.SlideMaster.Height) / CanvasHeight
        If scy < pubRenderScaling Then
            pubRenderScaling = scy
        End If


        ' outPPT is nonzero only while PrepareMf draws the page; resetting it and outPPTSlide
        ' right after stops later ordinary redraws from also writing to PowerPoint.
        outPPT = Mode
        PrepareMf(5, TestMF)
        ' Only the side effects of drawing are wanted, so the returned object is disposed at once.
        TestMF.EndDraw(10000, 10000).Dispose()
        outPPT = 0
        outPPTSlide = Nothing

        ppt = Nothing
        app = Nothing

        ' Restores the caller's render settings that were overridden for the export.
        pubRenderScaling = tmpRenderScaling
        pubRenderMetafile = tmpRenderMetafile

        ' If thumbnails are not being shown, the fine thumbnail made only for this export is
        ' disposed. Otherwise it is re-rendered at coarse quality when coarse was the earlier
        ' setting.
        If nShowThumbnail = 0 Then  'すでにサムネイル表示していない場合はこのプロセス中でのみ使ったサムネイルを捨てる
            bmpThumbnail(MfPage).Dispose()
            bmpThumbnail(MfPage) = Nothing
            bShowFineThumbnail = bFine
        Else
            If bFine = False Then   '元に戻す
                bShowFineThumbnail = False
                ThumbnailRender(MfPage)
            End If
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Places the guide at the paste point (ClipPasteX, ClipPasteY) after grid snapping and turns
    ''' guide display on.
    ''' </summary>
    Private Sub PMenuGuideHere_Click(sender As Object, e As EventArgs) Handles PMenuGuideHere.Click
        Dim pp As Point = picCanvas.PointToClient(MousePosition)
        Dim x As Single = ClipPasteX
        Dim y As Single = ClipPasteY
        AdjustToGrid(x, y)
        pubGuideX = x
        pubGuideY = y
        pubGuideShow = True
        Redraw()
    End Sub

    ''' <summary>
    ''' Copies the current page's flip mode to every page from 0 to MfPageMax after confirmation.
    ''' The menu caption is cut at the first "(", so "Fade(&amp;F)" is shown as "Fade".
    ''' </summary>
    Private Sub MenuFlipEffectToAll_Click(sender As Object, e As EventArgs) Handles MenuFlipEffectToAll.Click, PMenuFlipEffectToAll.Click
        Dim n As Integer = MfCollection(MfPage).FlipMode
        Dim x As String = MenuFlipEffect(n).Text
        Dim p As Integer = InStr(x, "(")
        If p > 0 Then
            x = Strings.Left(x, p - 1)
        End If
        If GMsgBox("スライド切替効果<blue>「" & x & "」</col>をすべてのページに適用します。", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        For p = 0 To MfPageMax
            MfCollection(p).FlipMode = n
        Next
    End Sub

    ''' <summary>
    ''' Radio-checks the flip-effect item whose index equals the page's FlipMode and skips unset
    ''' entries. Items 13 to 16 are enabled only when frmDisplay.CanImgExtn returns True.
    ''' </summary>
    Private Sub PMenuFlipEffectParent_Opening(sender As Object, e As CancelEventArgs) Handles PMenuFlipEffectParent.Opening
        Dim i As Integer = MfCollection(MfPage).FlipMode
        For k = 0 To SM_CXHSCROLL
            If MenuFlipEffect(k) IsNot Nothing Then
                MenuRadioCheck(MenuFlipEffect(k), k = i)
            End If
        Next
        Dim bFlip As Boolean = frmDisplay.CanImgExtn()  '画像だけの特殊効果
        MenuFlipEffect(13).Enabled = bFlip
        MenuFlipEffect(14).Enabled = bFlip
        MenuFlipEffect(15).Enabled = bFlip
        MenuFlipEffect(16).Enabled = bFlip
    End Sub

    ''' <summary>
    ''' Sets the hide order of the selected objects. CC is the highest click or hide count on the
    ''' page. Index 0 clears the hide settings. An Index above CC appends the objects at CC+1.
    ''' Otherwise the objects take Index and every other count at or above Index moves up one. For
    ''' example, with CC=3 and Index=2, an unselected object with ClickCount 2 and HideCount 3
    ''' becomes 3 and 4.
    ''' </summary>
    Private Sub DoMenuHideCount(Index As Integer)
        Dim Mf As MfMake
        Dim CC As Integer = 0
        For Each Mf In MfCollection(MfPage)
            If Mf.ClickCount > CC Then
                CC = Mf.ClickCount
            End If
            If Mf.HideCount > CC Then
                CC = Mf.HideCount
            End If
        Next

        Dim HA As Integer
        Dim TM As Integer, TM_TIME As Integer
        ' The dialog opens only for a nonzero Index with an active object. Without an active
        ' object, TM, HA and TM_TIME stay 0. Cancelling the dialog leaves everything unchanged.
        If Index > 0 Then
            With frmAnimation
                CenterAlign(frmAnimation)
                .txtDelay.Enabled = True
                .cmbAnim.Visible = False
                .txtTime.Enabled = True
                .cmbHide.Visible = True
                If MfActive IsNot Nothing Then
                    .txtDelay.Text = CStr(MfActive.HideTiming)
                    HA = MfActive.HideAnimation
                    If MfActive.HideAnimationTime Then
                        .txtTime.Text = CStr(MfActive.HideAnimationTime)
                    Else
                        ' A stored time of zero is shown as 500 in the dialog.
                        .txtTime.Text = "500"
                    End If

                    Dim i As Integer
                    ' Preselects the combo entry whose ItemData equals the current hide animation;
                    ' with no match, the selection is left as it was.
                    For i = 0 To .cmbHide.Items.Count - 1
                        If CType(.cmbHide.Items.Item(i), ListItem).ItemData = HA Then
                            .cmbHide.SelectedIndex = i
                            Exit For
                        End If
                    Next
                    If .ShowDialog() <> DialogResult.OK Then
                        Exit Sub
                    End If
                    i = .cmbHide.SelectedIndex
                    If i >= 0 Then
                        HA = CType(.cmbHide.Items.Item(i), ListItem).ItemData
                    End If
                    'アニメーションのタイミング
                    TM = CInt2(Eval(.txtDelay.Text).Real)
                    TM_TIME = CInt2(Eval(.txtTime.Text).Real)

                End If
            End With
        End If


        ' The loops below act on objects whose SelectedRelatives is set, so the selection is
        ' expanded first.
        FullSelection()

        If Index = 0 Then
            For Each Mf In MfCollection(MfPage)
                If Mf.SelectedRelatives Then
                    Mf.HideTiming = 0
                    Mf.HideCount = 0
                    Mf.HideAnimation = 0
                    Mf.HideAnimationTime = 0
                    bEditFlag = True
                End If
            Next
        Else
            If Index > CC Then
                For Each Mf In MfCollection(MfPage)
                    If Mf.SelectedRelatives Then
                        Mf.HideCount = CC + 1
                        Mf.HideTiming = TM
                        Mf.HideAnimation = HA
                        Mf.HideAnimationTime = TM_TIME
                        bEditFlag = True
                    End If
                Next
            Else
                For Each Mf In MfCollection(MfPage)
                    If Mf.SelectedRelatives Then
                        Mf.HideCount = Index
                        Mf.HideTiming = TM
                        Mf.HideAnimation = HA
                        Mf.HideAnimationTime = TM_TIME
                        bEditFlag = True
                    Else
                        If Mf.ClickCount >= Index Then
                            Mf.ClickCount += 1
                            bEditFlag = True
                        End If
                        If Mf.HideCount >= Index Then
                            Mf.HideCount += 1
                            bEditFlag = True
                        End If
                    End If
                Next
            End If
        End If
        ' Runs after every branch so the counts are made consistent after clearing, appending or
        ' inserting.
        AdjustAnimCounts()
    End Sub

    Private Sub MenuSetObjectName_Click(sender As Object, e As EventArgs) Handles MenuSetObjectName.Click
        Try
            DoMenuSetObjectName()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Names the active object. For a fundamental "table" object whose existing name is the
    ''' LinkSource of other objects, a rename goes through SetLinkObjname and then LinkReplace on
    ''' each linked object, and the method returns. Otherwise the user is prompted until the name is
    ''' valid and unique on the page.
    ''' </summary>
    Private Sub DoMenuSetObjectName()
        If MfActive Is Nothing Then
            Exit Sub
        End If
        Dim ln As Boolean
        Dim f As Boolean
        If MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso MfActive.FundType = "table" Then ln = True

        Dim oname As String = MfActive.ObjectName
        Dim bname As String = oname
        Dim ename As String
        Dim lk As String
        Dim Mf As MfMake
        If ln AndAlso Len(bname) > 0 Then
            lk = UCase(bname)
            For Each Mf In MfCollection(MfPage)
                ' LinkSource is compared with the upper-cased name, matching the upper-case form
                ' that ProofObjectName stores.
                If Mf.LinkSource = lk Then
                    f = True
                    Exit For
                End If
            Next
            If f Then
                ename = SetLinkObjname(bname)
                If Len(ename) = 0 Then
                    Exit Sub
                End If
                MfActive.ObjectName = ename
                For Each Mf In MfCollection(MfPage)
                    If Mf.LinkSource = lk Then
                        Mf.LinkReplace(ename)
                    End If
                Next

                bEditFlag = True
                Redraw()
                Exit Sub
            End If
        End If
        If Len(bname) = 0 Then
            ' An unnamed object gets AnimObjName as the suggested name.
            bname = AnimObjName
        End If
        ' The loop only ends on cancel or on a name that passes ProofObjectName and no other
        ' object on the page has in any letter case. An empty entry re-prompts without a message.
        Do
            If ln Then
                ename = Trim(GInputBox(Nothing, "オブジェクト名を設定してください。大文字と小文字は区別しません。", , bname))
            Else
                ename = Trim(GInputBox(Nothing, "現在のページと直後のページの間でオブジェクトに同じ名前を設定しておくと、オブジェクトをアニメーションさせることができます。", , bname))
            End If

            If frmInput.ReturnCancel Then
                Exit Sub
            End If
            ' ProofObjectName trims and upper-cases ename in place, so " title " is saved as
            ' "TITLE".
            If ProofObjectName(ename) = False Then
                lk = UCase(ename)
                Dim dup As Boolean = False
                For Each Mf In MfCollection(MfPage)
                    If UCase(Mf.ObjectName) = lk AndAlso (Mf Is MfActive) = False Then
                        dup = True
                        Exit For
                    End If
                Next
                If dup = False Then
                    Exit Do
                Else
                    GMsgBox("同じページ内でオブジェクト名が重複しています。", MsgBoxStyle.Information)
                End If
            End If
        Loop
        MfActive.ObjectName = ename
        bEditFlag = True
        ' For a table, lines already linked to the new name can either keep the link and have
        ' their vertices updated, or drop the link and keep their coordinates. Cancelling restores
        ' the old name, but bEditFlag stays set.
        If ln Then
            For Each Mf In MfCollection(MfPage)
                If Mf.LinkSource = lk Then
                    f = True
                    Exit For
                End If
            Next
            If f Then
                Select Case ChooseBoxEx(Nothing, "このオブジェクト名（" & lk & "）とリンク情報が一致する直線オブジェクトがあります。",
                                   {"直線オブジェクトのリンクを維持して頂点座標を更新(&L)*",
                                    "直線オブジェクトの頂点座標を維持してリンクを解除(&R)",
                                    "キャンセル#"})
                    Case 0
                        ' Undo is recorded before any linked line is changed.
                        SetUndo(Nothing)
                        For Each Mf In MfCollection(MfPage)
                            If Mf.LinkSource = lk Then
                                Mf.LinkUpdate(MfPage, Nothing, Nothing)
                            End If
                        Next
                    Case 1
                        SetUndo(Nothing)
                        For Each Mf In MfCollection(MfPage)
                            If Mf.LinkSource = lk Then
                                Mf.LinkRemove()
                            End If
                        Next
                    Case Else
                        MfActive.ObjectName = oname
                End Select

            End If
        End If

        ' Reached on every non-cancel path of the prompt loop, including the link choice.
        UpdateTables(MfActive)
        Redraw()
    End Sub

    ''' <summary>
    ''' Returns True to reject a name and False to accept it, and normalises the argument in place.
    ''' An empty name is rejected silently. A name containing "&lt;", "&gt;" or "," is rejected with
    ''' a message.
    ''' </summary>
    Private Function ProofObjectName(ByRef oname As String) As Boolean
        oname = UCase(Trim(oname))
        If Len(oname) = 0 Then
            Return True
        End If
        ' The InStr results are 0 when a character is absent, so the sum is positive when any of
        ' the three is present.
        If (InStr(oname, "<") + InStr(oname, ">") + InStr(oname, ",")) > 0 Then
            GMsgBox("オブジェクト名に半角の大小記号、カンマを含めることはできません。", MsgBoxStyle.Information)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reports True only while the form's cursor is exactly the wait cursor. Setting it to False
    ''' always applies the default cursor, not the cursor that was there before.
    ''' </summary>
    Public Property UseWaitCursor() As Boolean
        Get
            Return Cursor Is Cursors.WaitCursor
        End Get
        Set(value As Boolean)
            If value Then
                Cursor = Cursors.WaitCursor
            Else
                Cursor = Cursors.Default
            End If
        End Set
    End Property

    Private Sub MenuDeviceAndPrinter_Click(sender As Object, e As EventArgs) Handles MenuDeviceAndPrinter.Click
        ' Opens the Control Panel printers view and polls about 50 times at 100 ms for a window of
        ' the started process. The loop does not stop when the window is found, so the window is
        ' raised to the top on each remaining pass.
        Dim pid As Integer = Shell("control.exe printers", vbNormalFocus)
        Dim wnd As Integer
        For k = 1 To 50
            Application.DoEvents()
            Sleep(100)
            wnd = GetWindowHandle(pid)
            If wnd Then
                Application.DoEvents()
                Sleep(100)
                SetWindowPos(wnd, HWND_TOP, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
            End If
        Next
    End Sub

    Private Sub MenuVertexInterpolate_Click(sender As Object, e As EventArgs) Handles MenuVertexInterpolate.Click
        ' On Error Resume Next lets EndMenu run even when the command raises an error.
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuInterpolate()

        EndMenu()
    End Sub

    ''' <summary>
    ''' Needs an active object that is a line or a group containing lines; otherwise an explanatory
    ''' message is shown. Only top-level selected objects whose CanSlim is True are interpolated,
    ''' all with the same division count, under one undo step.
    ''' </summary>
    Private Sub DoMenuInterpolate()
        Dim bNotLine As Boolean
        If MfActive Is Nothing Then
            bNotLine = True
        Else
            If MfActive.FigType <> FigTypeConstants.FIG_LINE And MfActive.GroupHasLines = False Then
                bNotLine = True
            End If
        End If
        frmMsgBox.SetHtmlHelp("lineint")
        If bNotLine Then
            GMsgBox("このコマンドは直線オブジェクトの各頂点間の線分を指定した数で分割することにより直線補間を行います。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp)
            Exit Sub
        End If
        Dim PO As New MfPageObj, MF As MfMake
        For Each MF In MfCollection(MfPage)
            If MF.NoParent And MF.Selected Then
                ' Objects that fail CanSlim are skipped without notice; the message below appears
                ' only when none qualify.
                If MF.CanSlim Then
                    PO.Add(MF)
                End If
            End If
        Next
        If PO.Count > 0 Then
            Dim s As String, n As Integer
            ' sInterpolateDivisions remembers the last accepted count and starts at "2". Out-of-range input is
            ' ignored and not remembered.
            If Len(sInterpolateDivisions) = 0 Then
                sInterpolateDivisions = "2"
            End If
            frmInput.CopyMsgBoxHelp()
            ' As the prompt says, a count of 2 adds one vertex between each pair of existing
            ' vertices.
            s = Narrow(GInputBox(Nothing, "直線オブジェクトの各頂点間の線分の分割数を2～100の範囲で入力してください。<BR>2を設定すると、各頂点間に1つの頂点を作成します。", , sInterpolateDivisions))
            If frmInput.ReturnCancel = False Then
                n = CInt2(Eval(s).Real)
                If n >= 2 AndAlso n <= 100 Then
                    sInterpolateDivisions = s
                    SetUndo(Nothing)
                    For Each MF In PO
                        MF.Interpolate(n)
                    Next
                    Redraw()
                    bEditFlag = True

                End If

            End If
        Else
            GMsgBox("頂点の補間対象となる直線オブジェクトはありませんでした。", MsgBoxStyle.Information)
        End If

    End Sub

    Private Sub MenuFourier_Click(sender As Object, e As EventArgs) Handles MenuFourier.Click
        ' Uses the same error-tolerant start and end wrapper as vertex interpolation.
        StartMenuF2(sender)
        On Error Resume Next
        frmFourier.DoJob()

        EndMenu()
    End Sub


#End Region

#Region "ツールバー"

    ''' <summary>
    ''' A right-button press records the button and press location and shows the button as checked
    ''' for feedback.
    ''' </summary>
    Private Sub ToolbarButton_MouseDown(
        ByVal sender As Object,
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnNew.MouseDown, btnSave.MouseDown, btnCopy.MouseDown, btnPaste.MouseDown, btnPasteData.MouseDown, btnFrontMost.MouseDown, btnBackMost.MouseDown, btnGroup.MouseDown, btnUngroup.MouseDown
        If e.Button = MouseButtons.Right Then
            ToolButton = DirectCast(sender, ToolStripButton)
            ToolButton.Checked = True
            ToolButtonPoint = e.Location
        End If
    End Sub

    ''' <summary>
    ''' The alternate command runs only when the right button is released on the same button within
    ''' 3 pixels of the press on both axes. The menu items are enabled first because PerformClick
    ''' does nothing on a disabled ToolStripItem.
    ''' </summary>
    Private Sub ToolButton_MouseUp(
        ByVal sender As Object,
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnNew.MouseUp, btnSave.MouseUp, btnCopy.MouseUp, btnPaste.MouseUp, btnPasteData.MouseUp, btnFrontMost.MouseUp, btnBackMost.MouseUp, btnGroup.MouseUp, btnUngroup.MouseUp
        If ToolButton IsNot Nothing Then
            ToolButton.Checked = False
        End If
        If sender Is ToolButton AndAlso e.Button = MouseButtons.Right Then
            If IAbs(ToolButtonPoint.X - e.Location.X) <= 3 Then
                If IAbs(ToolButtonPoint.Y - e.Location.Y) <= 3 Then


                    Select Case ToolButton.Name
                        Case "btnNew"
                            OpenNewComposer()
                        Case "btnSave"
                            DoButtonSave(True)
                        Case "btnCopy"
                            MenuCopyAppend.Enabled = True
                            MenuCopyAppend.PerformClick()

                        Case "btnPaste"
                            MenuPasteStyle.Enabled = True
                            MenuPasteStyle.PerformClick()

                        Case "btnPasteData"
                            DoButtonPasteData(True)
                        Case "btnFrontMost"
                            MenuOrder_Front.Enabled = True
                            MenuOrder_Front.PerformClick()
                        Case "btnBackMost"
                            MenuOrder_Back.Enabled = True
                            MenuOrder_Back.PerformClick()
                        Case "btnGroup"
                            MenuGroup_Border.Enabled = True
                            MenuGroup_Border.PerformClick()
                        Case "btnUngroup"
                            MenuGroup_Separate.Enabled = True
                            MenuGroup_Separate.PerformClick()
                    End Select
                End If
            End If
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Hides the window through modMain.AlphaHide and records the state in bAlphaHide.
    ''' </summary>
    Public Sub AlphaHide()
        modMain.AlphaHide(Me.Handle.ToInt32(), True)
        bAlphaHide = True
    End Sub


    Private Sub MenuSelectReverse_Click(sender As Object, e As EventArgs) Handles MenuSelectReverse.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next

        DoMenuSelectReverse()

        EndMenu()
    End Sub
    Private Sub PopupMenuFillLineWidth_1_Click(sender As Object, e As EventArgs) Handles PopupMenuFillLineWidth_1.Click, PopupMenuFillLineWidth_2.Click, PopupMenuFillLineWidth_3.Click, PopupMenuFillLineWidth_4.Click, PopupMenuFillLineWidth_5.Click

        ' Val reads the leading number of the item text, so a caption such as "3" gives a width of
        ' 3.
        LetFillWidth(Val(CType(sender, ToolStripMenuItem).Text))
    End Sub

    Private Sub PopupMenuFillPitch_2_Click(sender As Object, e As EventArgs) Handles PopupMenuFillPitch_2.Click, PopupMenuFillPitch_4.Click, PopupMenuFillPitch_6.Click, PopupMenuFillPitch_8.Click, PopupMenuFillPitch_10.Click
        ' Uses the same pattern as the line-width items, with the pitch parsed from the item text.
        LetFillPitch(Val(CType(sender, ToolStripMenuItem).Text))
    End Sub


    ''' <summary>
    ''' Sets the active object's caption from clipboard text. Trailing CRLF pairs are removed and
    ''' the rest become &lt;BR&gt;, so "A\r\nB\r\n\r\n" becomes "A&lt;BR&gt;B". Undo is recorded
    ''' only when the caption actually changes, and errors are swallowed.
    ''' </summary>
    Private Sub PopupMenuTextPaste_Click(sender As Object, e As EventArgs) Handles PopupMenuTextPaste.Click
        Try
            If MfActive Is Nothing Then Exit Sub
            If Not Clipboard.ContainsText() Then Exit Sub
            Dim s As String = Clipboard.GetText()
            While Strings.Right(s, 2) = vbCrLf
                s = Strings.Left(s, Len(s) - 2)
            End While
            If Len(s) > 0 Then
                s = Replace(s, vbCrLf, "<BR>")
                If s <> MfActive.Caption Then
                    SetUndo(Nothing)
                    MfActive.Caption = s
                    bEditFlag = True
                    Redraw()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PopupMenuGuideActive_At_Click(sender As Object, e As EventArgs) Handles PopupMenuGuideActive_At.Click
        ' The dialog title is set only while MoveGuideOnActiveObject runs and is cleared
        ' afterwards.
        pubDialogTitle = "指定した頂点の位置に移動"
        MoveGuideOnActiveObject(16)
        pubDialogTitle = ""
    End Sub
End Class
