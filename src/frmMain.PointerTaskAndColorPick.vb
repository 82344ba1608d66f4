' Handles two pointer actions of the main form: applying a picked color and responding to a mouse
' press on the canvas. DoGetColor splits cGetColor into red, green and blue, asks where the color
' should go, and writes it to the selected objects and MfTemplate, to the user palette, or to the
' clipboard. PointerTask reads CanvasMouseButton and flags set by earlier mouse handling
' (bPointFlag, bColMove, bRowMove, pubGuideShow). From these it decides whether the press starts a
' point drag, a guideline drag, a range selection, an object move, a table cell copy or a
' right-button task. It leaves that decision in shared fields such as MoveX, MoveY, bMoveFlag,
' bRangeFlag, bFirstMove and bCellCopy for later mouse handling, and it sets the canvas cursor
' from the cursor arrays declared here.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Context menu shown by a right-button press within 4 screen pixels of either guideline.
    ''' </summary>
    Friend WithEvents PopupMenuGuideB As System.Windows.Forms.ContextMenuStrip

    ''' <summary>
    ''' Set True together with bMoveFlag when PointerTask starts moving selected objects.
    ''' </summary>
    Dim bFirstMove As Boolean
    ''' <summary>
    ''' Starting table cell column and row for a Ctrl table copy; bCellCopy becomes True only when
    ''' both are zero or more.
    ''' </summary>
    Dim nCellColStart, nCellRowStart As Integer

    ''' <summary>
    ''' Set False when a point drag or a Shift range selection begins.
    ''' </summary>
    Dim CanvasAutoRedraw As Boolean
    ''' <summary>
    ''' Format pattern used by CoordFormat.
    ''' </summary>
    Dim CoordFmtStr As String
    ''' <summary>
    ''' Each cursor array is indexed by nCursorMode; PointerTask compares the canvas cursor with
    ''' curPointTblCopy to detect a table copy press, and sets curCopy, curMoveLocked or curMove
    ''' when a move begins.
    ''' </summary>
    Dim curPointTblCopy() As Cursor
    Dim curMove() As Cursor
    Dim curMoveLocked() As Cursor
    Dim curCopy() As Cursor

    Private Sub DoGetColor()

        ' A failing step is skipped and execution continues with the next statement, so a failed
        ' dialog or clipboard call does not raise out of this method.
        On Error Resume Next

        Dim i As Integer
        Dim mf As MfMake
        ' The returned menu index picks the target: 0 LineColor, 1 FillColor, 2 TextColor, 3
        ' BkColor, 4 user palette, 5 clipboard; any other value does nothing.
        Dim Mesg, MenuItem(6) As String
        Dim bSelect As Boolean
        Dim Selection As Integer
        Dim cR, cG, cB As Integer

        '色の適用先を指定する"取得した色"選択フォーム表示　2014/7/5
        MenuItem(0) = "線の色(&L)"
        MenuItem(1) = "塗りつぶしの色(&F)"
        MenuItem(2) = "文字の色(&T)"
        MenuItem(3) = "文字の背景色及び間隙色(&B)"
        MenuItem(4) = "ユーザー定義色(&U)"
        MenuItem(5) = "クリップボードにRGB値をコピー(&C)"
        MenuItem(6) = "キャンセル#"

        bSelect = AnySelection()
        ' Red is in the low byte of cGetColor, green in the next and blue in the third; &H336699
        ' gives R=&H99 (153), G=&H66 (102), B=&H33 (51).
        cR = (cGetColor) And &HFF
        cG = (cGetColor \ &H100) And &HFF
        cB = (cGetColor \ &H10000) And &HFF
        ' Hex drops leading zeros, so five zeros are prefixed and the last six digits kept: pure
        ' red gives "FF", then "00000FF", then "0000FF".
        Mesg = "取得した色<BR 2>　R=" & cR & ",G=" & cG & ",B=" & cB & "<BR>　HEX=" & Microsoft.VisualBasic.Right("00000" & Hex(RGB(cR, cG, cB)), 6) & "<BR 2>この色の適用先を選択してください。"

        ' Only the first selected object found decides which item gets an asterisk appended: text
        ' for a fundamental figure with a caption, fill for one without, line for any other figure
        ' type.
        If bSelect Then
            For Each mf In MfCollection(MfPage)
                If mf.Selected Then
                    If mf.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If Len(mf.Caption) > 0 Then
                            MenuItem(2) = MenuItem(2) & "*"
                        Else
                            MenuItem(1) = MenuItem(1) & "*"
                        End If
                    Else
                        MenuItem(0) = MenuItem(0) & "*"
                    End If
                    Exit For
                End If
            Next

            ' Selection starts at 1; each apply case changes objects only while Selection is above
            ' zero, but sets the template color either way.
            Selection = 1
            Select Case ChooseBoxExCheck("色の取得", Mesg, "選択したオブジェクトに適用(&O)", Selection, MenuItem)

                Case 0
                    If Selection > 0 Then
                        ' Undo is set once before the loop, every group-selected object then gets
                        ' the color, and the canvas is redrawn once after it; cases 1 to 3 repeat
                        ' this for their own property.
                        SetUndo(Nothing)
                        For Each mf In MfCollection(MfPage)
                            If mf.GroupSelected() Then
                                mf.LineColor = cGetColor
                            End If
                        Next
                        Redraw(False)
                    End If
                    MfTemplate.LineColor = cGetColor
                Case 1
                    If Selection > 0 Then
                        SetUndo(Nothing)
                        For Each mf In MfCollection(MfPage)
                            If mf.GroupSelected() Then
                                mf.FillColor = cGetColor
                            End If
                        Next
                        Redraw(False)
                    End If
                    MfTemplate.FillColor = cGetColor
                Case 2
                    If Selection > 0 Then
                        SetUndo(Nothing)
                        For Each mf In MfCollection(MfPage)
                            If mf.GroupSelected() Then
                                mf.TextColor = cGetColor
                            End If
                        Next
                        Redraw(False)
                    End If
                    MfTemplate.TextColor = cGetColor
                Case 3
                    If Selection > 0 Then
                        SetUndo(Nothing)
                        For Each mf In MfCollection(MfPage)
                            If mf.GroupSelected() Then
                                mf.BkColor = cGetColor
                            End If
                        Next
                        Redraw(False)
                    End If
                    MfTemplate.BkColor = cGetColor
                Case 4
                    ' Pending window messages are processed before the message box and palette
                    ' dialog appear.
                    System.Windows.Forms.Application.DoEvents()
                    If Selection > 0 Then
                        GMsgBox("色の適用先としてユーザー定義色を指定したときは、適用先としての選択オブジェクトは無視されます。", MsgBoxStyle.Information, "", Nothing, 0)
                    End If
                    ' The palette is reloaded and copied into the dialog's 16 buttons so it opens
                    ' with the current colors.
                    LoadCustColors()
                    With frmUserColor
                        For i = 0 To 15
                            .btnColorUser(i).BackColor = btnColorUser(i).BackColor
                        Next i
                        ' FromOle reads the same red-in-low-byte order used to split cGetColor
                        ' above.
                        .Color = ColorTranslator.FromOle(cGetColor)
                        ' Centers the dialog over the main form: Left 100, Width 800 and dialog
                        ' width 400 give X = 100 + (800 - 400) / 2 = 300.
                        .Location = New Point(CInt2(Me.Left + (Me.Width - .Width) / 2), CInt2(Me.Top + (Me.Height - .Height) / 2))
                        ' Only OK copies the 16 edited colors back, refreshes each button tooltip
                        ' and saves them.
                        If .ShowDialog(Me) = DialogResult.OK Then
                            For i = 0 To 15
                                btnColorUser(i).BackColor = .btnColorUser(i).BackColor
                                ToolTipColor.SetToolTip(btnColorUser(i), ColorTipText(btnColorUser(i).BackColor))
                            Next i
                            SaveCustColors()
                        End If
                    End With
                Case 5
                    ' Text is written only if ClearClipboard succeeds; for the example color it is
                    ' 153, tab, 102, tab, 51.
                    If ClearClipboard(ClipboardConstants.Text) Then
                        Clipboard.SetText(cR & vbTab & cG & vbTab & cB)
                    End If
                Case Else

            End Select

        Else
            ' With nothing selected the line item always gets the asterisk, and the choices affect
            ' only the template, the palette or the clipboard.
            MenuItem(0) = MenuItem(0) & "*"
            Select Case ChooseBoxEx("色の取得", Mesg, MenuItem)
                Case 0
                    MfTemplate.LineColor = cGetColor
                Case 1
                    MfTemplate.FillColor = cGetColor
                Case 2
                    MfTemplate.TextColor = cGetColor
                Case 3
                    MfTemplate.BkColor = cGetColor
                Case 4
                    System.Windows.Forms.Application.DoEvents()
                    LoadCustColors()
                    With frmUserColor
                        For i = 0 To 15
                            .btnColorUser(i).BackColor = btnColorUser(i).BackColor
                        Next i
                        .Color = ColorTranslator.FromOle(cGetColor)
                        .Location = New Point(CInt2(Me.Left + (Me.Width - .Width) / 2), CInt2(Me.Top + (Me.Height - .Height) / 2))
                        If .ShowDialog(Me) = DialogResult.OK Then
                            For i = 0 To 15
                                btnColorUser(i).BackColor = .btnColorUser(i).BackColor
                                ToolTipColor.SetToolTip(btnColorUser(i), ColorTipText(btnColorUser(i).BackColor))
                            Next i
                            SaveCustColors()
                        End If
                    End With
                Case 5
                    If ClearClipboard(ClipboardConstants.Text) Then
                        Clipboard.SetText(cR & vbTab & cG & vbTab & cB)
                    End If
                Case Else

            End Select

        End If

    End Sub

    Private Sub PointerTask(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Single, ByVal Y As Single)

        Dim Selection As Integer
        Dim mfObject As MfMake
        Dim mfHit As MfMake
        Dim bSelected As Boolean
        Dim bPositionLocked As Boolean
        Dim bShiftKeyDown As Boolean

        ' The cases below treat CanvasMouseButton 1 as left, 2 as right, 3 as left plus right and
        ' 4 as middle.
        If CanvasMouseButton = 1 Then

            ' When bPointFlag is set, a point drag starts from MoveX and MoveY and the method
            ' returns without any hit testing.
            If bPointFlag Then
                '座標点移動
                bPointMove = True
                MoveX = X
                MoveY = Y
                CanvasAutoRedraw = False
                If MfActive IsNot Nothing Then
                    Select Case MfActive.FigType
                        Case FigTypeConstants.FIG_CURVE
                            If MfActive.FundType = "bezier" Then
                                StatusBarHelp("Shift-制御点を非対称に移動")
                            End If
                        Case FigTypeConstants.FIG_BITMAP, FigTypeConstants.FIG_METAFILE, FigTypeConstants.FIG_TEXT, FigTypeConstants.FIG_EXTERNAL
                            ' For bitmap, metafile, text and external figures, bColMove or
                            ' bRowMove starts a column width or row height change; help text
                            ' appears only if vertices are not locked.
                            If bColMove Then
                                If Not MfActive.VertexLocked Then
                                    StatusBarHelp("テーブルの列幅を変更")
                                End If
                                Exit Sub
                            End If
                            If bRowMove Then
                                If Not MfActive.VertexLocked Then
                                    StatusBarHelp("テーブルの行高を変更")
                                End If
                                Exit Sub
                            End If
                            ' The Shift and Ctrl help is shown only for point indexes below 4.
                            If nPointIndex < 4 Then
                                StatusBarHelp("Shift-縦横比を保って変形, Ctrl-正方な図形")
                            End If
                    End Select
                End If
                Exit Sub
            Else
                ' Distances are in canvas units, so they are scaled by ZoomCanvas and compared
                ' with 4 screen pixels: at zoom 2, a press 1.5 units from a guide is 3 pixels away
                ' and counts as near (flag 5, else 0).
                If pubGuideShow Then
                        'ガイドラインに近づいた?
                        If Math.Abs(X - pubGuideX) * ZoomCanvas < 4.0# Then
                            GuideXFlag = 5
                        Else
                            GuideXFlag = 0
                        End If
                        If Math.Abs(Y - pubGuideY) * ZoomCanvas < 4.0# Then
                            GuideYFlag = 5
                        Else
                            GuideYFlag = 0
                        End If
                        If (GuideXFlag = 5) Or (GuideYFlag = 5) Then
                            ' Near both guides gives SizeAll, near only the X guide SizeWE, near
                            ' only the Y guide SizeNS.
                            If GuideXFlag = 5 Then
                                If GuideYFlag = 5 Then
                                    picCanvas.Cursor = Windows.Forms.Cursors.SizeAll
                                Else
                                    picCanvas.Cursor = Windows.Forms.Cursors.SizeWE
                                End If
                            Else
                                picCanvas.Cursor = Windows.Forms.Cursors.SizeNS
                            End If
                            ' The old image is disposed before a new bitmap is built from
                            ' hbmCanvas; guidelines are drawn on it and the press goes straight to
                            ' PointerTaskMove.
                            If picCanvas.Image IsNot Nothing Then
                                picCanvas.Image.Dispose()
                            End If
                            picCanvas.Image = Bitmap.FromHbitmap(New System.IntPtr(hbmCanvas))
                            DrawGuidelines()

                            ShowActiveObjectName(0, 0, Nothing)
                            PointerTaskMove(Button, Shift, X, Y)

                            Exit Sub
                        End If
                End If

            End If

        End If

        ' With no active object every button case returns here, before any hit testing.
        If MfActive Is Nothing Then
            Select Case CanvasMouseButton
                Case 1
                    ' mouse down point is not an object and left button
                    SelectActive(X, Y)
                    ' If SelectActive found nothing, a range selection starts at the press point
                    ' with PrevX and PrevY reset to -1.
                    If MfActive Is Nothing Then
                        bRangeFlag = True
                        MoveX = X
                        MoveY = Y
                        PrevX = -1
                        PrevY = -1
                    End If
                    Exit Sub

                Case 2
                    ' mouse down point is not an object and right button
                    SelectActive(X, Y)
                    RightButtonTask(X, Y)
                    Exit Sub

                Case 3
                    ' mouse down point is not an object and left+right button
                    Exit Sub

                Case 4
                    ' mouse down point is not an object and middle button
                    SelectActive(X, Y)
                    Exit Sub

                Case Else
                    Exit Sub

            End Select

        End If

        If (CanvasMouseButton = 2) Then
            If pubGuideShow Then
                ' right button and guideline selected as movable
                If Math.Abs(X - pubGuideX) * ZoomCanvas < 4.0# Or Math.Abs(Y - pubGuideY) * ZoomCanvas < 4.0# Then
                    PopupMenuGuideB.Show(picCanvas, New Point(CInt2(ZoomCanvas * X), CInt2(ZoomCanvas * Y)))
                    Exit Sub
                End If
            End If
        End If

        ' A middle-button press counts as Shift, so it takes the Shift path below.
        bShiftKeyDown = ShiftKeyDown() Or ((CanvasMouseButton And 4) = 4)

        ' Hit testing tries the active object's points first, then GetHitItem with False, then
        ' with True; the first result that is not Nothing wins.
        If MfActive.NearPoint2(X, Y) >= 0 Then
            mfHit = MfActive
        End If

        If mfHit Is Nothing Then
            mfHit = GetHitItem(X, Y, False, bShiftKeyDown)
        End If
        If mfHit Is Nothing Then
            mfHit = GetHitItem(X, Y, True, bShiftKeyDown)
        End If

        If Not bShiftKeyDown Then
            ' mouse down point is a object and shift key is not pushed
            If mfHit Is Nothing Then
                ' mouse down point is not on a object
                SetMfActive(Nothing, True)
                ' The selection is cleared only when ActiveObjectSelection returns False.
                If Not ActiveObjectSelection() Then ClearSelection()
                Redraw(True)
                Select Case CanvasMouseButton
                    Case 1
                        bRangeFlag = True
                        MoveX = X
                        MoveY = Y
                        PrevX = -1
                        PrevY = -1
                        Exit Sub

                    Case 2
                        RightButtonTask(X, Y)
                        Exit Sub
                End Select

            Else
                ' mouse down point is on a object
                If Not mfHit.Selected Then
                    ' hit object is not selected
                    Select Case CanvasMouseButton
                        ' A press on an unselected object makes it active and selected; the right
                        ' button then also runs RightButtonTask.
                        Case 1
                            SetMfActive(mfHit, True)
                            ActiveObjectSelection()
                            Redraw(True)
                            Exit Sub

                        Case 2
                            SetMfActive(mfHit, True)
                            ActiveObjectSelection()
                            Redraw(True)
                            RightButtonTask(X, Y)
                            Exit Sub
                    End Select

                Else
                    ' hit object is selected
                    If mfHit IsNot MfActive Then
                        SetMfActive(mfHit, True)
                        Redraw(True)
                    End If
                    ' PosLocked only chooses the cursor shown; the move still starts.
                    If MfActive IsNot Nothing Then bPositionLocked = MfActive.PosLocked
                    Select Case CanvasMouseButton
                        Case 1
                            MoveX = X
                            MoveY = Y
                            ' The canvas is redrawn without markers, then the markers of every
                            ' selected object are drawn directly on a device context from the
                            ' canvas; ReleaseHdc runs before the Graphics object is disposed.
                            bSkipMarker = True
                            Redraw(True)
                            bSkipMarker = False

                            ClearOperation()

                            Using gr As Graphics = picCanvas.CreateGraphics
                                Dim hdc As IntPtr = gr.GetHdc
                                Dim HDM As Integer = hdc.ToInt32
                                For Each mfObject In MfCollection(MfPage)
                                    If mfObject.Selected Then
                                        mfObject.ShowMarker(HDM)
                                    End If
                                Next
                                gr.ReleaseHdc()
                            End Using

                            ' bMoveFlag and bFirstMove hand the drag to later mouse handling,
                            ' measured from MoveX and MoveY.
                            bMoveFlag = True
                            bFirstMove = True

                            ' Ctrl shows the copy cursor; otherwise a position-locked active
                            ' object shows the locked cursor, else the move cursor.
                            If (Shift And vbCtrlMask) = vbCtrlMask Then
                                picCanvas.Cursor = curCopy(nCursorMode)
                            ElseIf bPositionLocked Then
                                picCanvas.Cursor = curMoveLocked(nCursorMode)
                            Else
                                picCanvas.Cursor = curMove(nCursorMode)
                            End If
                            Exit Sub

                        Case 2
                            RightButtonTask(X, Y)
                            Exit Sub
                    End Select

                End If   'hit item not selected
            End If   'mouse is not on a object

        Else
            ' mouse down key is a shift key
            If (MfActive IsNot Nothing) AndAlso MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso MfActive.FundType = "table" AndAlso (CanvasMouseButton And 4) = 0 AndAlso picCanvas.Cursor Is curPointTblCopy(nCursorMode) Then
                'Ctrl - 複写　2016/5/22
                nCellColStart = MfActive.NearCellCol(X, Y)
                ' Applies only to an active table figure pressed with Shift rather than the middle
                ' button while the canvas shows the table copy cursor; both cell indexes must be
                ' zero or more to set bCellCopy.
                nCellRowStart = MfActive.NearCellRow(X, Y)
                bCellCopy = nCellColStart >= 0 And nCellRowStart >= 0
                Exit Sub

            End If

            ' Shift on empty space starts a range selection like a plain press, but also turns off
            ' CanvasAutoRedraw.
            If mfHit Is Nothing Then
                'empty space and shift key
                bRangeFlag = True
                MoveX = X
                MoveY = Y
                PrevX = -1
                PrevY = -1
                CanvasAutoRedraw = False
                Exit Sub

            End If

            bSelected = mfHit.Selected
            ' Shift on a selected object deselects it and makes the last still-selected object
            ' active, searching from the end. If the loop ends with Selection at 0, the hit object
            ' is selected again, so the selection never becomes empty: with only item 2 of 3
            ' selected, items 3, 2 and 1 are checked, none is selected, and item 2 is restored.
            If bSelected Then
                mfHit.Selected = False
                With MfCollection(MfPage)
                    For Selection = .Count To 1 Step -1
                        mfObject = .Item(Selection)
                        If mfObject.Selected Then Exit For
                    Next
                End With

                If Selection > 0 Then
                    SetMfActive(mfObject, False)
                Else
                    mfHit.Selected = True
                End If
                Redraw(True)
                Exit Sub

            End If
            ' Shift on an unselected object makes it active with False as the second argument,
            ' unlike the True used on the path without Shift.
            SetMfActive(mfHit, False)
            Redraw(True)

        End If

    End Sub

    Private Function CoordFormat(ByVal s As Single) As String

        ' Uses the Format function with the CoordFmtStr pattern; with "0.00", 1.5 becomes "1.50".
        CoordFormat = Format(s, CoordFmtStr)

    End Function

End Class
