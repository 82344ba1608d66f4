' Handles the floating color palette and font choices for the main form, applying a picked color,
' transparency or font to the selected objects on the current page and to the template used for
' new objects. The line, background and text buttons set WhichColor, pre-focus the current value
' and pop picColor up above ToolStrip2. A palette click then goes to LetColor, and the transparent
' button goes to LetTransparent. Both of these record undo first, edit the objects, collect
' composite objects for rebuilding, hide the palette and redraw. LetFont works the same way for
' fonts, fed either by FontDialog1 or by a font-name menu item.
#Region "Imports"
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
#End Region

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' OLE color integer of the last palette swatch clicked, as produced by ColorTranslator.ToOle
	''' in btnColor_Click.
	''' </summary>
	Private LastUsedColor As Integer
	
	'The template for new objects.
	
	'The format of numbers displayed as coords.

    Private WhichColor As WhichColorConstants

    ''' <summary>
    ''' Button that should take focus the next time picColor paints; the color buttons set it to
    ''' btnTransparentColor when the current attribute is invisible or transparent, and
    ''' picColor_Paint clears it after use.
    ''' </summary>
    Private btnColorSelected As Button

    ''' <summary>
    ''' Italic toggling is handed off entirely to DoItalic.
    ''' </summary>
    Private Sub btnItalic_Click(sender As Object, e As EventArgs) Handles btnItalic.Click
        DoItalic()
    End Sub

    ''' <summary>
    ''' Normalizes two corner points into a top-left position and a non-negative width and height
    ''' for the status panels. For example, X1=30 and X2=10 give X=10 and Dx=20, while equal values
    ''' such as Y1=Y2=5 fall to the Else branch and give Y=5 and Dy=0.
    ''' </summary>
    Private Sub PosSize(X1 As Single, Y1 As Single, X2 As Single, Y2 As Single)
        Dim X As Single, Y As Single, Dx As Single, Dy As Single

        If X1 < X2 Then
            X = X1
            Dx = X2 - X1
        Else
            X = X2
            Dx = X1 - X2
        End If
        If Y1 < Y2 Then
            Y = Y1
            Dy = Y2 - Y1
        Else
            Y = Y2
            Dy = Y1 - Y2
        End If
        ' Each panel text ends with a space, and the width and height are joined by a
        ' multiplication sign.
        pnlPos.Text = "x" & CoordFormat(X) & ", y" & CoordFormat(Y) & " "
        pnlSize.Text = "w" & CoordFormat(Dx) & "×h" & CoordFormat(Dy) & " "
    End Sub

    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '    機能: 符号なし整数または浮動小数点数を文字列に変換する。
    '          ただし Convert2String とは異なり、指数形式にならない。
    'パラメータ: Value ＝ 対象となる数字
    '    戻値: 文字列
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    Private Function Format(ByVal Value As Single) As String
        ' The number of decimals comes from CoordFmtStr: every character after its first "."
        ' counts as one digit. With two such characters, coef is 100, and 3.14159 is passed to
        ' Sng2Int as 314.159 and then divided back by 100. With no ".", Value goes to Sng2Int
        ' unscaled. Trim turns the numeric result into the returned string.
        Dim i As Integer, coef As Single

        i = InStr(CoordFmtStr, ".")
        If i = 0 Then
            Format = Trim(Sng2Int(Value))
        Else
            coef = 10 ^ Len(Mid$(CoordFmtStr, i + 1))
            Format = Trim(Sng2Int(Value * coef) / coef)
        End If
    End Function

    ''' <summary>
    ''' Whenever the palette loses focus, ToolStrip2 is made usable again if it had been disabled.
    ''' </summary>
    Private Sub picColor_LostFocus(sender As Object, e As EventArgs) Handles picColor.LostFocus
        If Not ToolStrip2.Enabled Then ToolStrip2.Enabled = True
    End Sub

    ''' <summary>
    ''' Focus is moved during Paint because the palette must be on screen before Select can take
    ''' effect. Clearing the field means later repaints do not steal focus again.
    ''' </summary>
    Private Sub picColor_Paint(sender As Object, e As PaintEventArgs) Handles picColor.Paint
        If btnColorSelected IsNot Nothing Then
            btnColorSelected.Select()
            btnColorSelected = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Takes at most one undo snapshot, and only if some object on the current page is
    ''' GroupSelected. Exit For prevents repeated SetUndo calls, and an empty page records nothing.
    ''' </summary>
    Private Sub SetUndoIfGroupSelected()
        For Each m As MfMake In MfCollection(MfPage)
            If m.GroupSelected Then
                SetUndo(Nothing)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies OLE color c to the attribute chosen by WhichColor, so WhichColor must be set before
    ''' this runs. Composite objects are gathered by kind and rebuilt only after every object has
    ''' been changed.
    ''' </summary>
    Private Sub LetColor(c As Integer)
        Dim m As MfMake, LineColor0 As Boolean, BackColor0 As Boolean
        Dim Axes As MfPageObj = Nothing, Plots As MfPageObj = Nothing, Bunpu As MfPageObj = Nothing
        Dim Draws As MfPageObj = Nothing, Barg As MfPageObj = Nothing
        ' The undo snapshot is taken before any property changes, and only when the property bit
        ' is set in pubUndoLevel, so undo restores the old colors.
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then
            SetUndoIfGroupSelected()
        End If
        Select Case WhichColor
            Case WhichColorConstants.WC_LINE
                ' The line branch filters on GroupSelected, while the fill, background and text
                ' branches filter on GroupSelectedDontCare.
                For Each mm As MfMake In MfCollection(MfPage)
                    m = mm
                    With m
                        If .GroupSelected Then
                            .LineColor = c
                            ' Coloring an invisible line switches it to solid so the new color
                            ' actually shows.
                            If .LineStyle = LineStyleConstants.Invisible Then .LineStyle = LineStyleConstants.Solid
                            Select Case .FundType
                                Case "axis"
                                    If Axes Is Nothing Then Axes = New MfPageObj
                                    Axes.Add(m)
                                Case "draw"
                                    If Draws Is Nothing Then Draws = New MfPageObj
                                    Draws.Add(m)
                                Case "threed"
                                    If Plots Is Nothing Then Plots = New MfPageObj
                                    Plots.Add(m)
                                Case "bunpu"
                                    If Bunpu Is Nothing Then Bunpu = New MfPageObj
                                    Bunpu.Add(m)
                                Case "string"
                                    ' Top-level strings and tables still receive the color, but
                                    ' they only raise a flag here, so each alert appears at most
                                    ' once after the loop rather than once per object.
                                    If .MfParent Is Nothing Then LineColor0 = True
                                Case "table"
                                    If .MfParent Is Nothing Then BackColor0 = True
                            End Select
                        End If
                    End With
                Next
                If LineColor0 Then AlertStringAlone("線の色")
                If BackColor0 Then AlertTable("罫線の色")
                ' The template gets the same color and line-style rule, so objects created later
                ' match.
                With MfTemplate
                    .LineColor = c
                    If .LineStyle = LineStyleConstants.Invisible Then .LineStyle = LineStyleConstants.Solid
                End With
            Case WhichColorConstants.WC_FILL
                For Each mm As MfMake In MfCollection(MfPage)
                    m = mm
                    With m
                        ' Page and rectangle area objects are never filled, even when they are
                        ' selected.
                        If .FundType <> "rectarea" And .FundType <> "pagearea" AndAlso .GroupSelectedDontCare Then
                            .FillColor = c
                            ' A transparent fill is turned solid, otherwise the new fill color
                            ' would have no visible effect.
                            If .FillStyle = FillStyleConstants.FSTransparent Then .FillStyle = FillStyleConstants.FSSolid
                            Select Case .FundType
                                Case "axis"
                                    If Axes Is Nothing Then Axes = New MfPageObj
                                    Axes.Add(m)
                                Case "draw"
                                    If Draws Is Nothing Then Draws = New MfPageObj
                                    Draws.Add(m)
                                Case "threed"
                                    If Plots Is Nothing Then Plots = New MfPageObj
                                    Plots.Add(m)
                                Case "bunpu"
                                    If Bunpu Is Nothing Then Bunpu = New MfPageObj
                                    Bunpu.Add(m)
                                Case "bargraph"
                                    ' Only bar graphs whose BGStyle has the 512 bit set are queued
                                    ' for rebuilding.
                                    If (.BGStyle And 512) <> 0 Then
                                        If Barg Is Nothing Then Barg = New MfPageObj
                                        Barg.Add(m)
                                    End If
                                Case "string"
                                    ' The flag variables are reused with swapped roles here:
                                    ' strings set BackColor0 and tables set LineColor0, and the
                                    ' alerts below follow that swap.
                                    If .MfParent Is Nothing Then BackColor0 = True
                                Case "table"
                                    If .MfParent Is Nothing Then LineColor0 = True
                            End Select
                        End If
                    End With
                Next
                If BackColor0 Then AlertStringAlone("塗りつぶしの色")
                If LineColor0 Then AlertTable("背景色")
                With MfTemplate
                    .FillColor = c
                    If .FillStyle = FillStyleConstants.FSTransparent Then .FillStyle = FillStyleConstants.FSSolid
                End With
            Case WhichColorConstants.WC_BACK
                For Each mm As MfMake In MfCollection(MfPage)
                    m = mm
                    With m
                        If .GroupSelectedDontCare Then
                            ' Strings that belong to an axis, bar graph or 3D plot are skipped.
                            ' For every other object, an opaque BkMode is forced so the background
                            ' color is drawn.
                            If Not (.IsStringInAxis Or .IsStringInBarGraph Or .IsStringIn3DPlot) Then
                                .BkColor = c
                                .BkMode = MfMake.BkModeConstants.BKM_OPAQUE
                                ' For a background change, only draw-type group objects are queued
                                ' for rebuilding.
                                If .FigType = FigTypeConstants.FIG_GROUP Then
                                    If .FundType = "draw" Then
                                        If Draws Is Nothing Then Draws = New MfPageObj
                                        Draws.Add(m)
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next
                With MfTemplate
                    .BkColor = c
                    .BkMode = MfMake.BkModeConstants.BKM_OPAQUE
                End With
            Case WhichColorConstants.WC_TEXT
                ' This loop reuses the outer m directly and queues every selected draw object,
                ' whatever its FigType.
                For Each m In MfCollection(MfPage)
                    If m.GroupSelectedDontCare Then
                        m.TextColor = c
                        If m.FundType = "draw" Then
                            If Draws Is Nothing Then Draws = New MfPageObj
                            Draws.Add(m)
                        End If
                    End If
                Next
                MfTemplate.TextColor = c
        End Select
        ' Rebuilds run only after all property edits, in this order: bar graphs, 3D plots, axes,
        ' draw plots, then distribution graphs. Axes and Draws are passed even when they are
        ' Nothing.
        If Not Barg Is Nothing Then
            For Each m In Barg
                UpdateBarGraph(m)
            Next
        End If
        If Not Plots Is Nothing Then
            For Each m In Plots
                UpdateThreeDPlot(m)
            Next
        End If
        UpdateGraphAxes(Axes)
        UpdateDrawPlots(Draws)
        If Not Bunpu Is Nothing Then
            For Each m In Bunpu
                UpdateBunpuGraph(m, False, 0, 0)
            Next
        End If
        ' The palette is closed, the page is redrawn, the document is marked edited and keyboard
        ' focus goes back to the canvas.
        picColor.Hide()
        Redraw(False)
        bEditFlag = True
        picCanvas.Focus()
    End Sub

    ''' <summary>
    ''' Shared handler for all 72 swatches, 56 preset and 16 user colors; the sender's BackColor is
    ''' the chosen color.
    ''' </summary>
    Private Sub btnColor_Click(sender As Object, e As EventArgs) Handles _
        btnColor_0.Click, btnColor_1.Click, btnColor_2.Click, btnColor_3.Click, btnColor_4.Click,
        btnColor_5.Click, btnColor_6.Click, btnColor_7.Click, btnColor_8.Click, btnColor_9.Click,
        btnColor_10.Click, btnColor_11.Click, btnColor_12.Click, btnColor_13.Click, btnColor_14.Click,
        btnColor_15.Click, btnColor_16.Click, btnColor_17.Click, btnColor_18.Click, btnColor_19.Click,
        btnColor_20.Click, btnColor_21.Click, btnColor_22.Click, btnColor_23.Click, btnColor_24.Click,
        btnColor_25.Click, btnColor_26.Click, btnColor_27.Click, btnColor_28.Click, btnColor_29.Click,
        btnColor_30.Click, btnColor_31.Click, btnColor_32.Click, btnColor_33.Click, btnColor_34.Click,
        btnColor_35.Click, btnColor_36.Click, btnColor_37.Click, btnColor_38.Click, btnColor_39.Click,
        btnColor_40.Click, btnColor_41.Click, btnColor_42.Click, btnColor_43.Click, btnColor_44.Click,
        btnColor_45.Click, btnColor_46.Click, btnColor_47.Click, btnColor_48.Click, btnColor_49.Click,
        btnColor_50.Click, btnColor_51.Click, btnColor_52.Click, btnColor_53.Click, btnColor_54.Click,
        btnColor_55.Click, btnColorUser_0.Click, btnColorUser_1.Click, btnColorUser_2.Click, btnColorUser_3.Click,
        btnColorUser_4.Click, btnColorUser_5.Click, btnColorUser_6.Click, btnColorUser_7.Click, btnColorUser_8.Click,
        btnColorUser_9.Click, btnColorUser_10.Click, btnColorUser_11.Click, btnColorUser_12.Click, btnColorUser_13.Click,
        btnColorUser_14.Click, btnColorUser_15.Click

        Dim btnButton As Button = CType(sender, Button)

        ' Colors are kept as OLE integers in the object model, so the swatch color is converted
        ' before it is stored and applied.
        LastUsedColor = ColorTranslator.ToOle(btnButton.BackColor)

        LetColor(LastUsedColor)

    End Sub

    Private Sub btnLineColor_Click(sender As Object, e As EventArgs) Handles btnLineColor.Click
        ' WhichColor must be set first, because LetColor and LetTransparent branch on it after the
        ' palette closes.
        WhichColor = WhichColorConstants.WC_LINE
        With MfAttr()
            ' An invisible line has no meaningful color, so the transparent button is given focus
            ' instead of a swatch.
            If .LineStyle <> LineStyleConstants.Invisible Then
                SelectColor(.LineColor)
            Else
                btnColorSelected = btnTransparentColor
            End If
        End With
        btnTransparentColor.Enabled = True
        With picColor
            ' The palette's bottom edge is placed on ToolStrip2's top edge, left-aligned with the
            ' button that opened it.
            .Location = New Point(btnLineColor.Bounds.Left, ToolStrip2.Top - .Height)
            .BringToFront()
            ' If the palette is already visible, Refresh forces a Paint so the pending
            ' btnColorSelected focus is still applied.
            If .Visible Then
                .Refresh()
            Else
                .Show()
            End If
        End With
    End Sub

    Private Sub btnBackColor_Click(sender As Object, e As EventArgs) Handles btnBackColor.Click
        WhichColor = WhichColorConstants.WC_BACK
        With MfAttr()
            ' Only an opaque background shows its color; a transparent background pre-focuses the
            ' transparent button.
            If .BkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                SelectColor(.BkColor)
            Else
                btnColorSelected = btnTransparentColor
            End If
        End With
        btnTransparentColor.Enabled = True
        With picColor
            .Location = New Point(btnBackColor.Bounds.Left, ToolStrip2.Top - .Height)
            .BringToFront()
            If .Visible Then
                .Refresh()
            Else
                .Show()
            End If
        End With
    End Sub

    Private Sub btnTextColor_Click(sender As Object, e As EventArgs) Handles btnTextColor.Click
        'NOTE: Transparent button is disabled because this cannot be done with TextColor property (unless finding hidden property). No significant difference in output.
        WhichColor = WhichColorConstants.WC_TEXT
        ' Unlike the line and background buttons, this one never sets btnColorSelected.
        SelectColor(MfAttr().TextColor)
        btnTransparentColor.Enabled = False
        With picColor
            .Location = New Point(btnTextColor.Bounds.Left, ToolStrip2.Top - .Height)
            .BringToFront()
            If .Visible Then
                .Refresh()
            Else
                .Show()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads the 16 user swatches from the stored settings under keys "0" to "15", defaulting each
    ''' to white (&amp;HFFFFFF). On Error Resume Next leaves a swatch unchanged if its entry cannot
    ''' be read, and loading moves on to the next one.
    ''' </summary>
    Private Sub LoadCustColors()
        On Error Resume Next
        'CustColors
        For i As Integer = 0 To 15
            btnColorUser(i).BackColor = ColorTranslator.FromOle(CInt2(GetSetting("メタファイル コンポーザ", "CustColors", CStr(i), CStr(&HFFFFFF))))
        Next
        ' Tooltips are assigned after the custom colors are loaded so they describe the loaded
        ' colors. Only controls as wide as a swatch get one.
        For Each c As Control In picColor.Controls
            If c.Width = btnColor_0.Width Then
                ToolTipColor.SetToolTip(c, ColorTipText(c.BackColor))
            End If
        Next
    End Sub

    Public Sub SaveCustColors()
        Try
            With picColor.Controls
                For i As Integer = 0 To 15
                    ' Buttons are found by name and each color is written as an OLE integer string
                    ' under the same keys that LoadCustColors reads.
                    SaveSetting("メタファイル コンポーザ", "CustColors", CStr(i), CStr(ColorTranslator.ToOle(.Item("btnColorUser_" & CStr(i)).BackColor)))
                Next
            End With
        Catch ex As Exception
            'OK, then I'll just not save the color.
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors LetColor but hides the line, clears the fill or makes the background transparent
    ''' instead of setting a color. When WhichColor is WC_TEXT, no case matches, and only the hide,
    ''' redraw and edited flag take effect.
    ''' </summary>
    Private Sub LetTransparent()
        Dim m As MfMake, LineColor0 As Boolean, BackColor0 As Boolean
        Dim Plots As MfPageObj = Nothing, Bunpu As MfPageObj = Nothing, Draws As MfPageObj = Nothing
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then
            SetUndoIfGroupSelected()
        End If
        Select Case WhichColor
            Case WhichColorConstants.WC_LINE
                For Each mm As MfMake In MfCollection(MfPage)
                    m = mm
                    With m
                        If .GroupSelected Then
                            ' Lines are hidden through LineStyle, so their LineColor is kept and
                            ' comes back if a color is applied later.
                            .LineStyle = LineStyleConstants.Invisible
                            Select Case .FundType
                                Case "threed"
                                    If Plots Is Nothing Then Plots = New MfPageObj
                                    Plots.Add(m)
                                Case "draw"
                                    If Draws Is Nothing Then Draws = New MfPageObj
                                    Draws.Add(m)
                                Case "bunpu"
                                    If Bunpu Is Nothing Then Bunpu = New MfPageObj
                                    Bunpu.Add(m)
                                Case "string"
                                    If .MfParent Is Nothing Then LineColor0 = True
                                Case "table"
                                    If .MfParent Is Nothing Then BackColor0 = True
                            End Select
                        End If
                    End With
                Next
                If LineColor0 Then AlertStringAlone("線の色")
                If BackColor0 Then AlertTable("罫線の色")
                With MfTemplate
                    .LineStyle = LineStyleConstants.Invisible
                End With
            Case WhichColorConstants.WC_FILL
                For Each mm As MfMake In MfCollection(MfPage)
                    m = mm
                    With m
                        ' Unlike LetColor, this fill branch does not exclude page or rectangle
                        ' area objects.
                        If .GroupSelectedDontCare Then
                            .FillStyle = FillStyleConstants.FSTransparent
                            Select Case .FundType
                                Case "threed"
                                    If Plots Is Nothing Then Plots = New MfPageObj
                                    Plots.Add(m)
                                Case "draw"
                                    If Draws Is Nothing Then Draws = New MfPageObj
                                    Draws.Add(m)
                                Case "bunpu"
                                    If Bunpu Is Nothing Then Bunpu = New MfPageObj
                                    Bunpu.Add(m)
                                Case "string"
                                    If .MfParent Is Nothing Then BackColor0 = True
                                Case "table"
                                    If .MfParent Is Nothing Then LineColor0 = True
                            End Select
                        End If
                    End With
                Next
                If BackColor0 Then AlertStringAlone("塗りつぶしの色")
                If LineColor0 Then AlertTable("背景色")
                With MfTemplate
                    .FillStyle = FillStyleConstants.FSTransparent
                End With
            Case WhichColorConstants.WC_BACK
                For Each mm As MfMake In MfCollection(MfPage)
                    m = mm
                    With m
                        If .GroupSelectedDontCare Then
                            .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                            If .FigType = FigTypeConstants.FIG_GROUP Then
                                If .FundType = "draw" Then
                                    If Draws Is Nothing Then Draws = New MfPageObj
                                    Draws.Add(m)
                                End If
                            End If
                        End If
                    End With
                Next
                With MfTemplate
                    .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                End With
        End Select
        ' Only 3D plots, distribution graphs and draw groups are rebuilt here; axes and bar graphs
        ' are not collected on this path.
        If Not Plots Is Nothing Then
            For Each m In Plots
                UpdateThreeDPlot(m)
            Next
        End If
        If Not Bunpu Is Nothing Then
            For Each m In Bunpu
                UpdateBunpuGraph(m, False, 0!, 0!)
            Next
        End If
        If Not Draws Is Nothing Then
            UpdateDrawPlots(Draws)
        End If
        ' Unlike LetColor, focus is not moved back to the canvas afterwards.
        picColor.Hide()
        Redraw(False)
        bEditFlag = True
    End Sub

    Private Sub btnTransparentColor_Click(sender As Object, e As EventArgs) Handles btnTransparentColor.Click
        LetTransparent()
    End Sub

    ''' <summary>
    ''' An empty s opens FontDialog1, seeded from the current attributes. A non-empty s comes from a
    ''' menu item and applies only the font name and charset cs.
    ''' </summary>
    Private Sub LetFont(ByVal s As String, ByVal cs As Byte)
        Dim m As MfMake, SizeStyle As Boolean
        If s = "" Then
            With MfAttr()
                Dim fs As System.Drawing.FontStyle = FontStyle.Regular
                If .FontBold Then fs = fs Or FontStyle.Bold
                If .FontItalic Then fs = fs Or FontStyle.Italic
                If .FontUnderline Then fs = fs Or FontStyle.Underline
                If .FontStrikethru Then fs = fs Or FontStyle.Strikeout
                ' A name beginning with "@" marks a vertical GDI font, so the Font constructor is
                ' told to create it as vertical.
                If LCase$(.FontName) Like "@*" Then
                    FontDialog1.Font = New Font(.FontName, .FontSize, fs, GraphicsUnit.Point, CByte(.FontCharSet), True)
                Else
                    FontDialog1.Font = New Font(.FontName, .FontSize, fs, GraphicsUnit.Point, CByte(.FontCharSet))
                End If
                FontDialog1.Color = ColorTranslator.FromOle(.TextColor)
                ' Cancelling the dialog exits before any undo snapshot or change is made.
                If FontDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If FontDialog1.Font.GdiVerticalFont Then
                        s = "@" & FontDialog1.Font.Name
                    Else
                        s = FontDialog1.Font.Name
                    End If
                    cs = FontDialog1.Font.GdiCharSet
                    ' SizeStyle records whether anything besides name and charset was changed,
                    ' including the text color.
                    If .FontSize <> FontDialog1.Font.SizeInPoints Then SizeStyle = True
                    If .FontBold <> FontDialog1.Font.Bold Then SizeStyle = True
                    If .FontItalic <> FontDialog1.Font.Italic Then SizeStyle = True
                    If .FontUnderline <> FontDialog1.Font.Underline Then SizeStyle = True
                    If .FontStrikethru <> FontDialog1.Font.Strikeout Then SizeStyle = True
                    If ColorTranslator.FromOle(.TextColor) <> FontDialog1.Color Then SizeStyle = True
                    If SizeStyle Then
                        ' Choice 0 applies the name only, choice 1 applies all attributes, and any
                        ' other result aborts with nothing changed. When nothing else differs,
                        ' only the name and charset are applied.
                        Select Case ChooseBox("フォントの設定", _
                                    "フォント名のみを適用(&F)*|太字、斜体、サイズは適用しません。", _
                                    "フォント名以外の属性も適用(&A)|太字、斜体、サイズなども適用します。", _
                                    "キャンセル#")
                            Case 0 : SizeStyle = False
                            Case 1 : SizeStyle = True
                            Case Else : Exit Sub
                        End Select
                    Else : SizeStyle = False
                    End If
                Else : Exit Sub
                End If
            End With
        End If
        ' The undo snapshot is taken only after the user has committed, so a cancelled dialog
        ' records nothing.
        If (pubUndoLevel And UndoLevelConstants.UNDOLEVEL_PROP) > 0 Then
            SetUndoIfGroupSelected()
        End If
        ' Draws is always created, so UpdateDrawPlots gets a group even when it is empty.
        Dim Draws As New MfPageObj
        Dim f As Font
        If SizeStyle Then
            f = FontDialog1.Font
        Else
            ' In name-only mode, a regular-style font at the current size is built just to carry
            ' the name, charset and vertical flag.
            If LCase$(s) Like "@*" Then
                f = New Font(s, MfAttr().FontSize, FontStyle.Regular, GraphicsUnit.Point, cs, True)
            Else
                f = New Font(s, MfAttr().FontSize, FontStyle.Regular, GraphicsUnit.Point, cs)
            End If
        End If
        For Each mm As MfMake In MfCollection(MfPage)
            m = mm
            With m
                If .GroupSelected Then
                    If SizeStyle Then
                        If f.GdiVerticalFont Then
                            .FontName = "@" & f.Name
                        Else
                            .FontName = f.Name
                        End If
                        .FontCharSet = f.GdiCharSet
                        .FontSize = f.SizeInPoints
                        .FontBold = f.Bold
                        .FontItalic = f.Italic
                        .FontUnderline = f.Underline
                        .FontStrikethru = f.Strikeout
                        .TextColor = ColorTranslator.ToOle(FontDialog1.Color)
                    Else
                        If f.GdiVerticalFont Then
                            .FontName = "@" & f.Name
                        Else
                            .FontName = f.Name
                        End If
                        .FontCharSet = f.GdiCharSet
                    End If
                    ' Tables are re-laid out without a dialog because their layout depends on the
                    ' font.
                    If .FundType = "table" Then EditTable(m, ConvertModeConstants.CONVERT_NODIALOG, 0, 0!, 0!)
                    If .FundType = "draw" Then
                        Draws.Add(m)
                    End If
                End If
            End With
        Next
        UpdateDrawPlots(Draws)
        ' The template follows the same name-only or full-attribute rule as the selected objects.
        With MfTemplate
            If SizeStyle Then
                If f.GdiVerticalFont Then
                    .FontName = "@" & f.Name
                Else
                    .FontName = f.Name
                End If
                .FontCharSet = f.GdiCharSet
                .FontSize = f.SizeInPoints
                .FontBold = f.Bold
                .FontItalic = f.Italic
                .FontUnderline = f.Underline
                .FontStrikethru = f.Strikeout
                .TextColor = ColorTranslator.ToOle(FontDialog1.Color)
            Else
                If f.GdiVerticalFont Then
                    .FontName = "@" & f.Name
                Else
                    .FontName = f.Name
                End If
                .FontCharSet = f.GdiCharSet
            End If
        End With
        bEditFlag = True
        Redraw(False)
        ' The applied font is added to the font-name menu so it can be chosen again directly.
        If f.GdiVerticalFont Then
            AddFontName("@" & f.Name, f.GdiCharSet)
        Else
            AddFontName(f.Name, f.GdiCharSet)
        End If
    End Sub

    Private Sub AddFontName(ByVal t As String, ByVal cs As Byte)
        'An item named |t| with the CharSet of |cs| is added to the
        'font name drop-down list, unless it is already there.
        Dim n As ToolStripMenuItem
        ' Duplicates are detected by exact Text match, with the "@" prefix included.
        For Each n In btnFontName.DropDownItems
            If n.Text = t Then Exit Sub
        Next
        n = New ToolStripMenuItem
        n.Text = t
        n.Tag = cs
        ' The item is drawn in its own font at 9 points as a preview, and Tag keeps the charset
        ' for PopupMenuFont_Add_Click.
        n.Font = New Font(t, 9, FontStyle.Regular, GraphicsUnit.Point, cs)
        AddHandler n.Click, AddressOf PopupMenuFont_Add_Click
        ' Each new item is inserted before the last existing entry, so that entry stays at the
        ' bottom of the list.
        btnFontName.DropDownItems.Insert(btnFontName.DropDownItems.Count - 1, n)
    End Sub

    Private Sub PopupMenuFont_Add_Click(sender As Object, e As EventArgs)
        ' The font name comes from the item's Text and the charset from its Tag, both set in
        ' AddFontName.
        LetFont(CType(sender, ToolStripMenuItem).Text, CType(CType(sender, ToolStripMenuItem).Tag, Byte))
    End Sub

    Private Sub PopupMenuFont_Mincho_Click(sender As Object, e As EventArgs) Handles PopupMenuFont_Mincho.Click
        ' Applies a fixed font name with GDI charset &H80, the Shift-JIS character set, going
        ' through the name-only path of LetFont.
        LetFont("ＭＳ 明朝", &H80)
    End Sub
End Class
