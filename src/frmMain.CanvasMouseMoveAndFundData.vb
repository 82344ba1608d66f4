' Handles mouse movement and release over the drawing canvas, and runs the property dialog for
' fundamental figures. The MouseMove handler converts pixel positions to logical units by dividing
' by ZoomCanvas, then hands each move to the first matching mode: transform, rotation, rubber-band
' line drawing, or the current figure type. Each mode redraws its preview directly onto the canvas
' after a Refresh. MouseUp forwards the release to CanvasMouseUp while the shared bNoMouseMove
' flag holds MouseMove off. FundData fills frmFund from the selected figure or from MfTemplate and
' shows it modally. It then applies the result through FundDataSub or SetMfActive and offers to
' fix text colors that would hide captions.
Imports System.Drawing.Drawing2D

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	'   PROGRAM LOGIC FLAG (PUBLIC TO ALL FORMS)
	'CURRENT LOGICAL STATE OF PICTURE ( TRUE = MODIFIED : FALSE = UNMODIFIED ).
	
	'Record old mouse coordinates to prevent redundant MouseMove event handling
	Private OldX, OldY As Single
	
	''' <summary>
	''' Skipped by the line/curve endpoint hit test, so the figure under construction never matches
	''' its own end point.
	''' </summary>
	Private MfDrawing As MfMake ' Object currently being drawn
	'Drawing figure information
	Private FundExtra As FundExtraConstants

	'Starting position of current drawing

	'Previous mouse position

	'Cursor mode
	Private nCursorMode As Integer

	'Cursor shape arrays
	Private curLine() As Cursor
	''' <summary>
	''' Indexed by nCursorMode in step with curLine. MouseMove swaps the canvas cursor between the
	''' two entries at the same index when the mouse is near a free end point of a line or curve.
	''' </summary>
	Private curLineX() As Cursor
	''' <summary>
	''' Cursor for the FIG_DELPT mode. The curDelPtX entry at the same nCursorMode index is shown
	''' while the active figure reports a point under the mouse.
	''' </summary>
	Private curDelPt() As Cursor
	Private curDelPtX() As Cursor


	''' <summary>
	''' Runs on every mouse move over picCanvas and first filters out moves that keep the same pixel
	''' position. Each mode branch ends with Exit Sub, so only one of transform, rotation, line
	''' drawing or figure-type handling reacts to a given move. Previews are drawn with
	''' CreateGraphics after picCanvas.Refresh, so they vanish on the next repaint and are never
	''' stored in the picture.
	''' </summary>
	Private Sub picCanvas_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseMove
		Dim CurrentX, CurrentY As Single
		Dim bHit As Boolean
		' Integer division turns the MouseButtons flags into small numbers. Left (&H100000) gives
		' 1, Right gives 2, Middle gives 4, and Left plus Right together give 3, matching the
		' vbLeftButton and vbRightButton comparisons used elsewhere.
		Dim Button As Integer = e.Button \ &H100000
		' The modifier keys are scaled the same way: Shift gives 1, Control 2 and Alt 4. Shift > 0
		' below is therefore true when any of these keys is held.
		Dim Shift As Integer = Control.ModifierKeys \ &H10000
		CurrentX = e.X
		CurrentY = e.Y
		
        ' Any failing statement in this handler is skipped rather than raised, so a failed drawing
        ' step leaves a partial preview instead of an exception.
        On Error Resume Next

        'Save current Shift (Ctrl) status for this form
        CanvasMouseShift = Shift

		'Make sure coordinates have changed
		If CurrentX = OldX Then
			' The old position is compared in raw pixels before zoom scaling, so only real pixel
			' moves reach the rest of the handler.
			If CurrentY = OldY Then Exit Sub
		End If
		'Save current mouse position
		OldX = CurrentX
		OldY = CurrentY
		
		' OldX and OldY are updated before this test. Moves that arrive while MouseUp is
		' processing are therefore recorded as seen and are not handled again later.
		If bNoMouseMove Then Exit Sub

        Dim Index(1) As Integer

        'Convert coordinates to logical coordinates (metafile units)
        CurrentX = CurrentX / ZoomCanvas
        ' Everything below works in logical units, and drawing calls multiply by ZoomCanvas again.
        ' With ZoomCanvas 2, pixel (200, 100) becomes logical (100, 50).
        CurrentY = CurrentY / ZoomCanvas

        'Transformation works differently from all other functions
        If nXTransform > 0 Then
            ' Transform mode takes over mouse movement entirely, ignoring bDrawFlag and the figure
            ' type.
            XTransformTaskMove(CurrentX, CurrentY)
            Exit Sub
        End If

        'Compute rotation
        If nRotateFlag > 0 Then
            ' Each listed value is one bit routed to its own task; the two trapezoid tasks take 0
            ' or 1 to pick the normal or inverted variant. Any other nonzero value, such as a
            ' combination of bits, swallows the move without action.
            Select Case nRotateFlag
                Case 1 'Rotate
                    RotateTaskMove(CurrentX, CurrentY)
                    Exit Sub
                Case 2 'RotatePlgHorz
                    PlgHorzTaskMove(CurrentX, CurrentY)
                    Exit Sub
                Case 4 'RotatePlgVert
                    PlgVertTaskMove(CurrentX, CurrentY)
                    Exit Sub
                Case 8 'RotateTrpUD
                    TrpUDTaskMove(0, CurrentX, CurrentY)
                    Exit Sub
                Case 16 'RotateTrpUDInv
                    TrpUDTaskMove(1, CurrentX, CurrentY)
                    Exit Sub
                Case 32 'RotateTrpLR
                    TrpLRTaskMove(0, CurrentX, CurrentY)
                    Exit Sub
                Case 64 'RotateTrpLRInv
                    TrpLRTaskMove(1, CurrentX, CurrentY)
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
        End If

		'Has drawing figure been selected?
		If bDrawFlag Then

            'If Shift key is down, constrain to 45 degree angles
            If Shift > 0 Then
                ' MoveX and MoveY are the start of the line being drawn. The offsets from that
                ' start decide whether the end snaps to a diagonal or to a horizontal or vertical
                ' line.
                Dim DiffX = CurrentX - MoveX
                Dim DiffY = CurrentY - MoveY
                Dim dSlope As Single
                If DiffX <> 0 Then
                    ' Account for distortion of X / Y scale
                    dSlope = Math.Abs(DiffY) / Math.Abs(DiffX)
                    ' Slopes within 20% of 1 count as diagonal. For example, DiffX 10 and DiffY
                    ' -11 give 1.1, so the end snaps to 45 degrees; DiffX 10 and DiffY 3 give 0.3,
                    ' so it snaps horizontal.
                    If 0.8 < dSlope And dSlope < 1.2 Then
                        dSlope = 1
                    End If
                Else
                    ' A purely vertical offset falls through to the 90-degree branch, where
                    ' CurrentX already equals MoveX.
                    dSlope = 0
                End If
                ' In the diagonal case the shorter offset sets the length. With DiffX 10 and DiffY
                ' -11, CurrentY becomes MoveY - 10 while CurrentX stays.
                If dSlope = 1 Then
                    If Math.Abs(DiffX) < Math.Abs(DiffY) Then
                        'Force to 45 degrees
                        CurrentY = MoveY + Math.Abs(DiffX) * Math.Sign(DiffY)
                    Else
                        'Keep X distance equal to Y distance
                        CurrentX = MoveX + Math.Abs(DiffY) * Math.Sign(DiffX)
                    End If
                Else
                    ' When the offset is not near diagonal, the smaller offset is dropped. This
                    ' gives a horizontal line when X dominates and a vertical one when Y
                    ' dominates.
                    If Math.Abs(DiffX) < Math.Abs(DiffY) Then
                        'Force to 90 degrees
                        CurrentX = MoveX
                    Else
                        CurrentY = MoveY
                    End If
                End If
            End If

			'Set cursor for line mode
			If (picCanvas.Cursor <> curLine(nCursorMode)) Then
				' The cursor is assigned only when it changes, so it is not reset on every move.
				picCanvas.Cursor = curLine(nCursorMode)
			End If
				
			'Make sure current point intersects grid
			AdjustToGrid(CurrentX, CurrentY)

			'Clear screen
			picCanvas.Refresh()

            'Draw current line
            Using g = picCanvas.CreateGraphics
                ' An invisible line style would make the rubber band impossible to see, so the
                ' preview is drawn in black instead of the template color.
                If MfTemplate.LineStyle = LineStyleConstants.Invisible Then
                    Using lnpen As New Pen(Color.Black)
                        g.DrawLine(lnpen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * CurrentX, ZoomCanvas * CurrentY)
                    End Using
                Else
                    Using lnpen As New Pen(ColorFromRGB(MfTemplate.LineColor))
                        g.DrawLine(lnpen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * CurrentX, ZoomCanvas * CurrentY)
                    End Using
                End If

                'Draw coordinate description
                Using fgbrush As New SolidBrush(ColorFromRGB(DrawForeColor))
                    ' The height of one letter lifts the coordinate label so it sits just above
                    ' the current point rather than over it.
                    Dim CoordHeight = g.MeasureString("A", lblCanvas.Font).Height
                    g.DrawString("  " & CoordFormat(CurrentX) & "," & CoordFormat(CurrentY), lblCanvas.Font, fgbrush, ZoomCanvas * CurrentX, ZoomCanvas * CurrentY - CoordHeight)
                End Using
            End Using

            ' Line drawing ends here, so the figure-type selection below only runs when no line is
            ' in progress.
            Exit Sub
		End If
		
		' Choose figure type
        Select Case CurrentFigType
            Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE
                ' Looks for an open end of an existing figure near the mouse, showing the user
                ' where a new line will connect. A candidate must be last in its chain (no
                ' MfNext), not closed, without a parent, and of a figure type up to FIG_FUNC2. The
                ' search stops at the first one whose terminal point gives a Dist below 5 logical
                ' units.
                For Each Canvas As MfMake In MfCollection(MfPage)
                    If Canvas IsNot MfDrawing Then
                        'Are any end points near the current mouse position?
                        With Canvas
                            If .MfNext Is Nothing And Not .Closed Then
                                If .NoParent Then
                                    If .FigType <= FigTypeConstants.FIG_FUNC2 Then
                                        If Dist(.TermX - CurrentX, .TermY - CurrentY) < 5 Then
                                            ' Only the plain line cursor is swapped, so a cursor
                                            ' set by another mode is left alone.
                                            If picCanvas.Cursor = curLine(nCursorMode) Then
                                                picCanvas.Cursor = curLineX(nCursorMode)
                                            End If
                                            bHit = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    End If
                Next

                ' When nothing is near, the highlighted cursor goes back to the plain line cursor.
                If Not bHit Then
                    'Is this the right cursor?
                    If picCanvas.Cursor = curLineX(nCursorMode) Then
                        picCanvas.Cursor = curLine(nCursorMode)
                    End If
                End If
                Exit Sub
            Case FigTypeConstants.FIG_POINTER 'Arrow/No drawing
                ' The pointer mode receives the converted logical position together with the
                ' scaled button and modifier values.
                PointerTaskMove(Button, Shift, CurrentX, CurrentY)
                Exit Sub
			' These figure types share a rectangle-based preview. While bMoveFlag is set, a
			' rectangle is being dragged from MoveX/MoveY. Otherwise only the crosshair guide
			' follows the mouse, and only when FundExtra enables it.
			Case FigTypeConstants.FIG_FUNDAMENTAL, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2, FigTypeConstants.FIG_DATA
				'Is figure being pulled out
				If bMoveFlag Then
					'Check for 90 degree angles
					If Shift > 0 Then
                        ' With a modifier key held, the rectangle becomes a square whose side is
                        ' the shorter offset. For example, DiffX 30 and DiffY -50 move CurrentY to
                        ' MoveY - 30.
                        Dim DiffX = CurrentX - MoveX
                        Dim DiffY = CurrentY - MoveY
                        If Math.Abs(DiffX) < Math.Abs(DiffY) Then
                            CurrentY = MoveY + Math.Abs(DiffX) * Math.Sign(DiffY)
                        Else
                            CurrentX = MoveX + Math.Abs(DiffY) * Math.Sign(DiffX)
                        End If
                    End If

                    'Make sure current point stays on grid
                    AdjustToGrid(CurrentX, CurrentY)

                    'Exit procedure if current point is same as last
                    If CurrentX = PrevX Then
                        ' The comparison comes after grid snapping, so mouse moves that land on
                        ' the same grid point do not trigger a repaint.
                        If CurrentY = PrevY Then Exit Sub
                    End If
                    PrevX = CurrentX
                    PrevY = CurrentY

                    'Clear screen
                    picCanvas.Refresh()

                    'Display alignments
                    If CurrentX <> MoveX OrElse CurrentY <> MoveY Then ShowAlignment(CurrentX, CurrentY)

                    'Draw current rectangle
                    Using g = picCanvas.CreateGraphics
                        ' IRect builds the rectangle in pixels from the two corners, so the drag
                        ' can go in any direction from the start point.
                        Dim ff = IRect(ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * CurrentX, ZoomCanvas * CurrentY)
                        Using brs As Brush = New HatchBrush(HatchStyle.BackwardDiagonal, ColorFromRGB(DrawForeColor), Color.Transparent)
                            g.FillRectangle(brs, ff)
                        End Using
                        Using pn As New Pen(ColorFromRGB(DrawForeColor))
                            g.DrawRectangle(pn, ff)
                        End Using

                        'Draw guide line
                        If FundExtra >= FundExtraConstants.FUND_EX_SHOWGUIDE Then
                            ' Draws a full-canvas crosshair through the current point. White
                            ' dashes are drawn first and black dashes, offset by one dash length,
                            ' second. The lines therefore alternate black and white and stay
                            ' visible on any background.
                            Dim penB As New Pen(Color.Black)
                            Dim penW As New Pen(Color.White)
                            Dim cx As Integer = CInt2(ZoomCanvas * CurrentX)
                            Dim cy As Integer = CInt2(ZoomCanvas * CurrentY)
                            Dim maxX As Integer = CInt2(ZoomCanvas * CanvasWidth)
                            Dim maxY As Integer = CInt2(ZoomCanvas * CanvasHeight)
                            penB.DashPattern = New Single() {2, 2}
                            penW.DashPattern = New Single() {2, 2}
                            penW.DashOffset = 2
                            g.DrawLine(penW, cx, 0, cx, maxY)
                            g.DrawLine(penW, 0, cy, maxX, cy)
                            g.DrawLine(penB, cx, 0, cx, maxY)
                            g.DrawLine(penB, 0, cy, maxX, cy)
                            penB.Dispose()
                            penW.Dispose()
                        End If

                        'Draw diagonal line if short / long distances are equal
                        Dim gpen As New Pen(ColorTranslator.FromOle(pubGuideColor))
                        ' When width and height differ by less than 2 logical units, the rectangle
                        ' is close to square, and a diagonal in the guide color signals this.
                        If Math.Abs(Math.Abs(MoveX - CurrentX) - Math.Abs(MoveY - CurrentY)) < 2 Then
                            g.DrawLine(gpen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * CurrentX, ZoomCanvas * CurrentY)
                        End If
                        gpen.Dispose()

                        'Draw coordinate descriptions
                        If bMouseCoordinates Then
                            Dim sLen As String
                            Dim tSizeF As SizeF

                            Using fgbrush As Brush = New SolidBrush(ColorFromRGB(DrawForeColor))

                                'Draw coordinates for current point
                                tSizeF = g.MeasureString("A", lblCanvas.Font)
                                ' Draws three labels: the current point above its corner, the
                                ' width centered over the top edge at MoveY, and the height left
                                ' of the MoveX edge, centered vertically.
                                g.DrawString("  " & CoordFormat(CurrentX) & "," & CoordFormat(CurrentY), lblCanvas.Font, fgbrush, ZoomCanvas * CurrentX, ZoomCanvas * CurrentY - tSizeF.Height)

                                'Draw length of rectangle's sides
                                sLen = CoordFormat(Math.Abs(MoveX - CurrentX))
                                tSizeF = g.MeasureString(sLen, lblCanvas.Font)
                                g.DrawString(sLen, lblCanvas.Font, fgbrush, (ZoomCanvas * (MoveX + CurrentX) - tSizeF.Width) / 2, ZoomCanvas * MoveY - tSizeF.Height)
                                sLen = CoordFormat(Math.Abs(MoveY - CurrentY))
                                tSizeF = g.MeasureString(sLen, lblCanvas.Font)
                                ' After the drawing, PosSize receives its arguments wrapped in
                                ' parentheses. This passes copies, so PosSize cannot alter MoveX,
                                ' MoveY or the current point.
                                g.DrawString(sLen, lblCanvas.Font, fgbrush, ZoomCanvas * MoveX - tSizeF.Width, (ZoomCanvas * (MoveY + CurrentY) - tSizeF.Height) / 2)
                            End Using
                        End If

                    End Using

					'Display position and size of rectangle
					PosSize((MoveX), (MoveY), (CurrentX), (CurrentY))
					Exit Sub
                Else
                    ' Without a drag, the guide is redrawn only when FundExtra enables it;
                    ' otherwise a mouse move has no visible effect in these modes.
                    If FundExtra >= FundExtraConstants.FUND_EX_SHOWGUIDE Then
                        'Make sure current point stays on grid
                        AdjustToGrid(CurrentX, CurrentY)

                        'Clear screen
                        picCanvas.Refresh()

                        'Draw guide line
                        Using g = picCanvas.CreateGraphics
                            Dim penB As New Pen(Color.Black)
                            Dim penW As New Pen(Color.White)
                            Dim cx As Integer = CInt2(ZoomCanvas * CurrentX)
                            Dim cy As Integer = CInt2(ZoomCanvas * CurrentY)
                            Dim maxX As Integer = CInt2(ZoomCanvas * CanvasWidth)
                            Dim maxY As Integer = CInt2(ZoomCanvas * CanvasHeight)
                            penB.DashPattern = New Single() {2, 2}
                            penW.DashPattern = New Single() {2, 2}
                            penW.DashOffset = 2
                            g.DrawLine(penW, cx, 0, cx, maxY)
                            g.DrawLine(penW, 0, cy, maxX, cy)
                            g.DrawLine(penB, cx, 0, cx, maxY)
                            g.DrawLine(penB, 0, cy, maxX, cy)
                            penB.Dispose()
                            penW.Dispose()

                            'Draw coordinate descriptions
                            If bMouseCoordinates Then
                                Dim CoordHeight = g.MeasureString("A", lblCanvas.Font).Height
                                Using fgbrush As Brush = New SolidBrush(ColorFromRGB(DrawForeColor))
                                    ' The side lengths are added only while the left button is
                                    ' held, measured from MoveX/MoveY to the current point.
                                    g.DrawString("  " & CoordFormat(CurrentX) & "," & CoordFormat(CurrentY), lblCanvas.Font, fgbrush, ZoomCanvas * CurrentX, ZoomCanvas * CurrentY - CoordHeight)

                                    'Left mouse button down
                                    If Button = vbLeftButton Then
                                        'Draw length of rectangle's sides
                                        Dim sLen = CoordFormat(Math.Abs(MoveX - CurrentX))
                                        Dim tSizeF = g.MeasureString(sLen, lblCanvas.Font)
                                        g.DrawString(sLen, lblCanvas.Font, fgbrush, (ZoomCanvas * (MoveX + CurrentX) - tSizeF.Width) / 2, ZoomCanvas * MoveY - tSizeF.Height)
                                        sLen = CoordFormat(Math.Abs(MoveY - CurrentY))
                                        tSizeF = g.MeasureString(sLen, lblCanvas.Font)
                                        g.DrawString(sLen, lblCanvas.Font, fgbrush, ZoomCanvas * CurrentX - tSizeF.Width, (ZoomCanvas * (CurrentY + MoveY) - tSizeF.Height) / 2)
                                    End If
                                End Using
                            End If
                        End Using
                    End If
                End If
				Exit Sub
            Case FigTypeConstants.FIG_DELPT 'Delete point
                ' This case needs an active figure. NearPoint returning 0 or more means a point of
                ' that figure lies under the mouse, and the cursor shows the delete variant while
                ' it does.
                If MfActive IsNot Nothing Then
                    If MfActive.NearPoint(CurrentX, CurrentY) >= 0 Then
                        If picCanvas.Cursor = curDelPt(nCursorMode) Then
                            picCanvas.Cursor = curDelPtX(nCursorMode)
                        End If
                    Else
                        If picCanvas.Cursor = curDelPtX(nCursorMode) Then
                            picCanvas.Cursor = curDelPt(nCursorMode)
                        End If
                    End If
                End If
            Case Else
        End Select
	End Sub
	
	
	
	''' <summary>
	''' Forwards a button release to CanvasMouseUp. The position is passed in pixels as received,
	''' not divided by ZoomCanvas as in MouseMove.
	''' </summary>
	Private Sub picCanvas_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picCanvas.MouseUp
		Dim CurrentX, CurrentY As Single
        ' Uses the same scaling as in MouseMove: 1 for left, 2 for right, 3 for both. Only a right
        ' button alone matches the early exit below.
        Dim Button As Integer = e.Button \ &H100000
        Dim Shift As Integer = Control.ModifierKeys \ &H10000
        CurrentX = e.X
		CurrentY = e.Y
		
		' Errors inside CanvasMouseUp also resume at the next statement here, so bNoMouseMove is
		' still cleared afterwards.
		On Error Resume Next
		
		'Exit sub if right button was pressed (right button inactive)
		If Button = vbRightButton Then Exit Sub
		
		'Transformation works differently from all other functions
		If nXTransform > 0 Then Exit Sub

        'Suppress MouseMove handling while the mouse-up is processed
        bNoMouseMove = True
        ' While the flag is set, MouseMove records the position and returns early. Moves raised
        ' during the release work therefore draw no previews.
        CanvasMouseUp(Button, Shift, CurrentX, CurrentY)
        bNoMouseMove = False
    End Sub

    ''' <summary>
    ''' Shows frmFund for fundamental figures. It returns False if the dialog is cancelled and True
    ''' after changes are applied. With bConvert True, it edits MfActive (or the first child of an
    ''' active group), or the eligible selected figures when several fundamentals are
    ''' group-selected. With bConvert False, it builds a new default figure from MfTemplate and the
    ''' dialog values.
    ''' </summary>
    Private Function FundData(Optional ByVal bConvert As Boolean = False) As Boolean

        Dim iChild, nChildCount As Integer
        Dim MfObj As MfMake = Nothing
        Dim selCount As Integer
        Dim FigStyle As FontStyle
        Dim pFont As Font
        Dim tPictureName As String
        Dim sGroup As String = Nothing
        Dim MakeTransparentBack, MakeTransparentFill, LostBackError, SameColorError As Boolean
        Dim nBkMode As Integer

        ' Check if multiple objects are selected
        For Each MfObj In MfCollection(MfPage)
            ' selCount counts group-selected fundamentals on the current page, and sGroup keeps
            ' their common caption. Captions "A" and "A" leave "A", while "A" then "B" clear it to
            ' "", so the dialog text starts empty when captions differ.
            If MfObj.GroupSelected AndAlso MfObj.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                If selCount = 0 Then
                    sGroup = MfObj.Caption
                Else
                    If sGroup <> MfObj.Caption Then sGroup = ""
                End If
                selCount += 1
            End If
        Next

        'Find first selected regular fundamental in collection
        If MfActive IsNot Nothing Then
            If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
                ' A group is edited through its first child, so the dialog values come from that
                ' figure.
                MfObj = MfActive.Children(1)
            Else
                MfObj = MfActive
            End If
            If selCount <= 1 Then
                ' With one selection or none, the text box shows the active figure's own caption.
                If sGroup = "" Then sGroup = MfObj.Caption
            End If
        End If

        Dim MfTemp As New MfMake

        'Align dialog box with forms
        CenterAlign(frmFund, DLG_VERTPOS.DVP_Center)

        ' Select correct form
        With frmFund

            ' Re-enabled on each call because the multiple-selection path below disables it.
            .cmdPicture.Enabled = True

            'Load default values
            If bConvert Then

                ' This path needs MfObj. The values shown come from that one figure even when
                ' several are selected, except the picture fields, which are cleared for a
                ' multiple selection.
                .SelectFundType(MfObj.FundType)
                .MinStr = MfObj.MinStr
                .MaxStr = MfObj.MaxStr
                .TextString = sGroup
                If selCount > 1 Then
                    .PicDirection = 0
                    .cmdPicture.Enabled = False
                    .PictureName = ""
                    .MultiSelection = True
                Else
                    .PictureName = MfObj.PictureName
                    .PicDirection = MfObj.PicDirection
                    .PageName = MfObj.PageName
                    tPictureName = MfObj.PictureName
                    .MultiSelection = False
                End If
                .txtEscapement.Text = CStr(MfObj.FontEscapement)
                .txtBaseline.Text = CStr(MfObj.FontBaseline)
                .TextColor = MfObj.TextColor
                .TextAlign = MfObj.TextAlign
                .txtExtra.Text = CStr(MfObj.TextCharacterExtra)
                .chkParNextLine.Checked = ((MfObj.WrapOption And 1) = 1)
                .chkSWBorder.Checked = MfObj.AllowSWBorder
                .chkInvisible.Checked = MfObj.Invisible
                .chkNormal.Checked = MfObj.Isotropic
                .SetGVAlign(MfObj.GVAlign)
                .SetWrapMode(MfObj.WrapMode)
                .cmbBreakHeight.SelectedIndex = -1
                .cmbBreakHeight.Text = CStr(MfObj.BreakHeight)
                If MfObj.PicSizeMode > 0 Then
                    ' Only the remainder below 100 becomes the alignment, so a mode of 203 gives
                    ' 3. A mode of zero or less resets all three picture sizing fields.
                    .PicSizeAlign = MfObj.PicSizeMode Mod 100
                    .PicSizePercent = MfObj.PicSizePercent
                    .PicSizeClip = MfObj.PicSizeClip
                Else
                    .PicSizePercent = 0
                    .PicSizeAlign = 0
                    .PicSizeClip = 0
                End If
                .TransparentColor = MfObj.TrpColor
                .UseTransparent = MfObj.UseTrpColor
                .AlphaInverse = MfObj.AlphaInverse

                'PasteX menu for test pasting
                For iChild = 1 To 100
                    ' Existing entries are hidden first, stopping at the first missing entry or
                    ' after 100. Then one entry per child is labelled with that child's object
                    ' name and shown.
                    If .MenuPasteX(iChild, False) Is Nothing Then Exit For
                    .MenuPasteX(iChild, False).Visible = False
                Next iChild
                nChildCount = MfObj.ChildrenCount()
                If nChildCount > 0 Then
                    For iChild = 1 To nChildCount
                        .MenuPasteX(iChild, True).Text = "<PASTEX " & MfObj.Children(iChild).ObjectName & ">"
                        .MenuPasteX(iChild, True).Visible = True
                    Next iChild
                End If

                ' The dialog works on a clone, so font edits in the dialog do not touch the
                ' figure's own font object.
                .FontInUse = CType(MfObj.m_Font.Clone, Font)

                'Load template values
            Else
                .SelectFundType("")
                FigStyle = 0
                If MfTemplate.FontBold Then FigStyle = FigStyle Or FontStyle.Bold
                If MfTemplate.FontItalic Then FigStyle = FigStyle Or FontStyle.Italic
                If MfTemplate.FontUnderline Then FigStyle = FigStyle Or FontStyle.Underline
                If MfTemplate.FontStrikethru Then FigStyle = FigStyle Or FontStyle.Strikeout
                ' The template's bold, italic, underline and strikeout flags are combined into one
                ' style. The size is taken in points, with the template character set.
                .FontInUse = New Font(MfTemplate.FontName, MfTemplate.FontSize, FigStyle,
                    GraphicsUnit.Point, CByte(MfTemplate.FontCharSet))
                .TextColor = MfTemplate.TextColor
                .cmbBreakHeight.SelectedIndex = -1
                ' Sets the defaults for a new figure: break height 1.5, empty text, picture and
                ' ranges, border allowed, visible, and no transparent color.
                .cmbBreakHeight.Text = "1.5"
                .TextString = ""
                .txtExtra.Text = "0"
                .PictureName = ""
                .MaxStr = ""
                .MinStr = ""
                .chkSWBorder.Checked = True
                .chkInvisible.Checked = False
                .PicSizePercent = 0
                .PicSizeAlign = 0
                .PicSizeClip = 0
                .UseTransparent = False
                .TransparentColor = 0
                .AlphaInverse = 0

                'PasteX menu
                For iChild = 1 To 100
                    If .MenuPasteX(iChild, False) Is Nothing Then Exit For
                    .MenuPasteX(iChild, False).Visible = False
                Next iChild
            End If
        End With

        'Open form, return if Cancel
        frmFund.NewPasteName = ""
        frmFund.Tag = ""
        ' Returning here leaves every figure and the template untouched.
        If frmFund.ShowDialog() <> DialogResult.OK Then Return False

        'Add font to list
        pFont = frmFund.FontInUse
        ' Vertical fonts are recorded with an "@" before the name, keeping them distinct from the
        ' horizontal face of the same name.
        If pFont.GdiVerticalFont Then
            AddFontName("@" & pFont.Name, pFont.GdiCharSet)
        Else
            AddFontName(pFont.Name, pFont.GdiCharSet)
        End If

        ' In edit mode, an undo point is set before any figure changes. The picture comparison
        ' below uses tPictureName, which is loaded only for a single selection.
        If bConvert Then

            'Make Undo
            SetUndo(Nothing)

            'If a picture was newly assigned, make the fill transparent so that the picture shows
            If selCount = 1 Then
                ' Applies only when a picture is added to a figure that had none. A solid fill, or
                ' one at or beyond FSGray, would cover the picture, so fill and background both
                ' turn transparent. With any other fill, only an opaque background is made
                ' transparent. In both cases a message tells the user.
                If Len(tPictureName) = 0 And Len(frmFund.PictureName) > 0 Then
                    If (MfObj.FillStyle = FillStyleConstants.FSSolid) Or (MfObj.FillStyle >= FillStyleConstants.FSGray) Then
                        MfObj.FillStyle = FillStyleConstants.FSTransparent
                        MfObj.BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                        GMsgBox("ピクチャーを表示するために塗りつぶし色を透明に変更します。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    ElseIf MfObj.BkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                        MfObj.BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                        GMsgBox("ピクチャーを表示するために塗りつぶし間隙の色を透明に変更します。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    End If
                End If
            End If
        Else

            'Set default background properties
            MfTemp.FigType = FigTypeConstants.FIG_FUNDAMENTAL

            ' The new figure takes line, fill and font settings from MfTemplate before the dialog
            ' values are considered.
            CopyStyle(MfTemp, MfTemplate)

            CopyFontStyle(MfTemp, MfTemplate)

            'Make sure that figure is visible 
            If Len(frmFund.TextString) > 0 Or Len(frmFund.PictureName) > 0 Then
                ' With text or a picture, the outline and fill are hidden so only the content
                ' shows. With neither, a figure with no outline and no fill would be invisible, so
                ' the user is warned unless it is one of the two listed area types.
                MfTemp.LineStyle = LineStyleConstants.Invisible
                MfTemp.FillStyle = FillStyleConstants.FSTransparent
            ElseIf MfTemp.LineStyle = LineStyleConstants.Invisible And MfTemp.FillStyle = FillStyleConstants.FSTransparent Then
                If frmFund.GetFundType <> "rectarea" And frmFund.GetFundType <> "pagearea" Then
                    GMsgBox("図形の輪郭線と塗りつぶしが透明です。<BR>" &
                    "この図形を表示するには、輪郭線または塗りつぶしの色を変更してください。", MsgBoxStyle.Information, "", Nothing, 0)
                End If
            End If

            'If this is an axis figure, make fill color differ from line color
            If InStr(frmFund.GetFundType, "_") > 0 Then
                ' Fund types containing an underscore must not have a solid fill matching the line
                ' color. The fill becomes white, or 0 (black) when the line is already white.
                If (MfTemp.FillStyle = FillStyleConstants.FSSolid) And (MfTemp.FillColor = MfTemp.LineColor) Then
                    If MfTemp.LineColor <> RGB(255, 255, 255) Then
                        MfTemp.FillColor = RGB(255, 255, 255)
                    Else
                        MfTemp.FillColor = 0
                    End If
                End If
            End If

            'Put new default figure into figure collection
            SetMfActive(MfTemp, False)

        End If

        'PasteX string
        If Len(frmFund.NewPasteName) > 0 Then PasteToString3(frmFund.NewPasteName)

        If selCount > 1 Then

            ' Change FIG_FUNDAMENTAL's default settings
            For Each MfObj In MfCollection(MfPage)
                ' canTrans decides whether a figure takes the dialog's values. A figure with a
                ' parent counts only when IsGroupNormalOnly holds and its MfTopParent is selected.
                ' A top-level line marker never counts, and the four listed area types are
                ' skipped. Any other top-level figure counts when selected.
                Dim canTrans As Boolean = False

                'Figure must not be part of a group
                With MfObj
                    If .HasParent Then
                        If .IsGroupNormalOnly Then
                            canTrans = .MfTopParent.Selected
                        End If
                    Else
                        If Not .IsLineMarker Then
                            Select Case MfObj.FundType
                                Case "table", "rectarea", "pagearea", "axisarea"
                                    ' Area objects are not transformed
                                    canTrans = False
                                Case Else
                                    canTrans = .Selected
                            End Select
                        End If
                    End If
                End With

                ' FUNDAMENTAL SAMPLE
                If canTrans AndAlso MfObj.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then

                    ' The dialog values are applied by FundDataSub, which also receives selCount.
                    FundDataSub(MfObj, selCount)

                    'Set text background opacity
                    If Len(MfObj.Caption) > 0 Then
                        ' nBkMode is only a local prediction; the figure's BkMode is not changed
                        ' here. The flags gather across all figures and lead to a single question
                        ' after the loop. Text equal to its background color would be lost, and a
                        ' filled figure with pubTransparentIfFilled set would need a transparent
                        ' background.
                        nBkMode = MfObj.BkMode
                        If nBkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                            If MfObj.TextColor = MfObj.BkColor And nBkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                                nBkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                                LostBackError = True
                            End If
                            If MfObj.FillStyle > FillStyleConstants.FSTransparent Then
                                If pubTransparentIfFilled Then
                                    nBkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                                    MakeTransparentBack = True
                                End If
                            End If
                        End If
                        ' Even with a transparent background, text in the same color as a solid
                        ' fill cannot be read.
                        If nBkMode = MfMake.BkModeConstants.BKM_TRANSPARENT Then
                            If (MfObj.TextColor = MfObj.FillColor) And (MfObj.FillStyle = FillStyleConstants.FSSolid) Then
                                SameColorError = True
                            End If
                        End If
                    End If
                End If
            Next MfObj
        Else
            ' With one selection, the target is the active figure or the first child of an active
            ' group. This relies on MfActive being set.
            If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
                MfObj = MfActive.Children(1)
            Else
                MfObj = MfActive
            End If
            FundDataSub(MfObj, selCount)

            With MfObj
                'Set text background opacity
                If Len(.Caption) > 0 Then
                    nBkMode = .BkMode
                    If nBkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                        If .TextColor = .BkColor And nBkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                            nBkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                            LostBackError = True
                        ' Unlike the multiple-selection loop, the fill rule here is checked only
                        ' when text and background colors differ.
                        ElseIf .FillStyle > FillStyleConstants.FSTransparent AndAlso pubTransparentIfFilled Then
                            nBkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                            MakeTransparentBack = True
                        End If
                    End If
                    If nBkMode = MfMake.BkModeConstants.BKM_TRANSPARENT Then
                        If (.TextColor = .FillColor) And (.FillStyle = FillStyleConstants.FSSolid) Then
                            SameColorError = True
                        End If
                    End If

                    'Check for double-byte characters in a font without Japanese character set
                    If lstrlenA(.Caption) > Len(.Caption) AndAlso .FontCharSet = FontCharSetConstants.ANSI_CHARSET AndAlso Not frmFind.JpnFontTag(.Caption) Then
                        ' lstrlenA counts ANSI bytes, so a count above Len means the caption has
                        ' double-byte characters. For an ANSI-charset font without a Japanese tag,
                        ' the user is asked to switch. A Yes uses the template font when the
                        ' template uses the Shift-JIS set. Otherwise it uses a Japanese face
                        ' chosen by whether the current name is Arial or Tahoma.
                        frmMsgBox.SetHtmlHelp("char2bytes")
                        If GMsgBox("文字列の中に2バイト文字が含まれます。<BR>2バイト文字は英文フォントでは正しく表示できません。<BR 2>日本語フォントに変換しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0) = MsgBoxResult.Yes Then
                            If MfTemplate.FontCharSet = FontCharSetConstants.SHIFTJIS_CHARSET Then
                                .FontName = MfTemplate.FontName
                                .FontCharSet = FontCharSetConstants.SHIFTJIS_CHARSET
                            Else
                                Select Case .FontName
                                    Case "Arial", "Tahoma"
                                        .FontName = "ＭＳ ゴシック"
                                        .FontCharSet = FontCharSetConstants.SHIFTJIS_CHARSET
                                    Case Else
                                        .FontName = "ＭＳ 明朝"
                                        .FontCharSet = FontCharSetConstants.SHIFTJIS_CHARSET
                                End Select
                            End If
                        End If
                    End If
                End If
            End With
        End If


        'Display error messages
        If LostBackError And SameColorError Then
            ' Only one question is asked, in this order of priority. A Yes sets
            ' MakeTransparentFill; on No, no figure is changed.
            MakeTransparentFill = (GMsgBox("文字の色と文字背景および図形の塗りつぶしの色が同じです。<BR>" &
            "文字を表示するために、文字背景および塗りつぶしの色を透明化しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes)
        ElseIf LostBackError Then
            MakeTransparentFill = (GMsgBox("文字の色と文字背景の色が同じです。<BR>" &
            "文字を表示するために、文字背景の色を透明化しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes)
        ElseIf SameColorError Then
            MakeTransparentFill = (GMsgBox("文字の色と図形の塗りつぶしの色が同じです。<BR>" &
            "文字を表示するために、塗りつぶしの色を透明化しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes)
        ElseIf MakeTransparentBack Then
            MakeTransparentFill = (GMsgBox("塗りつぶしの間隙色と文字背景の色は連動します（常に同じになります）。" &
            "塗りつぶしパターンを文字背景まで描くために、塗りつぶしの間隙色と文字背景の色を透明化しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes)

        End If

        ' The earlier decisions are repeated, now writing BkMode. The background is updated first
        ' because the fill check that follows depends on the new mode.
        If MakeTransparentFill Then
            If selCount > 1 Then
                For Each MfObj In MfCollection(MfPage)
                    ' This pass selects figures by GroupSelected, fundamental type and caption,
                    ' not by the canTrans rules used when applying the dialog values.
                    If MfObj.GroupSelected Then
                        If MfObj.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If Len(MfObj.Caption) > 0 Then
                                With MfObj
                                    If .BkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                                        If .TextColor = .BkColor Then
                                            .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                                        ElseIf .FillStyle > FillStyleConstants.FSTransparent Then
                                            If pubTransparentIfFilled Then .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                                        End If
                                    End If
                                    If .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT AndAlso .TextColor = .FillColor And .FillStyle = FillStyleConstants.FSSolid Then
                                        ' Clearing a solid fill that matches the text color makes
                                        ' the caption readable over the figure.
                                        .FillStyle = FillStyleConstants.FSTransparent
                                    End If
                                End With
                            End If
                        End If
                    End If
                Next MfObj
            Else

                ' Targets the same figure as the single-selection branch above.
                If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
                    MfObj = MfActive.Children(1)
                Else
                    MfObj = MfActive
                End If

                If Len(MfObj.Caption) > 0 Then
                    With MfObj
                        If .BkMode = MfMake.BkModeConstants.BKM_OPAQUE Then
                            If .TextColor = .BkColor Then
                                .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                            ElseIf .FillStyle > FillStyleConstants.FSTransparent Then
                                If pubTransparentIfFilled Then .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT
                            End If
                        End If
                        If .BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT AndAlso .TextColor = .FillColor And .FillStyle = FillStyleConstants.FSSolid Then
                            .FillStyle = FillStyleConstants.FSTransparent
                        End If
                    End With
                End If
            End If
        End If

        'Enable editing
        bEditFlag = True
        ' The picture is marked as edited only when the dialog was accepted.
        Return True

    End Function

End Class
