' Fills the line-style, fill-style and font drop-downs from the attributes returned by MfAttr()
' each time they open, drives the colour palette panel for the fill colour, and applies rotation,
' shear, trapezoid and three-point free transforms to the selected objects on the current page.
' Each deform routine brackets its per-object work between StartDeform and EndDeform. StartDeform
' records undo unless the caller says it is already set, saves every object's selection flag, and
' moves selection from members up to their parent or head; EndDeform restores the saved flags.
' Inside that bracket only objects that are Selected and NoParent are changed, after
' ClearOperation, and Redraw follows. The base point of most deforms comes from nDeformMode: the
' guide point, the bounding-box centre, or its top-left corner.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
#Region "メインメニュー"
    ''' <summary>
    ''' Marks are recomputed from MfAttr() on every opening, so the menu shows the current
    ''' attributes rather than the last item clicked.
    ''' </summary>
    Private Sub btnLineStyle_DropDownOpening(sender As Object, e As EventArgs) Handles btnLineStyle.DropDownOpening
        Dim MfA As MfMake = MfAttr()

        Dim ls As Integer = MfA.LineStyle
        ' An invisible line has no menu item of its own, so Solid is marked in its place.
        If ls = LineStyleConstants.Invisible Then '隠しデータ
            ls = LineStyleConstants.Solid
        End If
        ' This loop checks style items 0–4 and 6, skipping index 5, and the 100–105 items follow;
        ' a style matching none of these leaves every item unchecked.
        For i As Integer = 0 To 6
            If i <> 5 Then
                MenuRadioCheck(PopupMenuLineStyles(i), ls = i)
            End If
        Next i
        For i As Integer = 100 To 105
            MenuRadioCheck(PopupMenuLineStyles(i), ls = i)
        Next i

        '線の間隔のラジオボタン
        Dim lp As Integer = ChooseRevSafe(3, MfA.LinePitch, 0.7, 1.0, 1.5, 2.0, 3.0)
        ' lp picks which of the five pitch items gets the mark; a result outside 0–4 leaves all of
        ' them unmarked.
        For i As Integer = 0 To 4
            MenuRadioCheck(PopupMenuLinePitches(i), lp = i)
        Next i

        '終端パターン間隔のラジオボタン
        lp = MfA.PitchMode
        ' Items 5 and 6 of the same pitch list hold the two PitchMode choices, mode 0 and mode 1.
        For i As Integer = 0 To 1
            MenuRadioCheck(PopupMenuLinePitches(5 + i), lp = i)
        Next i

        ' The position and interval settings are enabled only for plain line figures.
        Dim flag As Boolean = (MfA.FigType = FigTypeConstants.FIG_LINE)
        PopupMenuLinePitch_Position.Enabled = flag
        PopupMenuLinePitch_Interval.Enabled = flag

        nGeometricPen = MfA.GeometricPen
        ' The pen value carries two parts: the masked pen kind selects one of items 0–4, and the
        ' GPEN_GDI bit drives the separate dotted toggle.
        Dim nGP As GeometricPenConstants = (nGeometricPen And GeometricPenConstants.GPEN_MASK)
        Dim nGDI As GeometricPenConstants = (nGeometricPen And GeometricPenConstants.GPEN_GDI)
        For i As Integer = 0 To 4
            ' Item 4 is marked for GPEN_COMPLEX and for any masked kind above it, so several
            ' values share the Complex entry.
            If i = nGP Or (i = 4 And GeometricPenConstants.GPEN_COMPLEX <= nGP) Then
                PopupMenuGeometricPens(i).Image = My.Resources.CHECKMARK
                PopupMenuGeometricPens(i).ImageTransparentColor = Color.Lime
            Else
                PopupMenuGeometricPens(i).Image = Nothing
            End If
        Next i
        PopupMenuGeometric_GDIdotted.Checked = (nGDI <> 0)

        MfA = Nothing
    End Sub
    ''' <summary>
    ''' Maps an index 0–4 to the matching pen menu item; other indexes return Nothing, so callers
    ''' must stay inside that range.
    ''' </summary>
    Private ReadOnly Property PopupMenuGeometricPens(nIndex As Integer) As ToolStripMenuItem
        Get
            Select Case nIndex
                Case 0 : Return PopupMenuGeometricPen_None
                Case 1 : Return PopupMenuGeometricPen_Round
                Case 2 : Return PopupMenuGeometricPen_Box
                Case 3 : Return PopupMenuGeometricPen_Flat
                Case 4 : Return PopupMenuGeometricPen_Complex
            End Select
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Opens the colour palette panel for the fill colour and moves the check mark to the swatch
    ''' for the current fill, or to the transparent button when the fill is transparent.
    ''' </summary>
    Private Sub btnFillColor_Click(sender As Object, e As EventArgs) Handles btnFillColor.Click
        WhichColor = WhichColorConstants.WC_FILL

        Dim MfA As MfMake = MfAttr()
        If MfA.FillStyle <> FillStyleConstants.FSTransparent Then
            SelectColor(MfA.FillColor)
        Else
            ' picColor_Paint clears btnColorSelected, so the check mark is looked for on every
            ' swatch.
            For Each c As Control In picColor.Controls
                ' Every child of picColor is cast to Button, so the panel must hold only buttons
                ' or this throws InvalidCastException.
                Dim a As Button = DirectCast(c, Button)
                ' The transparent button's own image is left alone; only swatch marks are removed
                ' and their bitmaps disposed.
                If a IsNot btnTransparentColor AndAlso a.Image IsNot Nothing Then
                    Dim img As Image = a.Image
                    a.Image = Nothing
                    img.Dispose()
                End If
            Next
            btnColorSelected = btnTransparentColor
        End If
        MfA = Nothing
        btnTransparentColor.Enabled = True

        Dim pic As Panel = picColor
        ' The panel is left-aligned with the fill button, with its bottom edge on the top of
        ' ToolStrip2, so it opens upward from the toolbar.
        pic.Location = New Point(btnFillColor.Bounds.Left, ToolStrip2.Top - pic.Height)
        pic.BringToFront()

        ' An already visible panel is only repainted, so a second click keeps it open with the new
        ' mark.
        If pic.Visible Then
            pic.Refresh()
        Else
            pic.Show()
        End If
        pic = Nothing
    End Sub
    ''' <summary>
    ''' Marks the palette swatch whose colour equals c. c is first reduced to its low 24 RGB bits,
    ''' so any high byte is ignored; &amp;H01FF0000 and &amp;HFF0000 select the same swatch.
    ''' </summary>
    Private Sub SelectColor(c As Integer)
        c = c And 16777215
        Dim n As Integer
        Dim a As Button

        ' ColorVisible(c) gives the pen colour for the tick drawn at the end, and c is stored as
        ' LastUsedColor.
        Dim vctemp As Integer = ColorVisible(c)
        LastUsedColor = c

        ' The previous mark bitmap is disposed, except on the transparent button, whose image is
        ' left in place.
        If btnColorSelected IsNot Nothing AndAlso btnColorSelected IsNot btnTransparentColor Then
            Dim pic As Image = btnColorSelected.Image
            btnColorSelected.Image = Nothing
            pic.Dispose()
        End If
        btnColorSelected = Nothing

        ' All 16 user swatches and then all 56 palette swatches are scanned. Each one loses any
        ' mark, and the match uses the same 24-bit mask, so if a colour sits on several buttons
        ' the last one scanned gets the mark, a palette swatch ahead of a user swatch.
        For n = 0 To 15
            a = DirectCast(picColor.Controls.Item("btnColorUser_" & n), Button)
            If a.Image IsNot Nothing Then
                Dim pic As Image = a.Image
                a.Image = Nothing
                pic.Dispose()
            End If
            If (ColorTranslator.ToOle(a.BackColor) And 16777215) = c Then
                btnColorSelected = a
            End If
        Next n

        For n = 0 To 55
            a = DirectCast(picColor.Controls.Item("btnColor_" & n), Button)
            If a.Image IsNot Nothing Then
                Dim pic As Image = a.Image
                a.Image = Nothing
                pic.Dispose()
            End If
            If (ColorTranslator.ToOle(a.BackColor) And 16777215) = c Then
                btnColorSelected = a
            End If
        Next n

        '選択色のチェックマーク
        If btnColorSelected IsNot Nothing Then
            ' With no matching swatch, btnColorSelected stays Nothing and no mark is drawn.
            ' Otherwise a bitmap the size of the button is filled with its back colour, and a
            ' 2-pixel tick is drawn from (3,7) to (6,10) to (12,4).
            Dim pic As New Bitmap(btnColorSelected.Width, btnColorSelected.Height)
            Using g As Graphics = Graphics.FromImage(pic)
                g.Clear(btnColorSelected.BackColor)
                Using P As New Pen(ColorTranslator.FromOle(vctemp), 2!)
                    g.DrawLine(P, 3, 7, 6, 10)
                    g.DrawLine(P, 6, 10, 12, 4)
                End Using
            End Using
            btnColorSelected.Image = pic
        End If
    End Sub
    ''' <summary>
    ''' Index 0–4 maps to the fixed pitches 2, 4, 6, 8 and 10, and index 5 to the user item; other
    ''' indexes give Nothing.
    ''' </summary>
    Private ReadOnly Property PopupMenuFillPitches(nIndex As Integer) As ToolStripMenuItem
        Get
            Select Case nIndex
                Case 0 : Return PopupMenuFillPitch_2
                Case 1 : Return PopupMenuFillPitch_4
                Case 2 : Return PopupMenuFillPitch_6
                Case 3 : Return PopupMenuFillPitch_8
                Case 4 : Return PopupMenuFillPitch_10
                Case 5 : Return PopupMenuFillPitch_User
            End Select
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Index 0–4 maps to the fixed widths 1 to 5, and index 5 to the user item; other indexes give
    ''' Nothing.
    ''' </summary>
    Private ReadOnly Property PopupMenuFillWidths(nIndex As Integer) As ToolStripMenuItem
        Get
            Select Case nIndex
                Case 0 : Return PopupMenuFillLineWidth_1
                Case 1 : Return PopupMenuFillLineWidth_2
                Case 2 : Return PopupMenuFillLineWidth_3
                Case 3 : Return PopupMenuFillLineWidth_4
                Case 4 : Return PopupMenuFillLineWidth_5
                Case 5 : Return PopupMenuFillLineWidth_User
            End Select
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Refreshes every mark in the fill menu from MfAttr() each time it opens.
    ''' </summary>
    Private Sub btnFillStyle_DropDownOpening(sender As Object, e As EventArgs) Handles btnFillStyle.DropDownOpening
        Dim MfA As MfMake = MfAttr()

        'パターン種類のラジオボタン
        Dim fs As Integer = MfA.FillStyle
        ' Solid and gray styles share the Solid item. Each other style has one item, and a style
        ' listed nowhere leaves all unchecked.
        PopupMenuFillSolid.Checked = (fs = FillStyleConstants.FSSolid Or fs = FillStyleConstants.FSGray)
        PopupMenuFillHorizontal.Checked = (fs = FillStyleConstants.FSHorizontal)
        PopupMenuFillVertical.Checked = (fs = FillStyleConstants.FSVertical)
        PopupMenuFillRightDiagonal.Checked = (fs = FillStyleConstants.FSRightDiagonal)
        PopupMenuFillLeftDiagonal.Checked = (fs = FillStyleConstants.FSLeftDiagonal)
        PopupMenuFillCross.Checked = (fs = FillStyleConstants.FSCross)
        PopupMenuFillDiagonalCross.Checked = (fs = FillStyleConstants.FSDiagonalCross)
        PopupMenuFillGradationRight.Checked = (fs = FillStyleConstants.FSGradationRight)
        PopupMenuFillGradationLeft.Checked = (fs = FillStyleConstants.FSGradationLeft)
        PopupMenuFillGradationDown.Checked = (fs = FillStyleConstants.FSGradationDown)
        PopupMenuFillGradationUp.Checked = (fs = FillStyleConstants.FSGradationUp)
        PopupMenuFillGradationRightDown.Checked = (fs = FillStyleConstants.FSGradationRightDown)
        PopupMenuFillGradationRightUp.Checked = (fs = FillStyleConstants.FSGradationRightUp)
        PopupMenuFillGradationLeftDown.Checked = (fs = FillStyleConstants.FSGradationLeftDown)
        PopupMenuFillGradationLeftUp.Checked = (fs = FillStyleConstants.FSGradationLeftUp)
        PopupMenuFillGradationLeftRight.Checked = (fs = FillStyleConstants.FSGradationLeftRight)
        PopupMenuFillGradationUpDown.Checked = (fs = FillStyleConstants.FSGradationUpDown)
        PopupMenuFillAlpha.Checked = (fs = FillStyleConstants.FSAlphaBlend)
        PopupMenuFillGradationRect.Checked = (fs = FillStyleConstants.FSGradationRect)
        PopupMenuFillGradationEllipse.Checked = (fs = FillStyleConstants.FSGradationEllipse)

        ' Any polygon fill mode other than alternate is shown as winding.
        If MfA.PolyFillMode = MfMake.PolyFillConstants.PFM_ALTERNATE Then
            PopupMenuPolyFillAlternate.Checked = True
            PopupMenuPolyFillWinding.Checked = False
        Else
            PopupMenuPolyFillAlternate.Checked = False
            PopupMenuPolyFillWinding.Checked = True
        End If

        'パターン間隔のラジオボタン
        Dim fp As Single = MfA.FillPitch
        Dim n As Integer
        ' Only the exact values 2, 4, 6, 8 and 10 map to fixed items; anything else, such as 5 or
        ' 2.5, marks the user item at index 5.
        If fp = 2 Then
            n = 0
        ElseIf fp = 4 Then
            n = 1
        ElseIf fp = 6 Then
            n = 2
        ElseIf fp = 8 Then
            n = 3
        ElseIf fp = 10 Then
            n = 4
        Else
            n = 5
        End If
        For i As Integer = 0 To 5
            If n = i Then
                PopupMenuFillPitches(i).Image = My.Resources.CHECKMARK
                PopupMenuFillPitches(i).ImageTransparentColor = Color.Lime
            Else
                PopupMenuFillPitches(i).Image = Nothing
            End If
        Next i

        'パターン線幅のラジオボタン
        Dim lw As Single = MfA.FillWidth
        ' Widths 1 to 5 map to items 0–4 by exact match; a width of 1.5 marks the user item.
        If lw = 1 Then
            n = 0
        ElseIf lw = 2 Then
            n = 1
        ElseIf lw = 3 Then
            n = 2
        ElseIf lw = 4 Then
            n = 3
        ElseIf lw = 5 Then
            n = 4
        Else
            n = 5
        End If
        For i As Integer = 0 To 5
            If n = i Then
                PopupMenuFillWidths(i).Image = My.Resources.CHECKMARK
                PopupMenuFillWidths(i).ImageTransparentColor = Color.Lime
            Else
                PopupMenuFillWidths(i).Image = Nothing
            End If
        Next i

        'グラデーションの変化モードのラジオボタン
        Dim gm As Integer = MfA.GradationMode
        ' Gradation modes 0–6 each have one item; a mode outside that range leaves none marked.
        For i As Integer = 0 To 6
            If gm = i Then
                PopupMenuGradationModes(i).Image = My.Resources.CHECKMARK
                PopupMenuGradationModes(i).ImageTransparentColor = Color.Lime
            Else
                PopupMenuGradationModes(i).Image = Nothing
            End If
        Next i

        ' frmAlphaFill receives the current alpha only when the style is alpha blend; otherwise
        ' its value is untouched.
        If MfA.FillStyle = FillStyleConstants.FSAlphaBlend Then
            frmAlphaFill.FillAlpha = MfA.FillAlpha
        End If

        MfA = Nothing
    End Sub
    ''' <summary>
    ''' Marks the font item whose text equals the current font name; when none matches, the user
    ''' item gets the radio mark instead.
    ''' </summary>
    Private Sub btnFontName_DropDownOpening(sender As Object, e As EventArgs) Handles btnFontName.DropDownOpening
        Dim FontName As String = MfAttr().FontName

        'フォント名のラジオボタン
        Dim bUserFontName As Boolean = True
        ' Every drop-down entry is cast to ToolStripMenuItem, so the list must hold no separators
        ' or other item kinds.
        For Each op As ToolStripMenuItem In btnFontName.DropDownItems
            If op.Text = FontName Then
                op.Image = My.Resources.CHECKMARK
                op.ImageTransparentColor = Color.Lime
                bUserFontName = False
            Else
                op.Image = Nothing
            End If
        Next
        MenuRadioCheck(PopupMenuFont_User, bUserFontName)
    End Sub
    ''' <summary>
    ''' Paints the font name over the button: a white box inset by one pixel, with the right 12
    ''' pixels left unpainted, and the text centred vertically.
    ''' </summary>
    Private Sub btnFontName_Paint(sender As Object, e As PaintEventArgs) Handles btnFontName.Paint
        Dim crDest As Rectangle
        crDest = e.ClipRectangle
        crDest.Inflate(-1, -1)
        crDest.Width -= 12
        e.Graphics.FillRectangle(Brushes.White, crDest)
        ' The font height is converted by Point2PixelY before centring. Example: a clip height of
        ' 22 gives a 20-pixel box at top 1; with a 12-pixel font, top = 1 + (20 - 12) / 2 = 5, and
        ' the text is drawn at y = 7.
        Dim top As Single = CSng(crDest.Top + (crDest.Height - Point2PixelY(btnFontName.Font.Height)) / 2)
        Using pBrush As New SolidBrush(cButtonFontNameColor)
            e.Graphics.DrawString(sButtonFontName, btnFontName.Font, pBrush, New Point(1, CInt2(top + 2)))
        End Using
    End Sub
    ''' <summary>
    ''' Uses the same layout as btnFontName_Paint to show vButtonFontSize rounded by RoundFontSize;
    ''' both the centring and the text use btnFontName's font.
    ''' </summary>
    Private Sub btnFontSize_Paint(sender As Object, e As PaintEventArgs) Handles btnFontSize.Paint
        Dim crDest As Rectangle
        crDest = e.ClipRectangle
        crDest.Inflate(-1, -1)
        crDest.Width -= 12
        e.Graphics.FillRectangle(Brushes.White, crDest)
        Dim top As Single = CSng(crDest.Top + (crDest.Height - Point2PixelY(btnFontName.Font.Height)) / 2)
        Using pBrush As New SolidBrush(cButtonFontSizeColor)
            e.Graphics.DrawString(CStr(RoundFontSize(vButtonFontSize)), btnFontName.Font, pBrush, New Point(1, CInt2(top + 2)))
        End Using
    End Sub

    ''' <summary>
    ''' Rotates the selected objects by a degrees. Exactly 90, 270 and 180 go to DoMenuRotate90
    ''' (index 0, index 1, and index 0 twice), so those angles get its guide check and centring; any
    ''' other value, including 450 or -90, takes the general path.
    ''' </summary>
    Private Sub DoRotate(a As Single, Optional bByPole As Boolean = False)
        If a = 90 Then
            DoMenuRotate90(0)
            Exit Sub
        ElseIf a = 270 Then
            DoMenuRotate90(1)
            Exit Sub
        ElseIf a = 180 Then
            ' Each of the two calls runs its own StartDeform, so undo setup and any guide
            ' confirmation happen once per call.
            DoMenuRotate90(0)
            DoMenuRotate90(0)
            Exit Sub
        End If

        ' When bUndoSetRotate is True, StartDeform skips SetUndo.
        StartDeform(bUndoSetRotate)

        ' Converts degrees to radians; 30 gives about 0.5236.
        Dim R As Single = CSng(a * (Math.PI / 180))

        For Each MfA As MfMake In MfCollection(MfPage)
            If MfA.Selected And MfA.NoParent Then
                Dim MnX As Single = MfA.MinX2
                Dim MxX As Single = MfA.MaxX2
                Dim MnY As Single = MfA.MinY2
                Dim MxY As Single = MfA.MaxY2
                Dim GuideX As Single, GuideY As Single
                ' The pivot for each object is the guide point, its bounding-box centre or its
                ' top-left corner, all read before the rotation.
                Select Case nDeformMode
                    Case DeformModeConstants.DEFORMMODE_GUIDE
                        GuideX = pubGuideX
                        GuideY = pubGuideY
                    Case DeformModeConstants.DEFORMMODE_CENTER
                        GuideX = (MnX + MxX) / 2
                        GuideY = (MnY + MxY) / 2
                    Case DeformModeConstants.DEFORMMODE_LEFTTOP
                        GuideX = MnX
                        GuideY = MnY
                End Select

                'オブジェクトを回転
                ClearOperation()
                MfA.RotateXYR(GuideX, GuideY, R)
                ' In top-left mode the object is shifted back so its new bounding box starts where
                ' the old one did. Example: old minimum (10, 20) and minimum after rotating (4,
                ' 15) give an offset of (6, 5). bByPole keeps the rotated position.
                If nDeformMode = DeformModeConstants.DEFORMMODE_LEFTTOP And bByPole = False Then
                    ClearOperation()
                    MfA.OffsetData(MnX - MfA.MinX2, MnY - MfA.MinY2)
                End If

                bEditFlag = True
            End If
        Next

        EndDeform()
        Redraw()
    End Sub
    ''' <summary>
    ''' Turns by a quarter or half turn: index 0 is left 90, 1 is right 90, 2 is 180 degrees. In
    ''' guide mode the guide must be visible, and the user confirms unless bNoConfRotateAtGuide is
    ''' set.
    ''' </summary>
    Private Sub DoMenuRotate90(Index As Integer)
        If nDeformMode = DeformModeConstants.DEFORMMODE_GUIDE Then
            If pubGuideShow = False Then
                MsgNoGuide(2)
                Exit Sub
            End If
            ' Once the user ticks the feedback check box, bNoConfRotateAtGuide is set and later guide
            ' rotations skip this confirmation.
            If bNoConfRotateAtGuide = False Then
                frmMsgBox.SetFeedback()
                Dim sHoushiki As String
                Select Case Index
                    Case 0 : sHoushiki = "左90"
                    Case 1 : sHoushiki = "右90"
                    Case 2 : sHoushiki = "180"
                End Select
                ' Cancel returns before StartDeform, so nothing is changed.
                If GMsgBox("ガイド線を基準にオブジェクトを" & sHoushiki & "°回転します。", MsgBoxStyle.OkCancel, "", Choose(Index + 1, My.Resources.MSG_LEFTROTATE, My.Resources.MSG_RIGHTROTATE), 0) = MsgBoxResult.Cancel Then Exit Sub
                bNoConfRotateAtGuide = frmMsgBox.Checked
            End If
        End If

        ' These are the cos and sin used below to move each object's centre about the base point:
        ' (0,1) for index 0, (0,-1) for index 1, and (-1,0) for index 2.
        Dim nCosR, nSinR As Single
        Select Case Index
            Case 0
                nCosR = 0
                nSinR = 1
            Case 1
                nCosR = 0
                nSinR = -1
            Case 2
                nCosR = -1
                nSinR = 0
        End Select

        StartDeform()

        Dim MfGrp As New MfPageObj

        For Each MfA As MfMake In MfCollection(MfPage)
            With MfA
                If .Selected And .NoParent Then
                    Dim nMnX As Single = .MinX2
                    Dim nMxX As Single = .MaxX2
                    Dim nMnY As Single = .MinY2
                    Dim nMxY As Single = .MaxY2

                    ClearOperation()

                    ' RotateLeft and RotateRight receive the old bounding-box values; for 180 the
                    ' second left turn reads fresh bounds after the first.
                    Select Case Index
                        Case 0
                            .RotateLeft(nMnX, nMnY, nMxX)
                        Case 1
                            .RotateRight(nMnX, nMnY, nMxY)
                        Case 2
                            .RotateLeft(nMnX, nMnY, nMxX)
                            Dim nMnX2 As Single = .MinX2
                            Dim nMxX2 As Single = .MaxX2
                            Dim nMnY2 As Single = .MinY2
                            Dim nMxY2 As Single = .MaxY2
                            ClearOperation()
                            .RotateLeft(nMnX2, nMnY2, nMxX2)
                    End Select
                    ' Outside top-left mode, the old centre is rotated about the base point with
                    ' this matrix, and the object is offset so its new centre lands there.
                    ' Example: guide (0,0), centre (10,0), index 0 give X = 0 + 0·10 + 1·0 = 0 and
                    ' Y = -1·10 + 0 = -10, so the centre moves to (0,-10). In centre mode cx and
                    ' cy are zero, so the object stays centred in place.
                    If nDeformMode <> DeformModeConstants.DEFORMMODE_LEFTTOP Then
                        Dim cx As Single = (nMnX + nMxX) / 2
                        Dim cy As Single = (nMnY + nMxY) / 2

                        Dim nBasX, nBasY As Single
                        Select Case nDeformMode
                            Case DeformModeConstants.DEFORMMODE_GUIDE
                                nBasX = pubGuideX
                                nBasY = pubGuideY
                            Case DeformModeConstants.DEFORMMODE_LEFTTOP
                                nBasX = nMnX
                                nBasY = nMnY
                            Case DeformModeConstants.DEFORMMODE_CENTER
                                nBasX = cx
                                nBasY = cy
                        End Select
                        cx -= nBasX
                        cy -= nBasY
                        Dim X As Single = nBasX + nCosR * cx + nSinR * cy
                        Dim Y As Single = nBasY + -nSinR * cx + nCosR * cy

                        nMnX = .MinX2
                        nMxX = .MaxX2
                        nMnY = .MinY2
                        nMxY = .MaxY2
                        cx = X - (nMnX + nMxX) / 2
                        cy = Y - (nMnY + nMxY) / 2
                        ClearOperation()
                        .OffsetData(cx, cy)

                        bEditFlag = True
                    End If
                    ' Groups whose FundType is "axis" are gathered and passed together to
                    ' UpdateGraphAxes after every object has turned, before EndDeform restores the
                    ' selection.
                    If .FigType = FigTypeConstants.FIG_GROUP And .FundType = "axis" Then
                        MfGrp.Add(MfA)
                    End If
                End If
            End With
        Next

        UpdateGraphAxes(MfGrp)

        EndDeform()

        Redraw()
    End Sub
    ''' <summary>
    ''' Opens a deform. It records undo unless bUndoSet is True and saves each object's selection
    ''' flag. It then hands selection from a selected member to its parent, or, for an object
    ''' without a parent, to its head when that is another object. Callers act only on Selected and
    ''' NoParent objects, and EndDeform must follow to restore the saved flags.
    ''' </summary>
    Private Sub StartDeform(Optional bUndoSet As Boolean = False)
        If bUndoSet = False Then
            SetUndo(Nothing)
        End If
        ' All flags are saved before any are changed, so EndDeform can put back the user's exact
        ' selection.
        For Each MfA As MfMake In MfCollection(MfPage)
            MfA.SaveSelectedFlag()
        Next
        For Each MfA As MfMake In MfCollection(MfPage)
            If MfA.Selected Then
                If MfA.MfParent Is Nothing Then
                    If MfA.MfHead IsNot MfA Then
                        MfA.MfHead.Selected = True
                        MfA.Selected = False
                    End If
                Else
                    MfA.MfParent.Selected = True
                    MfA.Selected = False
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Restores the flags saved by StartDeform; without this call the promoted selection would
    ''' remain.
    ''' </summary>
    Private Sub EndDeform()
        For Each MfA As MfMake In MfCollection(MfPage)
            MfA.RestoreSelectedFlag()
        Next
    End Sub
    ''' <summary>
    ''' Shears the selected objects horizontally about a reference line Y. Callers may pass TanR
    ''' with bUseTan True to skip the prompt. Otherwise the angle is asked for, evaluated and
    ''' limited by LimitAngle, and a result of 0 does nothing; 45 gives a TanR of about 1.
    ''' </summary>
    Private Sub DoMenuPlgHorz(Optional ByVal TanR As Single = 0, Optional ByVal bUseTan As Boolean = False)
        Dim Y As Single
        If nDeformMode = DeformModeConstants.DEFORMMODE_GUIDE Then
            If pubGuideShow = False Then
                MsgNoGuide(2)
                Exit Sub
            End If
            Redraw()
        End If

        If bUseTan = False Then
            Dim a As Single, sTan As String
            ' The last entry is kept in sPlgHorzAngle and offered as the default next time.
            ' An empty answer cancels.
            sTan = Narrow(GInputBox(My.Resources.PLGHORZ, "傾斜角度を入力してください。" & DeformInfo(), "", sPlgHorzAngle, "45", "", False))
            If Len(sTan) = 0 Then Exit Sub
            sPlgHorzAngle = sTan
            ' The entry is evaluated as an expression, and its real part is taken.
            a = LimitAngle(CSng(Eval(sPlgHorzAngle).Real))
            If a = 0 Then Exit Sub
            TanR = CSng(Math.Tan(a * (Math.PI / 180)))
        End If

        StartDeform(bUndoSetPlz)

        For Each MfA As MfMake In MfCollection(MfPage)
            If MfA.Selected And MfA.NoParent Then
                ' The reference line is the top edge, the vertical middle or the guide Y,
                ' depending on the mode.
                Select Case nDeformMode
                    Case DeformModeConstants.DEFORMMODE_LEFTTOP
                        Y = MfA.MinY2
                    Case DeformModeConstants.DEFORMMODE_CENTER
                        Y = (MfA.MinY2 + MfA.MaxY2) / 2
                    Case DeformModeConstants.DEFORMMODE_GUIDE
                        Y = pubGuideY
                End Select
                ClearOperation()
                MfA.PlgHorz(Y, TanR)
                bEditFlag = True
            End If
        Next

        EndDeform()
        Redraw()
    End Sub
    ''' <summary>
    ''' Vertical counterpart of DoMenuPlgHorz: it shears about a reference line X taken from the
    ''' left edge, the horizontal middle or the guide X.
    ''' </summary>
    Private Sub DoMenuPlgVert(Optional ByVal TanR As Single = 0, Optional ByVal bUseTan As Boolean = False)
        Dim X As Single
        If nDeformMode = DeformModeConstants.DEFORMMODE_GUIDE Then
            If pubGuideShow = False Then
                MsgNoGuide(2)
                Exit Sub
            End If
            Redraw()
        End If

        If bUseTan = False Then
            Dim a As Single, sTan As String
            ' The last entry is kept in sPlgVertAngle and offered as the default next time.
            ' An empty answer cancels.
            sTan = Narrow(GInputBox(My.Resources.PLGVERT, "傾斜角度を入力してください。" & DeformInfo(), "", sPlgVertAngle, "45", "", False))
            If Len(sTan) = 0 Then Exit Sub
            sPlgVertAngle = sTan
            ' The evaluated angle is limited by LimitAngle; 0 cancels, and otherwise TanR is its
            ' tangent.
            a = LimitAngle(CSng(Eval(sPlgVertAngle).Real))
            If a = 0 Then Exit Sub
            TanR = CSng(Math.Tan(a * (Math.PI / 180)))
        End If

        StartDeform(bUndoSetPlz)

        For Each MfA As MfMake In MfCollection(MfPage)
            If MfA.Selected And MfA.NoParent Then
                Select Case nDeformMode
                    Case DeformModeConstants.DEFORMMODE_LEFTTOP
                        X = MfA.MinX2
                    Case DeformModeConstants.DEFORMMODE_CENTER
                        X = (MfA.MinX2 + MfA.MaxX2) / 2
                    Case DeformModeConstants.DEFORMMODE_GUIDE
                        X = pubGuideX
                End Select
                ClearOperation()
                MfA.PlgVert(X, TanR)
                bEditFlag = True
            End If
        Next

        EndDeform()
        Redraw()
    End Sub
    ''' <summary>
    ''' Turns each selected object into a trapezoid. Index 0–3 picks the top, bottom, left or right
    ''' edge to resize as a percentage of the opposite one, and Index2 picks the alignment.
    ''' nDeformMode is not read, so the result is the same in every mode.
    ''' </summary>
    Private Sub DoMenuTrapezoids(Index As Integer, Optional kPercent As Single = 0, Optional ByVal bUsePercent As Boolean = False)
        Dim Prompt2 As String = "の辺に対するパーセントで指定してください。<BR><BR>カンマで区切って次の伸縮モードを指定できます。<BR>" & "0-中央揃えで伸縮、"
        Dim Prompt3 As String = "1-左揃えで伸縮、2-右揃えで伸縮"
        Dim Prompt4 As String = "1-上揃えで伸縮、2-下揃えで伸縮"
        Dim Prompt1 As String
        Dim Prompt5 As String = "<BR><BR>このコマンドでは変形の基準に関係なく同じ変形を行います。"

        Dim Index2 As Integer, a As String, p As Integer

        If bUsePercent Then
            ' With a preset percent, Index2 comes from nTrapezoidFlag: 1 gives 1, 2 gives 0, 4
            ' gives 2, and any other value leaves 0.
            Select Case nTrapezoidFlag
                Case 1
                    Index2 = 1
                Case 2
                    Index2 = 0
                Case 4
                    Index2 = 2
            End Select
        Else
            Select Case Index
                Case 0
                    Prompt1 = "上側の辺の長さを下側" & Prompt2 & Prompt3 & Prompt5
                    a = Narrow(GInputBox(Nothing, Prompt1, "", sTrapezoidRatio, "50", "", False))
                Case 1
                    Prompt1 = "下側の辺の長さを上側" & Prompt2 & Prompt3 & Prompt5
                    a = Narrow(GInputBox(Nothing, Prompt1, "", sTrapezoidRatio, "50", "", False))
                Case 2
                    Prompt1 = "左側の辺の長さを右側" & Prompt2 & Prompt4 & Prompt5
                    a = Narrow(GInputBox(Nothing, Prompt1, "", sTrapezoidRatio, "50", "", False))
                Case 3
                    Prompt1 = "右側の辺の長さを左側" & Prompt2 & Prompt4 & Prompt5
                    a = Narrow(GInputBox(Nothing, Prompt1, "", sTrapezoidRatio, "50", "", False))
            End Select
            ' An empty answer cancels; an Index outside 0–3 asks nothing and so also exits here.
            If Len(a) = 0 Then Exit Sub
            sTrapezoidRatio = a

            ' The input is "percent" or "percent,mode". Example: "80,1" gives kPercent 80 and
            ' Index2 1, passed on as the ratio 0.8; without a comma Index2 stays 0.
            p = InStr(a, ",")
            If p > 0 Then
                kPercent = CSng(Eval(Strings.Left(a, p - 1)).Real)
                Index2 = CInt2(Eval(Mid(a, p + 1)).Real)
            Else
                kPercent = CSng(Eval(a).Real)
            End If
        End If

        StartDeform(bUndoSetTrapezoid)

        For Each MfA As MfMake In MfCollection(MfPage)
            If MfA.Selected And MfA.NoParent Then
                ClearOperation()
                Dim nMinX As Single = MfA.MinX2, nMinY As Single = MfA.MinY2
                Dim nMaxX As Single = MfA.MaxX2, nMaxY As Single = MfA.MaxY2
                MfA.Trapezoid(nMinX, nMinY, nMaxX, nMaxY, Index, kPercent / 100, Index2)
                bEditFlag = True
            End If
        Next

        EndDeform()
        Redraw()
    End Sub
    ''' <summary>
    ''' Applies the affine map fixed by three dragged corner points to all selected objects. Corners
    ''' A (MinX, MinY), B (MinX, MaxY) and C (MaxX, MaxY) of the active object's box, and their new
    ''' places from XTransformX/Y(0..2), fix the map.
    ''' </summary>
    Private Sub EndXTransform()
        Dim MfA As MfMake = MfActive
        '移動前の位置
        Dim X0A As Single = MfA.MinX2, Y0A As Single = MfA.MinY2
        Dim X0B As Single = MfA.MinX2, Y0B As Single = MfA.MaxY2
        Dim X0C As Single = MfA.MaxX2, Y0C As Single = MfA.MaxY2
        '移動後の位置
        Dim X1A As Single = XTransformX(0), Y1A As Single = XTransformY(0)
        Dim X1B As Single = XTransformX(1), Y1B As Single = XTransformY(1)
        Dim X1C As Single = XTransformX(2), Y1C As Single = XTransformY(2)
        ' Differences between corner pairs cancel the translation, leaving the 2×2 linear part to
        ' solve.
        Dim Dx01AB As Single = X0A - X0B, Dx01BC As Single = X0B - X0C
        Dim Dy01AB As Single = Y0A - Y0B, Dy01BC As Single = Y0B - Y0C
        Dim Dx12AB As Single = X1A - X1B, Dx12BC As Single = X1B - X1C
        Dim Dy12AB As Single = Y1A - Y1B, Dy12BC As Single = Y1B - Y1C

        Dim k As Single
        ' k is the determinant of the old corner differences; with width w and height h it equals
        ' -w·h, so a box with zero width or height makes no change. Solving gives Ma = (X1C -
        ' X1B)/w and Mc = (Y1C - Y1B)/w.
        k = Dx01AB * Dy01BC - Dx01BC * Dy01AB
        If k <> 0 Then
            Dim Ma As Single = (Dx12AB * Dy01BC - Dx12BC * Dy01AB) / k
            Dim Mc As Single = (Dy12AB * Dy01BC - Dy12BC * Dy01AB) / k
            ' This k is the first one with its sign flipped, giving Mb = (X1B - X1A)/h and Md =
            ' (Y1B - Y1A)/h.
            k = Dx01BC * Dy01AB - Dx01AB * Dy01BC
            If k <> 0 Then
                Dim Mb As Single = (Dx01BC * Dx12AB - Dx01AB * Dx12BC) / k
                Dim Md As Single = (Dx01BC * Dy12AB - Dx01AB * Dy12BC) / k
                ' L0 and L1 make corner A land on its new place. Example: box (0,0)-(10,20) moved
                ' to A' (5,5), B' (5,25) and C' (15,25) gives Ma 1, Mb 0, Mc 0, Md 1, L0 5 and L1
                ' 5, a plain shift.
                Dim L0 As Single = X1A - Ma * X0A - Mb * Y0A
                Dim L1 As Single = Y1A - Mc * X0A - Md * Y0A
                StartDeform(bUndoSetXTransform)
                ClearOperation()
                ' MfA is reused as the loop variable, and ClearOperation runs once before the loop
                ' rather than once per object.
                For Each MfA In MfCollection(MfPage)
                    If MfA.Selected And MfA.NoParent Then
                        MfA.FreeTransform(Ma, Mb, L0, Mc, Md, L1)
                        bEditFlag = True
                    End If
                Next
                EndDeform()
                StatusBarHelp("")
                Redraw()
            End If
        End If
    End Sub
#End Region
End Class
