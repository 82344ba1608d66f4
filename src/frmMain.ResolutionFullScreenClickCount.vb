' Menu handlers on the main form for the drawing's image-cropping rectangle, output resolution,
' coordinate decimal places, dialog transparency, caption editing, full-screen display and the
' click order of presentation animations. Most menus follow one pattern: an index-to-item property
' lists the menu items in a fixed order, the click handler stores the chosen index in a shared
' setting, and a DropDownOpening handler uses the same property to re-mark the current choice. The
' index order of each property must therefore match the values the settings hold. The click-count
' code edits the ClickCount and HideCount of the objects on page MfPage and then renumbers them so
' the used steps stay consecutive.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    Private Sub DoMenuImageRect()

        ' With no active object there is nothing to crop, so the jump to the label skips the whole
        ' routine.
        If MfActive Is Nothing Then GoTo label

        ' The active figure is kept in mmExtract as the image to be cut, and bXTransformBmp is set
        ' before the range rectangle replaces it as the active object.
        mmExtract = MfActive
        bXTransformBmp = True
        Call FigTypeTask(FigTypeConstants.FIG_POINTER)
        Call StatusBarHelp("リターンキーで切り取り実行")

        ' The red range rectangle is added to the drawing and made active and selected, so the
        ' user can reshape it before pressing Return.
        mmRange = mmCreateRange(mmExtract)
        Call AddMfItem(mmRange)
        MfActive = mmRange
        Call Redraw(False)

        ' bNoConfImageRect holds the dialog's check box state from an earlier call that was not
        ' cancelled. Once it is checked, this hint is no longer shown.
        If bNoConfImageRect Then GoTo label

        Call frmMsgBox.SetHtmlHelp("")
        Call frmMsgBox.SetFeedback()
        ' A cancelled dialog leaves bNoConfImageRect unchanged, so the hint appears again on the
        ' next call.
        If GMsgBox("赤い点線の四角形を変形して切り取り範囲を指定した後、リターンキーを押してください。 ", MsgBoxStyle.OKCancel Or MsgBoxStyle.MsgBoxHelp) <> MsgBoxResult.Cancel Then
            bNoConfImageRect = frmMsgBox.Checked
        End If

label:

    End Sub
    ''' <summary>
    ''' Builds a red rectangle inset 10 units inside the picture area of mmExtract, as a closed
    ''' five-point line figure by default or as a fundamental "rect" figure when bLineObject is
    ''' False.
    ''' </summary>
    Private Function mmCreateRange(ByVal mmExtract As MfMake, Optional ByVal bLineObject As Boolean = True) As MfMake
        Dim mmRange As MfMake
        mmRange = New MfMake
        Dim mfpic As MfPicture
        mfpic = MfPicCollection.Item(mmExtract.PictureName)
        Dim picw As Single
        picw = mfpic.GetWidth()
        Dim pich As Single
        pich = mfpic.GetHeight()
        '回転がある場合
        Dim nRot As Integer
        ' PicDirection \ 16 gives the rotation step, and steps 1 and 3 are quarter turns, so
        ' picture width and height are passed to FSwap to match the rotated aspect ratio.
        nRot = mmExtract.PicDirection \ 16
        If nRot = 1 Or nRot = 3 Then
            Call FSwap(picw, pich)
        End If
        Dim minx As Single
        Dim maxx As Single
        Dim miny As Single
        Dim maxy As Single
        With mmExtract
            Dim sizex As Single
            sizex = .SizeX
            Dim sizey As Single
            sizey = .SizeY
            minx = .MinX + 10
            maxx = .MaxX - 10
            Dim mmvoffset As Single
            ' An isotropic picture keeps its aspect ratio, so it fills the full width and its
            ' drawn height is sizex * pich / picw; GVAlign places that height inside the box (0
            ' centred, 1 at the top, 2 at the bottom, any other value gives an offset of 0).
            ' Example: SizeX 200, SizeY 300 and a 400x200 picture give a drawn height of 100; with
            ' GVAlign 0 the offset is 0.5 * (300 - 100) = 100, so the rectangle runs from MinY +
            ' 110 to MinY + 190.
            If .Isotropic Then
                Select Case .GVAlign
                    Case 0
                        mmvoffset = 0.5 * (sizey - sizex * pich / picw)
                    Case 1
                        mmvoffset = 0
                    Case 2
                        mmvoffset = sizey - sizex * pich / picw
                End Select
                miny = .MinY + 10 + mmvoffset
                maxy = .MinY + sizex * pich / picw - 10 + mmvoffset
            Else
                ' A non-isotropic picture is stretched to the whole box, so only the 10-unit inset
                ' applies.
                miny = .MinY + 10
                maxy = .MaxY - 10
            End If
        End With
        With mmRange
            .FillStyle = FillStyleConstants.FSTransparent
            .FillColor = &H0
            ' &HFF is red in the BGR order of VB color values, drawn 2 wide over a transparent
            ' fill.
            .LineColor = &HFF
            .LineStyle = LineStyleConstants.Solid
            .LineWidth = 2
            .ObjectName = "$bmpcut"
            If bLineObject Then
                .FigType = FigTypeConstants.FIG_LINE
                ' The first point is repeated at the end so the line figure closes back on its
                ' start.
                .AddData(minx, miny)
                .AddData(minx, maxy)
                .AddData(maxx, maxy)
                .AddData(maxx, miny)
                .AddData(minx, miny)
                .Closed = True
            Else
                .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                .FundType = "rect"
                .SetDiagonal(minx, miny, maxx, maxy)
            End If
            ' The points are computed and the figure selected before returning, so the caller can
            ' add and redraw it straight away.
            .CalcPoints()
            .Selected = True
        End With
        mmCreateRange = mmRange
    End Function
    Private Sub MenuResolution_Screen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuResolution_Screen.Click

        DoMenuResolution(0)

    End Sub
    Private Sub MenuResolution_300_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuResolution_300.Click

        DoMenuResolution(1)

    End Sub
    Private Sub MenuResolution_600_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuResolution_600.Click

        DoMenuResolution(2)

    End Sub
    Private Sub MenuResolution_1200_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuResolution_1200.Click

        DoMenuResolution(3)

    End Sub
    ''' <summary>
    ''' Maps indexes 0 to 3 to the resolution items in the same order DoMenuResolution stores in
    ''' pubScaleDPI; any other index returns Nothing.
    ''' </summary>
    Private ReadOnly Property MenuResolutions(ByVal nIndex As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case nIndex
                Case 0
                    MenuResolutions = MenuResolution_Screen
                Case 1
                    MenuResolutions = MenuResolution_300
                Case 2
                    MenuResolutions = MenuResolution_600
                Case 3
                    MenuResolutions = MenuResolution_1200
                Case Else
                    MenuResolutions = Nothing
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Stores the resolution index used for text layout. Index 0 means screen resolution, and
    ''' indexes 1 to 3 mean 300 * 2 ^ (n - 1) dpi, which gives 300, 600 and 1200 for the message.
    ''' </summary>
    Private Sub DoMenuResolution(ByVal nIndex As Integer)

        pubScaleDPI = nIndex
        If pubScaleDPI = 0 Then
            GMsgBox("文字位置は画面の解像度で計算されます。<BR>印刷したときには文字位置がずれる可能性があります。<BR><BR>印刷用のドキュメントを作成するときは、適切なdpiを選択してください。")
        Else
            GMsgBox("文字位置は" & 300 * (2 ^ (pubScaleDPI - 1)) & "dpiで計算されます。<BR>200%よりも低い倍率の画面表示では文字位置がずれる可能性があります。<BR><BR>プレゼンテーションを行うときは<blue>[スクリーン]</col>を選択してください。")
        End If

        Dim mfTable As MfMake
        ' Every table on the current page is re-laid out with CONVERT_NODIALOG, because the
        ' resolution changes where its text is placed; the redraw after the loop shows the result.
        For Each mfTable In MfCollection(MfPage)

            '表の時
            If mfTable.FundType = "table" Then
                Call EditTable(mfTable, ConvertModeConstants.CONVERT_NODIALOG)
            End If

        Next mfTable

        Call Redraw()

    End Sub
    Private Sub MenuResolution_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuResolution.DropDownOpening

        Dim i As Integer
        ' The check-mark image marks only the item whose index equals pubScaleDPI, and Lime is
        ' made transparent in that image; the others have their image cleared.
        For i = 0 To 3
            If i = pubScaleDPI Then
                MenuResolutions(i).Image = My.Resources.CHECKMARK
                MenuResolutions(i).ImageTransparentColor = System.Drawing.Color.Lime
            Else
                MenuResolutions(i).Image = Nothing
            End If
        Next

    End Sub
    Private Sub MenuDecimal_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDecimal_0.Click

        ' CoordFmtStr is the number format for coordinates; the status strip is refreshed and its
        ' panels resized to fit the number of decimals.
        CoordFmtStr = "0"
        Call StatusStrip1.Refresh()
        Call SetPanelSize(100)

    End Sub
    Private Sub MenuDecimal_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDecimal_1.Click

        CoordFmtStr = "0.0"
        Call StatusStrip1.Refresh()
        Call SetPanelSize(116)

    End Sub
    Private Sub MenuDecimal_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDecimal_2.Click

        CoordFmtStr = "0.00"
        Call StatusStrip1.Refresh()
        Call SetPanelSize(124)

    End Sub
    Private Sub MenuDecimal_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDecimal_3.Click

        CoordFmtStr = "0.000"
        Call StatusStrip1.Refresh()
        Call SetPanelSize(132)

    End Sub
    ''' <summary>
    ''' The panels grow with the number of decimals (100, 116, 124, 132), and the area panel is made
    ''' narrower by SM_CYVSCROLL.
    ''' </summary>
    Private Sub SetPanelSize(ByVal nSize As Integer)

        pnlPos.Width = nSize
        pnlSize.Width = nSize
        pnlArea.Width = nSize - SM_CYVSCROLL
        pnlGuide.Width = nSize

    End Sub
    Private ReadOnly Property MenuDecimals(ByVal nIndex As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case nIndex
                Case 0
                    MenuDecimals = MenuDecimal_0
                Case 1
                    MenuDecimals = MenuDecimal_1
                Case 2
                    MenuDecimals = MenuDecimal_2
                Case 3
                    MenuDecimals = MenuDecimal_3
                Case Else
                    MenuDecimals = Nothing
            End Select
        End Get
    End Property
    Private Sub MenuDecimal_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDecimal.DropDownOpening

        ' The format strings are listed in the same order as MenuDecimal_0 to MenuDecimal_3 and
        ' match the strings the click handlers assign, so the three lists must change together.
        Dim nChecked As Integer = ChooseRev(CoordFmtStr, "0", "0.0", "0.00", "0.000")
        Dim i As Integer
        For i = 0 To 3
            If i = nChecked Then
                MenuDecimals(i).Image = My.Resources.CHECKMARK
                MenuDecimals(i).ImageTransparentColor = System.Drawing.Color.Lime
            Else
                MenuDecimals(i).Image = Nothing
            End If
        Next

    End Sub
    Private Sub MenuTransparency_Opaque_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTransparency_Opaque.Click

        DoMenuDialogTransparent(0)

    End Sub
    Private Sub MenuTransparency_Transparent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTransparency_Transparent.Click

        DoMenuDialogTransparent(1)

    End Sub
    Private Sub MenuTransparency_UltraTransparent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTransparency_UltraTransparent.Click

        DoMenuDialogTransparent(2)

    End Sub
    Private Sub DoMenuDialogTransparent(ByVal nIndex As Integer)

        ' The alpha is 255 minus 50 per step, so indexes 0, 1 and 2 give 255 (&HFF), 205 (&HCD)
        ' and 155 (&H9B), the same values MenuTransparency_DropDownOpening looks for.
        pubDialogAlpha = &HFF - nIndex * &H32
        Call frmInput.Alpha(pubDialogAlpha <> 0)
        Call frmMsgBox.Alpha(pubDialogAlpha <> 0)
        Call frmChoose.Alpha(pubDialogAlpha <> 0)

        ' The hint about clicking to make a dialog opaque for a while is shown only for the two
        ' see-through settings.
        If pubDialogAlpha < &HFF Then
            Call GMsgBox("入力ボックス及びメッセージボックスのボタン以外のウィンドウ領域をクリックすると、ダイアログボックスを一時的に不透明にできます。", MsgBoxStyle.Information, "ダイアログボックスの透過度")
        End If

    End Sub
    Private ReadOnly Property MenuTransparencies(ByVal nIndex As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case nIndex
                Case 0
                    MenuTransparencies = MenuTransparency_Opaque
                Case 1
                    MenuTransparencies = MenuTransparency_Transparent
                Case 2
                    MenuTransparencies = MenuTransparency_UltraTransparent
                Case Else
                    MenuTransparencies = Nothing
            End Select
        End Get
    End Property
    Private Sub MenuTransparency_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTransparency.DropDownOpening

        Dim nChecked As Integer = ChooseRev(pubDialogAlpha, &HFF, &HCD, &H9B)
        Dim i As Integer
        For i = 0 To 2
            If i = nChecked Then
                MenuTransparencies(i).Image = My.Resources.CHECKMARK
                MenuTransparencies(i).ImageTransparentColor = System.Drawing.Color.Lime
            Else
                MenuTransparencies(i).Image = Nothing
            End If
        Next

    End Sub
    ''' <summary>
    ''' Maps indexes 0 to 6 to the gradation-mode popup items in a fixed order; any other index
    ''' returns Nothing.
    ''' </summary>
    Private ReadOnly Property PopupMenuGradationModes(ByVal nIndex As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case nIndex
                Case 0
                    PopupMenuGradationModes = PopupMenuGradationMode_Linear
                Case 1
                    PopupMenuGradationModes = PopupMenuGradationMode_NonLinear1
                Case 2
                    PopupMenuGradationModes = PopupMenuGradationMode_NonLinear2
                Case 3
                    PopupMenuGradationModes = PopupMenuGradationMode_Asymmetric1
                Case 4
                    PopupMenuGradationModes = PopupMenuGradationMode_Asymmetric2
                Case 5
                    PopupMenuGradationModes = PopupMenuGradationMode_Asymmetric3
                Case 6
                    PopupMenuGradationModes = PopupMenuGradationMode_Asymmetric4
                Case Else
                    PopupMenuGradationModes = Nothing
            End Select
        End Get
    End Property
    Private Sub PopupMenuTextEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuTextEdit.Click

        EditCaption()

    End Sub
    ''' <summary>
    ''' Edits the caption of the active fundamental figure in the notepad dialog; On Error Resume
    ''' Next lets any failing step fall through to the next one.
    ''' </summary>
    Private Sub EditCaption()
        On Error Resume Next

        If MfActive Is Nothing Then Exit Sub
        If MfActive.FigType <> FigTypeConstants.FIG_FUNDAMENTAL Then Exit Sub
        Dim ss As String
        ' The three mixed-case spellings and "<BR>" are folded into one form and then turned into
        ' line breaks, so every line break shows as a real new line in the text box.
        ss = Replace(MfActive.Caption, "<br>", "<BR>")
        ss = Replace(ss, "<Br>", "<BR>")
        ss = Replace(ss, "<bR>", "<BR>")
        ss = Replace(ss, "<BR>", vbCrLf)

        Call CenterAlign(frmNotePad, DLG_VERTPOS.DVP_Center)
        With frmNotePad

            .TextBox1.Text = ss
            Call .ShowDialog(Me)
            ss = .TextBox1.Text

        End With

        Dim sx As String
        ' On return the line breaks are written back as "<BR>"; only if the result differs from
        ' the stored caption is an undo step recorded, the caption replaced, the drawing redrawn
        ' and the document marked as edited.
        sx = Replace(ss, vbCrLf, "<BR>")
        If MfActive.Caption <> sx Then
            Dim mmUndo1 As MfMake = Nothing
            Call SetUndo(mmUndo1)
            MfActive.Caption = sx
            Call Redraw()
            bEditFlag = True
        End If

    End Sub
    ''' <summary>
    ''' Shows the current page full screen on a chosen monitor, refusing pages that are not
    ''' printable or that are shown as master pages.
    ''' </summary>
    Private Sub MenuFullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFullScreen.Click

        If MfCollection(MfPage).Printable = False Then
            Call GMsgBox("このページは印刷設定が「印刷しない」になっているので全画面表示できません。" & _
                        "<BR>[ページ]メニューの印刷設定を「印刷する」にするか、他のページに移動してから「全画面表示」を実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If

        If MfCollection(MfPage).Master Then
            Call GMsgBox("このページはマスター表示になっているので全画面表示できません。<BR>[ページ]メニューのマスター設定を「マスター表示しない」にするか、他のページに移動してから「全画面表示」を実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim monitors As Integer = GetMonitorCount()
        Dim display As Integer
        Dim rectMon(3) As Integer
        Dim monVal As Integer
        Dim monitor() As String = New String() {"モニター1", "モニター2", "モニター3", "モニター4"}

        ' Each monitor for which GetMonitorSize returns True gets the primary label and becomes
        ' the default target; the suffix is added only for the first four monitors because only
        ' four labels exist.
        For monVal = 0 To monitors - 1
            If GetMonitorSize(monVal, rectMon) Then
                If monVal <= 3 Then monitor(monVal) += "(プライマリ）*"
                display = monVal
            End If
        Next

        ' With two to four monitors the user picks the target in ChooseBox; with one monitor or
        ' more than four the default from the loop is kept.
        Select Case monitors
            Case 2
                display = ChooseBox("出力先", monitor(0), monitor(1))
            Case 3
                display = ChooseBox("出力先", monitor(0), monitor(1), monitor(2))
            Case 4
                display = ChooseBox("出力先", monitor(0), monitor(1), monitor(2), monitor(3))
        End Select

        ' A negative display index skips full screen; otherwise the bounds of the target monitor
        ' are read again into rectMon for frmDisplay.
        If display >= 0 Then
            Call GetMonitorSize(display, rectMon)
            Dim rectW() As Integer = New Integer(3) {}
            Dim rectI() As Integer = New Integer(3) {}
            Call GetWindowRect(Me.Handle.ToInt32, rectW(0))
            ' The last argument passes IntersectRect's result for the main window's rectangle and
            ' the monitor's rectangle, which tells frmDisplay whether the two overlap.
            Call frmDisplay.SetPosition(rectMon(0), rectMon(1), rectMon(2), rectMon(3), IntersectRect(rectI(0), rectW(0), rectMon(0)))
            ' The font-width option is active only while the full-screen dialog runs and is reset
            ' to False after it.
            pubSetFontWidth = bSetFontWidth
            ' With bNoScaleDPI set, the presentation is laid out at screen resolution (pubScaleDPI
            ' 0), and the user's resolution is restored when the dialog closes.
            If bNoScaleDPI Then
                Dim ndpScaleDPI As Integer = pubScaleDPI
                pubScaleDPI = 0
                Call frmDisplay.ShowDialog(Me)
                pubScaleDPI = ndpScaleDPI
            Else
                Call frmDisplay.ShowDialog(Me)
            End If
            pubSetFontWidth = False
            ' Pending window messages are processed before the main view and, when thumbnails are
            ' shown, the current page's thumbnail are redrawn.
            System.Windows.Forms.Application.DoEvents()
            Call Redraw()
            If nShowThumbnail > 0 Then
                Call ThumbnailRender(MfPage)
                Call ThumbnailFocus(MfPage)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Maps indexes 0 to 21 to the page-flip effect items; the index is what is stored as the
    ''' page's FlipMode, so this order fixes the meaning of stored values.
    ''' </summary>
    Private ReadOnly Property MenuFlipEffect(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 0
                    MenuFlipEffect = PMenuFlipEffect_None
                Case 1
                    MenuFlipEffect = PMenuFlipEffect_SlideIn
                Case 2
                    MenuFlipEffect = PMenuFlipEffect_Push
                Case 3
                    MenuFlipEffect = PMenuFlipEffect_RightWipe
                Case 4
                    MenuFlipEffect = PMenuFlipEffect_LeftWipe
                Case 5
                    MenuFlipEffect = PMenuFlipEffect_HorzWipe
                Case 6
                    MenuFlipEffect = PMenuFlipEffect_VertWipe
                Case 7
                    MenuFlipEffect = PMenuFlipEffect_BoxWipe
                Case 8
                    MenuFlipEffect = PMenuFlipEffect_CircleWipe
                Case 9
                    MenuFlipEffect = PMenuFlipEffect_HorzSplit
                Case 10
                    MenuFlipEffect = PMenuFlipEffect_VertSplit
                Case 11
                    MenuFlipEffect = PMenuFlipEffect_VertStripe
                Case 12
                    MenuFlipEffect = PMenuFlipEffect_HorzStripe
                Case 13
                    MenuFlipEffect = PMenuFlipEffect_Cube
                Case 14
                    MenuFlipEffect = PMenuFlipEffect_FallDown
                Case 15
                    MenuFlipEffect = PMenuFlipEffect_BlackTurn
                Case 16
                    MenuFlipEffect = PMenuFlipEffect_WhiteTurn
                Case 17
                    MenuFlipEffect = PMenuFlipEffect_ZoomBlend
                Case 18
                    MenuFlipEffect = PMenuFlipEffect_ZoomBlur
                Case 19
                    MenuFlipEffect = PMenuFlipEffect_SlideBlend
                Case 20
                    MenuFlipEffect = PMenuFlipEffect_SlideBlur
                Case 21
                    MenuFlipEffect = PMenuFlipEffect_AlphaBlend
                Case Else
                    MenuFlipEffect = Nothing
            End Select
        End Get
    End Property
    Private Sub MenuFlipEffect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PMenuFlipEffect_None.Click, PMenuFlipEffect_SlideIn.Click, PMenuFlipEffect_Push.Click, PMenuFlipEffect_RightWipe.Click, PMenuFlipEffect_LeftWipe.Click, PMenuFlipEffect_HorzWipe.Click, PMenuFlipEffect_VertWipe.Click, PMenuFlipEffect_BoxWipe.Click, PMenuFlipEffect_CircleWipe.Click, PMenuFlipEffect_HorzSplit.Click, PMenuFlipEffect_VertSplit.Click, PMenuFlipEffect_VertStripe.Click, PMenuFlipEffect_HorzStripe.Click, PMenuFlipEffect_Cube.Click, PMenuFlipEffect_FallDown.Click, PMenuFlipEffect_BlackTurn.Click, PMenuFlipEffect_WhiteTurn.Click, PMenuFlipEffect_ZoomBlend.Click, PMenuFlipEffect_ZoomBlur.Click, PMenuFlipEffect_SlideBlend.Click, PMenuFlipEffect_SlideBlur.Click, PMenuFlipEffect_AlphaBlend.Click

        Dim N As Integer
        ' Every flip-effect item shares this handler, so the sender is found by reference among
        ' all 22 items and its index becomes the current page's FlipMode.
        For N = 0 To 21
            If MenuFlipEffect(N) Is sender Then
                MfCollection(MfPage).FlipMode = N
            End If
        Next

    End Sub
    Private ReadOnly Property MenuFitMode(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 0
                    MenuFitMode = MenuFitMode_KeepRatio
                Case 1
                    MenuFitMode = MenuFitMode_PanelFit
                Case Else
                    MenuFitMode = Nothing
            End Select
        End Get
    End Property
    Private Sub MenuFitMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFitMode_KeepRatio.Click, MenuFitMode_PanelFit.Click

        Dim i As Integer
        For i = 0 To 1
            ' The sender's index, 0 for keep-ratio and 1 for panel fit, becomes pubPanelFit.
            If MenuFitMode(i) Is sender Then pubPanelFit = i
        Next

    End Sub
    Private Sub MenuFullScreenMode_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFullScreenMode.DropDownOpening

        Dim i As Integer
        For i = 0 To 1
            ' Only the item whose index equals pubPanelFit is radio-checked, and the two check
            ' boxes show the current option flags.
            Call MenuRadioCheck(MenuFitMode(i), i = pubPanelFit)
        Next

        MenuSetFontWidth.Checked = bSetFontWidth
        MenuNoScaleDPI.Checked = bNoScaleDPI

    End Sub
    Private Sub MenuShowCountItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuShowCount_0.Click

        ' The menu item's Tag holds the click count as text; exceptions from DoMenuClickCount are
        ' swallowed so that EndMenu always runs.
        Dim nIndex As Integer = CInt2(Val(CType(sender, System.Windows.Forms.ToolStripItem).Tag))
        pubDialogTitle = GetMenuName(MenuShowCount)
        Try
            DoMenuClickCount(nIndex)
        Catch ex As Exception
        End Try
        EndMenu()

    End Sub
    ''' <summary>
    ''' Gives the selected objects on the current page the click count Index: 0 clears their
    ''' animation, a value above the highest used step appends a new last step, and any other value
    ''' inserts a step at Index.
    ''' </summary>
    Private Sub DoMenuClickCount(ByVal Index As Integer)
        Dim ww As MfMake
        Dim mptemp As MfMake
        Dim Max1 As Integer
        ' Max1 is the highest ClickCount or HideCount on the page, or 0 when the page has no
        ' objects.
        For Each ww In MfCollection(MfPage)
            If ww.ClickCount > Max1 Then
                Max1 = ww.ClickCount
            End If
            If ww.HideCount > Max1 Then
                Max1 = ww.HideCount
            End If
        Next ww
        Dim nVal As Integer
        Dim ClickTiming As Integer
        Dim ClickAnimationTime As Integer
        Dim ClickAnimation As Integer
        ' For a non-zero count the animation dialog asks for delay, duration and effect, prefilled
        ' from the active object; a duration of 0 shows as 500, and Cancel leaves everything
        ' unchanged.
        If Index > 0 Then
            With frmAnimation
                Call CenterAlign(frmAnimation, DLG_VERTPOS.DVP_Center)
                .txtDelay.Enabled = True
                .txtTime.Enabled = True
                .cmbAnim.Visible = True
                .cmbHide.Visible = False
                If MfActive Is Nothing = False Then
                    .txtDelay.Text = CStr(MfActive.ClickTiming)
                    If MfActive.ClickAnimationTime Then
                        .txtTime.Text = CStr(MfActive.ClickAnimationTime)
                    Else
                        .txtTime.Text = "500"
                    End If
                    ClickAnimation = MfActive.ClickAnimation
                    For nVal = 0 To .cmbAnim.Items.Count - 1
                        If CType(.cmbAnim.Items.Item(nVal), ListItem).ItemData = ClickAnimation Then
                            .cmbAnim.SelectedIndex = nVal
                            Exit For
                        End If
                    Next
                End If
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ClickTiming = CInt2(Eval(.txtDelay.Text).Real)
                    ClickAnimationTime = CInt2(Eval(.txtTime.Text).Real)
                    nVal = .cmbAnim.SelectedIndex
                    If nVal >= 0 Then
                        ClickAnimation = CType(.cmbAnim.Items.Item(nVal), ListItem).ItemData
                    End If
                Else
                    Exit Sub
                End If
            End With
            ' Bit 512 of ClickAnimation marks a move animation, which may be set up only when
            ' several conditions hold.
            If ClickAnimation And 512 Then
                nVal = 0
                ' Only one top-level object per page may carry the move bit, so another object
                ' already holding it stops the change.
                For Each mptemp In MfCollection(MfPage)
                    If mptemp.NoParent Then
                        If mptemp.ClickAnimation And 512 Then
                            If mptemp Is MfActive = False Then
                                nVal = 1
                                Exit For
                            End If
                        End If
                    End If
                Next mptemp
                If nVal = 1 Then
                    Call GMsgBox("すでに他のオブジェクトにムーブが設定されています。<BR>ムーブは 1 つのページで 1 つのオブジェクトにしか設定できません。")
                    Exit Sub
                End If

                Dim strt As String = "ムーブは直前のページと現在のページとの間で同じ名前のオブジェクトをアニメーションさせます。<BR 2>"
                ' A move animates an object with the same name from the previous page, so it
                ' cannot be set on the first page or at any click count but 1.
                If MfPage = 0 Then
                    Call GMsgBox(strt + "ムーブは2ページ目以降で設定できます。")
                    Exit Sub
                End If

                If Index <> 1 Then
                    Call GMsgBox(strt + "ムーブは「表示までのキー押下回数」が 1 のときのみ選択できます。")
                    Exit Sub
                End If

                ' Exactly one top-level object must be selected; a single object name would not
                ' cover several separate objects.
                nVal = 0
                For Each mptemp In MfCollection(MfPage)
                    If mptemp.NoParent Then
                        If mptemp.Selected Then
                            nVal += 1
                        End If
                    End If
                Next mptemp

                If nVal = 0 Or nVal > 1 Then
                    Call GMsgBox(strt + "ムーブが設定できるのは 1 つのオブジェクトだけです。<BR>複数のオブジェクトが対象になるときはグループ化してからムーブを設定してください。")
                    Exit Sub
                End If

                ' A move needs a name; an unnamed active object gets one from the input box, and
                ' ProofObjectName returning True aborts the change.
                If Len(MfActive.ObjectName) = 0 Then
                    Dim animName As String = GInputBox(Nothing, strt + "ムーブを行うためにオブジェクトに名前を付けてください。", , "move1")
                    If ProofObjectName(animName) Then Exit Sub
                    MfActive.ObjectName = animName
                    AnimObjName = animName
                End If
                nVal = 0
                ' A missing object of the same name on the previous page only shows a warning; the
                ' change still goes ahead.
                For Each mptemp In MfCollection(MfPage - 1)
                    If mptemp.ObjectName = MfActive.ObjectName Then
                        nVal = 1
                        Exit For
                    End If
                Next
                If nVal = 0 Then
                    Call GMsgBox(strt + "ムーブを行うために前のページで移動元のオブジェクトを選択して、[プレゼン]メニューの[オブジェクト名の設定]を実行して、" & _
                                 "「" & MfActive.ObjectName & "」と" & _
                                 "名付けてください。")
                End If
            End If
        End If
        Call FullSelection()
        If Index = 0 Then
            For Each mptemp In MfCollection(MfPage)
                If mptemp.SelectedRelatives() Then
                    mptemp.ClickCount = 0
                    mptemp.ClickTiming = 0
                    mptemp.ClickAnimation = 0
                    mptemp.ClickAnimationTime = 0
                    bEditFlag = True
                End If
            Next mptemp
        ElseIf Index > Max1 Then
            For Each mptemp In MfCollection(MfPage)
                If mptemp.SelectedRelatives() Then
                    mptemp.ClickCount = Max1 + 1
                    mptemp.ClickTiming = ClickTiming
                    mptemp.ClickAnimation = ClickAnimation
                    mptemp.ClickAnimationTime = ClickAnimationTime
                    bEditFlag = True
                End If
            Next mptemp
        Else
            ' Inserting at Index moves every other object whose click or hide count is Index or
            ' higher up by one. Example: counts 1, 2 and 3 with insertion at 2 become 1, 3 and 4,
            ' and the selected objects take 2.
            For Each mptemp In MfCollection(MfPage)
                If mptemp.SelectedRelatives() Then
                    mptemp.ClickCount = Index
                    mptemp.ClickTiming = ClickTiming
                    mptemp.ClickAnimation = ClickAnimation
                    mptemp.ClickAnimationTime = ClickAnimationTime
                    bEditFlag = True
                Else
                    If mptemp.ClickCount >= Index Then
                        mptemp.ClickCount += 1
                        bEditFlag = True
                    End If
                    If mptemp.HideCount >= Index Then
                        mptemp.HideCount += 1
                        bEditFlag = True
                    End If
                End If
            Next mptemp
        End If
        ' Renumbering afterwards closes any step left empty, for example after clearing counts
        ' with Index 0.
        AdjustAnimCounts()
    End Sub
    ''' <summary>
    ''' Renumbers the click and hide counts on the current page so the steps in use are 1, 2, 3 and
    ''' so on with no gaps; a count of 0 never changes.
    ''' </summary>
    Private Sub AdjustAnimCounts()
        Dim i As Integer
        Dim j As Integer
        Dim Max1 As Integer
        Dim Used() As Integer
        For Each mptemp As MfMake In MfCollection(MfPage)
            If mptemp.ClickCount > Max1 Then
                Max1 = mptemp.ClickCount
            End If
            If mptemp.HideCount > Max1 Then
                Max1 = mptemp.HideCount
            End If
        Next
        ' Used has one slot per value from 0 to Max1, and every slot whose value some object uses
        ' for ClickCount or HideCount is set to 1.
        ReDim Used(Max1)
        For Each mptemp As MfMake In MfCollection(MfPage)
            Used(mptemp.ClickCount) = 1
            Used(mptemp.HideCount) = 1
        Next
        ' i walks the original step numbers and j counts the gaps already closed, so an original
        ' step i now sits at i - j. Example: counts 2 and 4 leave steps 1 and 3 empty; at i = 1
        ' the counts become 1 and 3, and at i = 3 with j = 1 every count above 2 drops, giving 1
        ' and 2.
        For i = 1 To Max1
            If Used(i) = 0 Then
                For Each mptemp2 As MfMake In MfCollection(MfPage)
                    If mptemp2.ClickCount > i - j Then
                        mptemp2.ClickCount -= 1
                    End If
                    If mptemp2.HideCount > i - j Then
                        mptemp2.HideCount -= 1
                    End If
                Next
                j = j + 1
            End If
        Next i
    End Sub
    Private Sub MenuHideCountItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuHideCount_0.Click

        ' As with the click-count menu, the Tag gives the count; exceptions are swallowed so that
        ' EndMenu always runs.
        Dim nIndex As Integer = CInt2(Val(CType(sender, System.Windows.Forms.ToolStripItem).Tag))

        pubDialogTitle = GetMenuName(MenuHideCount)
        Try
            DoMenuHideCount(nIndex)
        Catch ex As Exception
        End Try
        EndMenu()

    End Sub

End Class
