' Lays out and draws the inline tab, bullet, number and Symbol-font pieces of a text figure in two
' passes, chosen by hdc. When hdc is zero, each routine measures its text against the reference
' context hdc_ref, reads or moves that context's current point, and records where the text goes
' through sctl.AddStr or sctl.AddLine. When hdc is a real context, each routine reads the stored
' line back from sctl and renders it. Tab, bullet and number text is drawn by a throwaway MfMake
' that copies this figure and then overrides its font, colour and background. Symbol output
' switches the font through SetFont around OutOneChar. Each routine comes in two forms: one takes
' hdc_ref as an MfCompDC and the other as an Integer handle, and both follow the same steps.
Option Strict Off
Option Explicit On

Partial Friend Class MfMake

    'TabsTag subroutine
    '   Handles the tab commands in a text drawing.
    '
    '   Parameters:
    '       hdc - handle to the device context, or zero when getting dimensions.
    '       hdc_ref - reference device context (used for dimensions).
    '       tc - text color.
    '       bm - background mode (opaque or transparent).
    '       bc - background color.
    '       tb - number of tabs along.
    '       tab_mode - tab style.
    '       sc - scaling factor.
    '       fk - font scaling factor.
    '       fName - font name.
    '       fChar - font character set.
    '       ktb - tab width.
    '       fBold - true if font bolded.
    '       fUnder - true if font underlined.
    '       fItalic - true if font is italicised.
    '       fStrike - true if strikethru.
    '       outstr - string being processed.
    '       w0 - variable to hold processed text.
    '       i - index into the string.
    '       jw - wrap width, or zero.
    '---------------------------------------------------
    Private Sub TabsTag(hdc As Integer, hdc_ref As MfCompDC, tc As Integer, bm As Integer, bc As Integer, fName As String, fChar As Short, fBold As Boolean, fItalic As Boolean, fUnder As Boolean, fStrike As Boolean, fk As Single, sc As Single, tb As Integer, ktb As Single, ByRef outstr As String, ByRef w0 As String, ByRef i As Integer, tab_mode As Integer, Optional ByVal jw As Single = 0)

        ' ddd is the helper figure that measures and draws the tag's text. It is created anew on
        ' each call, but only after a bracketed argument has been found.
        Dim ddd As MfMake
        Dim ch As String
        Dim Brace As Integer
        Dim Temp As Integer

        'Extract the text from the control string.

        w0 = ""
        ' Steps past the tag character so that i looks at the character that should open the
        ' bracket. On success, i ends on the matching closing bracket, or one past the end of
        ' outstr, and the caller continues its scan from there.
        i = i + 1
        If Mid(outstr, i, 1) = "[" Then
            ' Brace counts open brackets so that nested pairs stay inside the text. For "[a[b]c]",
            ' the inner "[" raises Brace to 2 and its "]" drops it back to 1 and is kept. Only the
            ' final "]" ends the loop, which leaves w0 = "a[b]c".
            Brace = 1
            Do
                i = i + 1
                ch = Mid(outstr, i, 1)
                ' Mid returns an empty string past the end of outstr. An unclosed bracket
                ' therefore ends the loop with everything after "[" in w0.
                If Len(ch) = 0 Then Exit Do
                ' 93 and 91 are the character codes of "]" and "[".
                Temp = AscW(ch)
                If Temp = 93 Then
                    If Brace = 1 Then
                        Exit Do
                    Else
                        Brace = Brace - 1
                    End If
                ElseIf Temp = 91 Then
                    Brace = Brace + 1
                End If
                w0 = w0 & ch
            Loop
        Else
            ' Without an opening bracket, the index is put back so the caller's position is
            ' unchanged. w0 stays empty and nothing is measured, stored or drawn.
            i = i - 1
            Exit Sub
        End If

        'Set up default parameters.
        ddd = New MfMake()
        ' ddd is linked to this figure and passed to CopyObject before the assignments below, so
        ' those assignments win over anything the copy sets.
        ddd.MfCopySource = Me
        CopyObject(ddd, False, True)
        With ddd
            .WrapMode = WrapModeConstants.WRAP_NOFOLD
            .FundType = "string"
            .PreserveDef = True
            .TextColor = tc
            .BkMode = CType(bm, MfMake.BkModeConstants)
            .BkColor = bc

            .FontName = fName
            .FontCharSet = fChar
            .FontItalic = fItalic
            .FontBold = fBold
            .FontUnderline = fUnder
            .FontStrikethru = fStrike

            ' The helper's size is this figure's FontSize scaled by fk, so 12 with fk = 0.75 gives
            ' 9.
            .FontSize = FontSize * fk
        End With

        ' In the measuring pass, tx and ty hold the text's width and height. In the drawing pass
        ' they are reused for the clip width and the font escapement. Dy1 and Dx1 are horizontal
        ' and Dy2 and Dx2 are vertical coordinates, as the corner pairs given to AddData show.
        Dim p1(1) As Single, tx As Single, ty As Single, tc1(,) As Single, tc2() As Byte, tc3 As Integer, Dx1 As Single, Dy1 As Single, Dx2 As Single, Dy2 As Single, w1 As String
        Dim fundamental As Boolean

        'Render text on the page.
        If hdc = 0 Then

            'Get the current point in the drawing.
            GetCurrentPositionEx2(hdc_ref, p1)

            'Measure the text as it appears in the figure.
            ddd.Caption = w0
            ' TextSize puts the width and height of w0 at scale sc into tx and ty. Every tab
            ' position below and both stored corners depend on these two values.
            Call ddd.TextSize(tx, ty, sc)

            'Position the cursor according to the tab mode.
            Select Case tab_mode
                ' Left and centred tabs jump to the next stop strictly after the current x. With
                ' ktb * tb = 50 and x = 120, Int(2.4) + 1 = 3 gives 150. x = 100 also gives 150,
                ' so a point already on a stop still advances.
                Case TabModeConstants.TAB_LEFT, TabModeConstants.TAB_CENTER
                    'TAB, CTAB
                    p1(0) = (Int(p1(0) / (ktb * tb)) + 1) * (ktb * tb)
                ' Each computed x is where the text's right edge will sit, because the AddStr
                ' calls below start the text tx to the left of it. This mode sets an absolute
                ' position and ignores the current x.
                Case TabModeConstants.TAB_MID_LEFT
                    'MTAB
                    p1(0) = ktb * tb
                ' Adding tx / 2 puts the text's centre on ktb * tb. With a stop at 200 and tx =
                ' 40, x becomes 220 and the text runs from 180 to 220.
                Case TabModeConstants.TAB_MID_CENTER
                    'MCTAB
                    p1(0) = ktb * tb + tx / 2
                ' The right edge is set to tx, so the text starts at x 0.
                Case TabModeConstants.TAB_MID_RIGHT
                    'MRTAB
                    p1(0) = tx
                ' The text's centre lands at half of sctl.tw. With tw = 400 and tx = 60, x becomes
                ' 230 and the text spans 170 to 230.
                Case TabModeConstants.TAB_RIGHT_CENTER
                    'RCTAB
                    p1(0) = (sctl.tw + tx) / 2
                Case TabModeConstants.TAB_RIGHT_RIGHT
                    'RRTAB
                    p1(0) = sctl.tw
                ' The reversed modes add tx to the same anchor, so the text starts on the stop
                ' instead of ending there.
                Case TabModeConstants.TAB_MID_REV
                    'MRETTAB
                    p1(0) = ktb * tb + tx
                ' This uses the same next-stop rounding as TAB_LEFT, plus tx. With the next stop
                ' at 150 and tx = 30, x becomes 180 and the text spans 150 to 180.
                Case TabModeConstants.TAB_LEFT_REV
                    'RETTAB
                    p1(0) = (Int(p1(0) / (ktb * tb)) + 1) * (ktb * tb) + tx
                ' The three modes that use ktb * sc measure from the scale factor rather than the
                ' tab count, so tb has no effect on them.
                Case TabModeConstants.TAB_RIGHT_REV
                    'RRETTAB
                    p1(0) = ktb * sc + tx
                Case TabModeConstants.TAB_CENTER_REV
                    'RCETTAB
                    p1(0) = ktb * sc + tx / 2
                ' A tab_mode not listed here leaves x at the current point, so the text is stored
                ' ending there.
                Case TabModeConstants.TAB_RIGHT
                    'RTAB
                    p1(0) = ktb * sc
            End Select
            ' Moving the reference context's current point to the text's right edge makes the next
            ' piece of the line continue after the tab text.
            MoveToEx2(hdc_ref, p1(0), p1(1))

            'Write the text to the string control string.
            If tab_mode = TabModeConstants.TAB_CENTER Then
                ' The first AddStr stores the text at its top-left corner. The second, with
                ' Nothing for the text and True as the last argument, stores the corner ty lower
                ' that closes the text's box. For a centred tab the box is shifted back by half a
                ' stop: with x = 150, a spacing of 50 and tx = 20, it spans 115 to 135, centred at
                ' 125 between stops 100 and 150.
                sctl.AddStr(p1(0) - (ktb * tb + tx) / 2, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(p1(0) - (ktb * tb - tx) / 2, p1(1) + ty, Nothing, 0, fk, True)
            Else
                ' In every other mode the box spans x - tx to x.
                sctl.AddStr(p1(0) - tx, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(p1(0), p1(1) + ty, Nothing, 0, fk, True)
            End If

        Else

            'Get the stored text line.
            fundamental = InStr(UCase(w0), "<NOCLIP>") > 0
            ' PlayTextLineString fills the two stored corners and puts the stored text in w1. The
            ' render below uses w1, not w0, so the drawn text is whatever was stored during
            ' measuring.
            sctl.PlayTextLineString(Dy1, Dy2, Dx1, Dx2, w1)

            'Get the wrap width.
            With ddd
                ' A positive jw turns on clipping to the wrap width. Because jw is ByVal, setting
                ' it to zero afterwards only affects this call.
                If jw > 0 Then
                    ' The clip width is the wrap width less 2, so jw = 120 gives a window 118
                    ' wide. ty is reused to hold the font escapement, which chooses the window's
                    ' direction.
                    tx = jw - 2
                    ty = .FontEscapement
                    'Clip the text to a rectangle drawn along the text direction.
                    If Dy1 <= modMain.CanvasWidth AndAlso Dy2 <= modMain.CanvasHeight Then

                        'Set up text control.
                        .Caption = w1
                        ' Only the start corner is tested against the canvas size. Text that
                        ' starts beyond the canvas is skipped entirely. The four corners go in
                        ' clockwise from the start corner, and CalcPoints(False) has to follow
                        ' them before Render is called.
                        .ClearData()
                        .AddData(Dy1, Dy2)
                        .AddData(Dx1, Dy2)
                        .AddData(Dx1, Dx2)
                        .AddData(Dy1, Dx2)
                        .CalcPoints(False)

                        ' Clipping needs both the global pubClipCell switch and the absence of a
                        ' "<NOCLIP>" marker in w0, matched in any letter case. Otherwise the text
                        ' is drawn in full even when it is wider than jw.
                        If modMain.pubClipCell AndAlso Not fundamental Then

                            'Define the clipping object.
                            Dim MfClip As MfMake = New MfMake()
                            With MfClip
                                ' The clip figure is a group. Its own four AddData corners form
                                ' the window through which its single child, ddd, is drawn.
                                .FigType = modMain.FigTypeConstants.FIG_GROUP
                                Select Case tab_mode
                                    ' Centre-reversed tabs get a window tx wide centred on the
                                    ' text. For horizontal text with Dy1 = 100, Dx1 = 160 and tx =
                                    ' 40, the window spans 110 to 150. At escapement 90 or 270 the
                                    ' window is centred on the vertical midpoint instead.
                                    Case TabModeConstants.TAB_CENTER_REV
                                        Select Case ty
                                            Case 90, 270
                                                ' FSwap orders the two bounds from low to high
                                                ' before they become the window's sides. The
                                                ' helper's corners are already stored, so the swap
                                                ' only affects the clip.
                                                If Dy1 > Dx1 Then FSwap(Dy1, Dx1)
                                                .AddData(Dy1, 0.5 * (Dy2 + Dx2 - tx))
                                                .AddData(Dx1, 0.5 * (Dy2 + Dx2 - tx))
                                                .AddData(Dx1, 0.5 * (Dy2 + Dx2 + tx))
                                                .AddData(Dy1, 0.5 * (Dy2 + Dx2 + tx))
                                            Case Else
                                                If Dy2 > Dx2 Then FSwap(Dy2, Dx2)
                                                .AddData(0.5 * (Dy1 + Dx1 - tx), Dy2)
                                                .AddData(0.5 * (Dy1 + Dx1 + tx), Dy2)
                                                .AddData(0.5 * (Dy1 + Dx1 + tx), Dx2)
                                                .AddData(0.5 * (Dy1 + Dx1 - tx), Dx2)
                                        End Select
                                    ' Right tabs anchor the window at the text's end corner and
                                    ' extend it tx back. For example, horizontal text ending at
                                    ' Dx1 = 300 with tx = 118 is clipped to 182 through 300.
                                    ' Escapements 90, 180 and 270 change which side of the window
                                    ' is moved.
                                    Case TabModeConstants.TAB_RIGHT
                                        Select Case ty
                                            Case 90
                                                .AddData(Dy1, Dx2)
                                                .AddData(Dx1, Dx2)
                                                .AddData(Dx1, Dx2 + tx)
                                                .AddData(Dy1, Dx2 + tx)
                                            Case 180
                                                .AddData(Dx1, Dx2)
                                                .AddData(Dx1 + tx, Dx2)
                                                .AddData(Dx1 + tx, Dy2)
                                                .AddData(Dx1, Dy2)
                                            Case 270
                                                .AddData(Dx1, Dx2)
                                                .AddData(Dy1, Dx2)
                                                .AddData(Dy1, Dx2 - tx)
                                                .AddData(Dx1, Dx2 - tx)
                                            Case Else
                                                .AddData(Dx1 - tx, Dy2)
                                                .AddData(Dx1, Dy2)
                                                .AddData(Dx1, Dx2)
                                                .AddData(Dx1 - tx, Dx2)
                                        End Select
                                    ' All other modes anchor the window at the text's start corner
                                    ' and extend it tx forward. Horizontal text starting at Dy1 =
                                    ' 50 gets a window from 50 to 168 when tx = 118.
                                    Case Else
                                        ' Escapement is compared exactly, so only 90, 180 and 270
                                        ' select a rotated window. Any other angle, including 0,
                                        ' uses the horizontal one.
                                        Select Case ty
                                            Case 90
                                                .AddData(Dy1, Dy2)
                                                .AddData(Dx1, Dy2)
                                                .AddData(Dx1, Dy2 - tx)
                                                .AddData(Dy1, Dy2 - tx)
                                            Case 180
                                                .AddData(Dy1 - tx, Dx2)
                                                .AddData(Dy1, Dx2)
                                                .AddData(Dy1, Dy2)
                                                .AddData(Dy1 - tx, Dy2)
                                            Case 270
                                                .AddData(Dx1, Dy2)
                                                .AddData(Dy1, Dy2)
                                                .AddData(Dy1, Dy2 + tx)
                                                .AddData(Dx1, Dy2 + tx)
                                            Case Else
                                                .AddData(Dy1, Dy2)
                                                .AddData(Dy1 + tx, Dy2)
                                                .AddData(Dy1 + tx, Dx2)
                                                .AddData(Dy1, Dx2)
                                        End Select
                                End Select
                                .CalcPoints(False)
                                ' ddd is added as the only child and given MfClip as its parent
                                ' just for the Render call. Both links are then undone so the
                                ' helper is left unattached.
                                .Children.Add(ddd, Nothing, Nothing, Nothing)
                                .AutoRange = True
                                ddd.MfParent = MfClip
                                .Render(hdc, tc1, tc2, tc3, False)
                                ' Remove(1) takes out the first child, which is ddd because it is
                                ' the only child added.
                                .Children.Remove(1)
                                ddd.MfParent = Nothing
                            End With
                        Else
                            'Draw the text without clipping.
                            .Render(hdc, tc1, tc2, tc3, False)
                        End If

                    End If

                    'Reset the wrap dimension.
                    jw = 0

                Else

                    'Set up text control.
                    .Caption = w1
                    ' Without a wrap width, the stored box is drawn as it is, with no clip window.
                    .ClearData()
                    .AddData(Dy1, Dy2)
                    .AddData(Dx1, Dy2)
                    .AddData(Dx1, Dx2)
                    .AddData(Dy1, Dx2)
                    .CalcPoints(False)

                    'Draw the text on the canvas.
                    .Render(hdc, tc1, tc2, tc3, False)

                End If

                'Reset text origin.
                .RenderOffsetX = 0 : .RenderOffsetY = 0
            End With

        End If

    End Sub
    ''' <summary>
    ''' Performs the same tab handling as the overload above, but for a reference context passed as
    ''' an Integer handle. GetCurrentPositionEx2 and MoveToEx2 receive that handle.
    ''' </summary>
    Private Sub TabsTag(hdc As Integer, hdc_ref As Integer, tc As Integer, bm As Integer, bc As Integer, fName As String, fChar As Short, fBold As Boolean, fItalic As Boolean, fUnder As Boolean, fStrike As Boolean, fk As Single, sc As Single, tb As Integer, ktb As Single, ByRef outstr As String, ByRef w0 As String, ByRef i As Integer, tab_mode As Integer, Optional ByVal jw As Single = 0)

        Dim ddd As MfMake
        Dim ch As String
        Dim Brace As Integer
        Dim Temp As Integer

        'Extract the text from the control string.

        w0 = ""
        i = i + 1
        If Mid(outstr, i, 1) = "[" Then
            Brace = 1
            Do
                i = i + 1
                ch = Mid(outstr, i, 1)
                ' An unclosed tag such as "[ab" at the end of outstr collects "ab" and leaves i
                ' one past the last character.
                If Len(ch) = 0 Then Exit Do
                Temp = AscW(ch)
                If Temp = 93 Then
                    If Brace = 1 Then
                        Exit Do
                    Else
                        Brace = Brace - 1
                    End If
                ElseIf Temp = 91 Then
                    Brace = Brace + 1
                End If
                w0 = w0 & ch
            Loop
        Else
            ' Restoring i here means a tag character that is not followed by "[" consumes nothing.
            i = i - 1
            Exit Sub
        End If

        'Set up default parameters.
        ddd = New MfMake()
        ddd.MfCopySource = Me
        CopyObject(ddd, False, True)
        With ddd
            .WrapMode = WrapModeConstants.WRAP_NOFOLD
            .FundType = "string"
            .PreserveDef = True
            .TextColor = tc
            .BkMode = CType(bm, MfMake.BkModeConstants)
            .BkColor = bc

            .FontName = fName
            .FontCharSet = fChar
            .FontItalic = fItalic
            .FontBold = fBold
            .FontUnderline = fUnder
            .FontStrikethru = fStrike

            .FontSize = FontSize * fk
        End With

        Dim p1(1) As Single, tx As Single, ty As Single, tc1(,) As Single, tc2() As Byte, tc3 As Integer, Dx1 As Single, Dy1 As Single, Dx2 As Single, Dy2 As Single, w1 As String
        Dim fundamental As Boolean

        'Render text on the page.
        If hdc = 0 Then

            'Get the current point in the drawing.
            GetCurrentPositionEx2(hdc_ref, p1)

            'Measure the text as it appears in the figure.
            ddd.Caption = w0
            Call ddd.TextSize(tx, ty, sc)

            'Position the cursor according to the tab mode.
            Select Case tab_mode
                Case TabModeConstants.TAB_LEFT, TabModeConstants.TAB_CENTER
                    'TAB, CTAB
                    p1(0) = (Int(p1(0) / (ktb * tb)) + 1) * (ktb * tb)
                Case TabModeConstants.TAB_MID_LEFT
                    'MTAB
                    p1(0) = ktb * tb
                Case TabModeConstants.TAB_MID_CENTER
                    'MCTAB
                    p1(0) = ktb * tb + tx / 2
                Case TabModeConstants.TAB_MID_RIGHT
                    'MRTAB
                    p1(0) = tx
                Case TabModeConstants.TAB_RIGHT_CENTER
                    'RCTAB
                    p1(0) = (sctl.tw + tx) / 2
                Case TabModeConstants.TAB_RIGHT_RIGHT
                    'RRTAB
                    p1(0) = sctl.tw
                Case TabModeConstants.TAB_MID_REV
                    'MRETTAB
                    p1(0) = ktb * tb + tx
                Case TabModeConstants.TAB_LEFT_REV
                    'RETTAB
                    p1(0) = (Int(p1(0) / (ktb * tb)) + 1) * (ktb * tb) + tx
                Case TabModeConstants.TAB_RIGHT_REV
                    'RRETTAB
                    p1(0) = ktb * sc + tx
                Case TabModeConstants.TAB_CENTER_REV
                    'RCETTAB
                    p1(0) = ktb * sc + tx / 2
                Case TabModeConstants.TAB_RIGHT
                    'RTAB
                    p1(0) = ktb * sc
            End Select
            ' The new current point is where the following text on this line will be measured
            ' from.
            MoveToEx2(hdc_ref, p1(0), p1(1))

            'Write the text to the string control string.
            If tab_mode = TabModeConstants.TAB_CENTER Then
                ' Centred tab example: with a stop at 96, a spacing of 32 and tx = 12, the box
                ' runs from 74 to 86, centred at 80 between stops 64 and 96.
                sctl.AddStr(p1(0) - (ktb * tb + tx) / 2, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(p1(0) - (ktb * tb - tx) / 2, p1(1) + ty, Nothing, 0, fk, True)
            Else
                sctl.AddStr(p1(0) - tx, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(p1(0), p1(1) + ty, Nothing, 0, fk, True)
            End If

        Else

            'Get the stored text line.
            fundamental = InStr(UCase(w0), "<NOCLIP>") > 0
            ' The whole argument is extracted again in this pass, so the "<NOCLIP>" test below
            ' sees the same text the measuring pass saw.
            sctl.PlayTextLineString(Dy1, Dy2, Dx1, Dx2, w1)

            'Get the wrap width.
            With ddd
                If jw > 0 Then
                    tx = jw - 2
                    ty = .FontEscapement
                    'Clip the text to a rectangle drawn along the text direction.
                    If Dy1 <= modMain.CanvasWidth AndAlso Dy2 <= modMain.CanvasHeight Then

                        'Set up text control.
                        .Caption = w1
                        .ClearData()
                        .AddData(Dy1, Dy2)
                        .AddData(Dx1, Dy2)
                        .AddData(Dx1, Dx2)
                        .AddData(Dy1, Dx2)
                        .CalcPoints(False)

                        ' With pubClipCell off, or a "<NOCLIP>" marker present, the text is
                        ' rendered unclipped.
                        If modMain.pubClipCell AndAlso Not fundamental Then

                            'Define the clipping object.
                            Dim MfClip As MfMake = New MfMake()
                            With MfClip
                                .FigType = modMain.FigTypeConstants.FIG_GROUP
                                Select Case tab_mode
                                    Case TabModeConstants.TAB_CENTER_REV
                                        Select Case ty
                                            Case 90, 270
                                                ' For vertical text the horizontal bounds are
                                                ' ordered, and the window is centred on (Dy2 + Dx2)
                                                ' / 2 with a height of tx.
                                                If Dy1 > Dx1 Then FSwap(Dy1, Dx1)
                                                .AddData(Dy1, 0.5 * (Dy2 + Dx2 - tx))
                                                .AddData(Dx1, 0.5 * (Dy2 + Dx2 - tx))
                                                .AddData(Dx1, 0.5 * (Dy2 + Dx2 + tx))
                                                .AddData(Dy1, 0.5 * (Dy2 + Dx2 + tx))
                                            Case Else
                                                If Dy2 > Dx2 Then FSwap(Dy2, Dx2)
                                                .AddData(0.5 * (Dy1 + Dx1 - tx), Dy2)
                                                .AddData(0.5 * (Dy1 + Dx1 + tx), Dy2)
                                                .AddData(0.5 * (Dy1 + Dx1 + tx), Dx2)
                                                .AddData(0.5 * (Dy1 + Dx1 - tx), Dx2)
                                        End Select
                                    Case TabModeConstants.TAB_RIGHT
                                        Select Case ty
                                            Case 90
                                                .AddData(Dy1, Dx2)
                                                .AddData(Dx1, Dx2)
                                                .AddData(Dx1, Dx2 + tx)
                                                .AddData(Dy1, Dx2 + tx)
                                            Case 180
                                                .AddData(Dx1, Dx2)
                                                .AddData(Dx1 + tx, Dx2)
                                                .AddData(Dx1 + tx, Dy2)
                                                .AddData(Dx1, Dy2)
                                            Case 270
                                                .AddData(Dx1, Dx2)
                                                .AddData(Dy1, Dx2)
                                                .AddData(Dy1, Dx2 - tx)
                                                .AddData(Dx1, Dx2 - tx)
                                            Case Else
                                                .AddData(Dx1 - tx, Dy2)
                                                .AddData(Dx1, Dy2)
                                                .AddData(Dx1, Dx2)
                                                .AddData(Dx1 - tx, Dx2)
                                        End Select
                                    Case Else
                                        Select Case ty
                                            Case 90
                                                .AddData(Dy1, Dy2)
                                                .AddData(Dx1, Dy2)
                                                ' At escapement 90 the forward window runs from Dy2
                                                ' toward smaller y, by tx.
                                                .AddData(Dx1, Dy2 - tx)
                                                .AddData(Dy1, Dy2 - tx)
                                            Case 180
                                                .AddData(Dy1 - tx, Dx2)
                                                .AddData(Dy1, Dx2)
                                                .AddData(Dy1, Dy2)
                                                .AddData(Dy1 - tx, Dy2)
                                            Case 270
                                                .AddData(Dx1, Dy2)
                                                .AddData(Dy1, Dy2)
                                                .AddData(Dy1, Dy2 + tx)
                                                .AddData(Dx1, Dy2 + tx)
                                            Case Else
                                                .AddData(Dy1, Dy2)
                                                .AddData(Dy1 + tx, Dy2)
                                                .AddData(Dy1 + tx, Dx2)
                                                .AddData(Dy1, Dx2)
                                        End Select
                                End Select
                                .CalcPoints(False)
                                .Children.Add(ddd, Nothing, Nothing, Nothing)
                                .AutoRange = True
                                ddd.MfParent = MfClip
                                .Render(hdc, tc1, tc2, tc3, False)
                                ' Detaching ddd after Render leaves MfClip without children, and
                                ' ddd without a parent.
                                .Children.Remove(1)
                                ddd.MfParent = Nothing
                            End With
                        Else
                            'Draw the text without clipping.
                            .Render(hdc, tc1, tc2, tc3, False)
                        End If

                    End If

                    'Reset the wrap dimension.
                    jw = 0

                Else

                    'Set up text control.
                    .Caption = w1
                    ' This is the unclipped path: the helper's box comes straight from the stored
                    ' corners.
                    .ClearData()
                    .AddData(Dy1, Dy2)
                    .AddData(Dx1, Dy2)
                    .AddData(Dx1, Dx2)
                    .AddData(Dy1, Dx2)
                    .CalcPoints(False)

                    'Draw the text on the canvas.
                    .Render(hdc, tc1, tc2, tc3, False)

                End If

                'Reset text origin.
                .RenderOffsetX = 0 : .RenderOffsetY = 0
            End With

        End If

    End Sub

    ''' <summary>
    ''' Places a bullet string at an x derived from bullet_pos and tb, independent of the current x.
    ''' The bullet is measured in the first pass and its stored box is drawn in the second. The
    ''' current point is moved back to where it was read, so the bullet does not advance the line.
    ''' </summary>
    Private Sub BulletTag(hdc As Integer, hdc_ref As MfCompDC, tc As Integer, bm As Integer, bc As Integer, fName As String, fChar As Short, fBold As Boolean, fItalic As Boolean, fUnder As Boolean, fStrike As Boolean, fk As Single, bullet_s As String, bullet_pos As Single, tb As Integer, sc As Single)

        Dim ddd As MfMake

        'Set up default parameters.
        ddd = New MfMake()
        ddd.MfCopySource = Me
        CopyObject(ddd, False, True)
        With ddd
            .WrapMode = WrapModeConstants.WRAP_NOFOLD
            .FundType = "string"
            .PreserveDef = True
            .TextColor = tc
            .BkMode = CType(bm, MfMake.BkModeConstants)
            .BkColor = bc

            .FontName = fName
            .FontCharSet = fChar
            .FontItalic = fItalic
            .FontBold = fBold
            .FontUnderline = fUnder
            .FontStrikethru = fStrike

            .FontSize = FontSize * fk
        End With

        Dim p1(1) As Single, tx As Single, ty As Single, tc1(,) As Single, tc2() As Byte, tc3 As Integer, Dx1 As Single, Dy1 As Single, Dx2 As Single, Dy2 As Single, w1 As String

        'Render text on the page.
        If hdc = 0 Then

            'Get the current point in the drawing.
            GetCurrentPositionEx2(hdc_ref, p1)

            'Measure the text as it appears in the figure.
            ddd.Caption = bullet_s
            ' The bullet's measured width tx sets the far edge of its box, and ty sets the box's
            ' height.
            Call ddd.TextSize(tx, ty, sc)

            'Position the cursor.
            MoveToEx2(hdc_ref, p1(0), p1(1))

            'Write the text to the string control string.
            If bullet_pos >= 0 Then
                ' A non-negative bullet_pos puts the left edge at -bullet_pos * tb: 1.5 with tb =
                ' 20 gives a box from -30 to -30 + tx. A negative bullet_pos puts the right edge
                ' there instead: -1 gives a box ending at -20 and starting at -20 - tx.
                sctl.AddStr(-bullet_pos * tb, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(-bullet_pos * tb + tx, p1(1) + ty, Nothing, 0, fk, True)
            Else
                sctl.AddStr(bullet_pos * tb - tx, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(bullet_pos * tb, p1(1) + ty, Nothing, 0, fk, True)
            End If

        Else

            'Get the stored text line.
            sctl.PlayTextLineString(Dy1, Dy2, Dx1, Dx2, w1)

            'Set up text control.
            With ddd
                ' Only the stored text w1 and its box are used here. bullet_s and bullet_pos
                ' matter only in the measuring pass.
                .Caption = w1
                .ClearData()
                .AddData(Dy1, Dy2)
                .AddData(Dx1, Dy2)
                .AddData(Dx1, Dx2)
                .AddData(Dy1, Dx2)
                .CalcPoints(False)

                'Draw the text on the canvas.
                .Render(hdc, tc1, tc2, tc3, False)

                'Reset text origin.
                .RenderOffsetX = 0 : .RenderOffsetY = 0
            End With

        End If

    End Sub
    ''' <summary>
    ''' This is the Integer-handle form of the bullet routine, with the same steps.
    ''' </summary>
    Private Sub BulletTag(hdc As Integer, hdc_ref As Integer, tc As Integer, bm As Integer, bc As Integer, fName As String, fChar As Short, fBold As Boolean, fItalic As Boolean, fUnder As Boolean, fStrike As Boolean, fk As Single, bullet_s As String, bullet_pos As Single, tb As Integer, sc As Single)

        Dim ddd As MfMake

        'Set up default parameters.
        ddd = New MfMake()
        ddd.MfCopySource = Me
        CopyObject(ddd, False, True)
        With ddd
            .WrapMode = WrapModeConstants.WRAP_NOFOLD
            .FundType = "string"
            .PreserveDef = True
            .TextColor = tc
            .BkMode = CType(bm, MfMake.BkModeConstants)
            .BkColor = bc

            .FontName = fName
            .FontCharSet = fChar
            .FontItalic = fItalic
            .FontBold = fBold
            .FontUnderline = fUnder
            .FontStrikethru = fStrike

            .FontSize = FontSize * fk
        End With

        Dim p1(1) As Single, tx As Single, ty As Single, tc1(,) As Single, tc2() As Byte, tc3 As Integer, Dx1 As Single, Dy1 As Single, Dx2 As Single, Dy2 As Single, w1 As String

        'Render text on the page.
        If hdc = 0 Then

            'Get the current point in the drawing.
            GetCurrentPositionEx2(hdc_ref, p1)

            'Measure the text as it appears in the figure.
            ddd.Caption = bullet_s
            Call ddd.TextSize(tx, ty, sc)

            'Position the cursor.
            MoveToEx2(hdc_ref, p1(0), p1(1))

            'Write the text to the string control string.
            If bullet_pos >= 0 Then
                ' For example, bullet_pos = 2, tb = 10 and tx = 8 store a box from -20 to -12.
                sctl.AddStr(-bullet_pos * tb, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(-bullet_pos * tb + tx, p1(1) + ty, Nothing, 0, fk, True)
            Else
                sctl.AddStr(bullet_pos * tb - tx, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(bullet_pos * tb, p1(1) + ty, Nothing, 0, fk, True)
            End If

        Else

            'Get the stored text line.
            sctl.PlayTextLineString(Dy1, Dy2, Dx1, Dx2, w1)

            'Set up text control.
            With ddd
                ' The helper is redrawn from the stored corners, the same way the unclipped tab
                ' path draws.
                .Caption = w1
                .ClearData()
                .AddData(Dy1, Dy2)
                .AddData(Dx1, Dy2)
                .AddData(Dx1, Dx2)
                .AddData(Dy1, Dx2)
                .CalcPoints(False)

                'Draw the text on the canvas.
                .Render(hdc, tc1, tc2, tc3, False)

                'Reset text origin.
                .RenderOffsetX = 0 : .RenderOffsetY = 0
            End With

        End If

    End Sub

    ''' <summary>
    ''' Builds a label from number_left, number_x and number_right, then places, stores and draws it
    ''' in the same way as the bullet routine.
    ''' </summary>
    Private Sub NumberTag(hdc As Integer, hdc_ref As MfCompDC, tc As Integer, bm As Integer, bc As Integer, fName As String, fChar As Short, fBold As Boolean, fItalic As Boolean, fUnder As Boolean, fStrike As Boolean, fk As Single, number_left As String, number_right As String, number_x As Integer, number_pos As Single, tb As Integer, sc As Single)

        Dim ddd As MfMake

        'Set up default parameters.
        ddd = New MfMake()
        ddd.MfCopySource = Me
        CopyObject(ddd, False, True)
        With ddd
            .WrapMode = WrapModeConstants.WRAP_NOFOLD
            .FundType = "string"
            .PreserveDef = True
            .TextColor = tc
            .BkMode = CType(bm, MfMake.BkModeConstants)
            .BkColor = bc

            .FontName = fName
            .FontCharSet = fChar
            .FontItalic = fItalic
            .FontBold = fBold
            .FontUnderline = fUnder
            .FontStrikethru = fStrike

            .FontSize = FontSize * fk
        End With

        Dim p1(1) As Single, tx As Single, ty As Single, tc1(,) As Single, tc2() As Byte, tc3 As Integer, Dx1 As Single, Dy1 As Single, Dx2 As Single, Dy2 As Single, w1 As String

        'Render text on the page.
        If hdc = 0 Then

            'Get the current point in the drawing.
            GetCurrentPositionEx2(hdc_ref, p1)

            'Measure the text as it appears in the figure.
            ddd.Caption = number_left + CStr(number_x) + number_right
            ' The caption measured here is built with CStr. That keeps + as string concatenation
            ' under Option Strict Off, so "(", 3 and ")" give "(3)" rather than an attempted
            ' numeric sum.
            Call ddd.TextSize(tx, ty, sc)

            'Position the cursor.
            MoveToEx2(hdc_ref, p1(0), p1(1))

            'Write the text to the string control string.
            If number_pos >= 0 Then
                ' number_pos = 0.5 with tb = 40 puts the label's left edge at -20. A negative
                ' number_pos puts its right edge at number_pos * tb.
                sctl.AddStr(-number_pos * tb, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(-number_pos * tb + tx, p1(1) + ty, Nothing, 0, fk, True)
            Else
                sctl.AddStr(number_pos * tb - tx, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(number_pos * tb, p1(1) + ty, Nothing, 0, fk, True)
            End If

        Else

            'Get the stored text line.
            sctl.PlayTextLineString(Dy1, Dy2, Dx1, Dx2, w1)

            'Set up text control.
            With ddd
                ' The label text drawn here comes from the stored line, not from number_x.
                .Caption = w1
                .ClearData()
                .AddData(Dy1, Dy2)
                .AddData(Dx1, Dy2)
                .AddData(Dx1, Dx2)
                .AddData(Dy1, Dx2)
                .CalcPoints(False)

                'Draw the text on the canvas.
                .Render(hdc, tc1, tc2, tc3, False)

                'Reset text origin.
                .RenderOffsetX = 0 : .RenderOffsetY = 0
            End With

        End If

    End Sub
    ''' <summary>
    ''' This is the Integer-handle form of the number routine.
    ''' </summary>
    Private Sub NumberTag(hdc As Integer, hdc_ref As Integer, tc As Integer, bm As Integer, bc As Integer, fName As String, fChar As Short, fBold As Boolean, fItalic As Boolean, fUnder As Boolean, fStrike As Boolean, fk As Single, number_left As String, number_right As String, number_x As Integer, number_pos As Single, tb As Integer, sc As Single)

        Dim ddd As MfMake

        'Set up default parameters.
        ddd = New MfMake()
        ddd.MfCopySource = Me
        CopyObject(ddd, False, True)
        With ddd
            .WrapMode = WrapModeConstants.WRAP_NOFOLD
            .FundType = "string"
            .PreserveDef = True
            .TextColor = tc
            .BkMode = CType(bm, MfMake.BkModeConstants)
            .BkColor = bc

            .FontName = fName
            .FontCharSet = fChar
            .FontItalic = fItalic
            .FontBold = fBold
            .FontUnderline = fUnder
            .FontStrikethru = fStrike

            .FontSize = FontSize * fk
        End With

        Dim p1(1) As Single, tx As Single, ty As Single, tc1(,) As Single, tc2() As Byte, tc3 As Integer, Dx1 As Single, Dy1 As Single, Dx2 As Single, Dy2 As Single, w1 As String

        'Render text on the page.
        If hdc = 0 Then

            'Get the current point in the drawing.
            GetCurrentPositionEx2(hdc_ref, p1)

            'Measure the text as it appears in the figure.
            ddd.Caption = number_left + CStr(number_x) + number_right
            Call ddd.TextSize(tx, ty, sc)

            'Position the cursor.
            MoveToEx2(hdc_ref, p1(0), p1(1))

            'Write the text to the string control string.
            If number_pos >= 0 Then
                ' The label's box is tx wide and ty high, starting at -number_pos * tb.
                sctl.AddStr(-number_pos * tb, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(-number_pos * tb + tx, p1(1) + ty, Nothing, 0, fk, True)
            Else
                sctl.AddStr(number_pos * tb - tx, p1(1), ddd.Caption, 0, fk, False)
                sctl.AddStr(number_pos * tb, p1(1) + ty, Nothing, 0, fk, True)
            End If

        Else

            'Get the stored text line.
            sctl.PlayTextLineString(Dy1, Dy2, Dx1, Dx2, w1)

            'Set up text control.
            With ddd
                .Caption = w1
                .ClearData()
                .AddData(Dy1, Dy2)
                .AddData(Dx1, Dy2)
                .AddData(Dx1, Dx2)
                .AddData(Dy1, Dx2)
                .CalcPoints(False)

                'Draw the text on the canvas.
                .Render(hdc, tc1, tc2, tc3, False)

                'Reset text origin.
                .RenderOffsetX = 0 : .RenderOffsetY = 0
            End With

        End If

    End Sub

    ''' <summary>
    ''' Writes w in the Symbol font. If the current font is already Symbol, w goes straight to
    ''' OutOneChar. Otherwise the font is switched to Symbol with character set 2 around the call,
    ''' then restored to fName and fChar.
    ''' </summary>
    Private Sub OutGreek(hdc As Integer, hdc_ref As MfCompDC, ByRef ptprev As Integer, w As String, tw As Integer, wp As Boolean, fk As Single, fontfactor As Single, fName As String, fChar As Short, ff As Single, fBold As Boolean, fItalic As Boolean, fUnder As Boolean, fStrike As Boolean, fWidth As Single, ByRef BrBase As Integer, nIndent As Integer)

        Dim p1(1) As Single

        If fName = "Symbol" Then
            Call OutOneChar(hdc, hdc_ref, ptprev, w, tw, wp, fk, fontfactor, fChar, BrBase, nIndent)
            Exit Sub
        End If

        If hdc = 0 And fChar = 128S And Not (FontBaseline = 0) Then
            GetCurrentPositionEx2(hdc_ref, p1)
            MoveToEx2(hdc_ref, p1(0), p1(1) - fontfactor * FontBaseline / 100)
        End If

        SetFont(hdc, hdc_ref, 2, "Symbol", 1, ff, fBold, fItalic, fUnder, fStrike, fWidth)
        Call OutOneChar(hdc, hdc_ref, ptprev, w, tw, wp, fk, fontfactor, fChar, BrBase, nIndent)
        ' Restoring with fChar and fName returns the caller's font, so later pieces of the line
        ' are not set in Symbol.
        SetFont(hdc, hdc_ref, fChar, fName, 1, ff, fBold, fItalic, fUnder, fStrike, fWidth) ' restore

        ' The reverse shift starts from the position after output. Only y is undone, and the x
        ' advance from the Symbol text is kept.
        If hdc = 0 And fChar = 128S And Not (FontBaseline = 0) Then
            GetCurrentPositionEx2(hdc_ref, p1)
            MoveToEx2(hdc_ref, p1(0), p1(1) + fontfactor * FontBaseline / 100)
        End If

    End Sub
    ''' <summary>
    ''' This is the Integer-handle form of the Symbol-font routine.
    ''' </summary>
    Private Sub OutGreek(hdc As Integer, hdc_ref As Integer, ByRef ptprev As Integer, w As String, tw As Integer, wp As Boolean, fk As Single, fontfactor As Single, fName As String, fChar As Short, ff As Single, fBold As Boolean, fItalic As Boolean, fUnder As Boolean, fStrike As Boolean, fWidth As Single, ByRef BrBase As Integer, nIndent As Integer)

        Dim p1(1) As Single

        If fName = "Symbol" Then
            Call OutOneChar(hdc, hdc_ref, ptprev, w, tw, wp, fk, fontfactor, fChar, BrBase, nIndent)
            Exit Sub
        End If

        ' Both shifts happen only when hdc is zero. The drawing pass replays stored positions and
        ' needs no adjustment.
        If hdc = 0 And fChar = 128S And Not (FontBaseline = 0) Then
            GetCurrentPositionEx2(hdc_ref, p1)
            MoveToEx2(hdc_ref, p1(0), p1(1) - fontfactor * FontBaseline / 100)
        End If

        ' The order matters: the pen is shifted first, then the font is switched, then the text is
        ' output.
        SetFont(hdc, hdc_ref, 2, "Symbol", 1, ff, fBold, fItalic, fUnder, fStrike, fWidth)
        Call OutOneChar(hdc, hdc_ref, ptprev, w, tw, wp, fk, fontfactor, fChar, BrBase, nIndent)
        SetFont(hdc, hdc_ref, fChar, fName, 1, ff, fBold, fItalic, fUnder, fStrike, fWidth) ' restore

        If hdc = 0 And fChar = 128S And Not (FontBaseline = 0) Then
            GetCurrentPositionEx2(hdc_ref, p1)
            MoveToEx2(hdc_ref, p1(0), p1(1) + fontfactor * FontBaseline / 100)
        End If

    End Sub
    ''' <summary>
    ''' Outputs one piece of text. In the drawing pass it replays stored text. In the measuring pass
    ''' it writes w on the reference context, and either stores w where it landed or wraps it to the
    ''' next baseline at nIndent, updating BrBase and ptprev for the caller.
    ''' </summary>
    Private Sub OutOneChar(hdc As Integer, hdc_ref As MfCompDC, ByRef ptprev As Integer, w As String, tw As Integer, wp As Boolean, fk As Single, fontfactor As Single, fChar As Short, ByRef BrBase As Integer, nIndent As Integer)

        Dim p1(1) As Single

        ' In the drawing pass w is not used. sctl.PlayText draws the stored text instead.
        If hdc <> 0 Then
            sctl.PlayText(hdc)
        Else

            ' ptprev takes the pen's x before output, rounded to an Integer. The position is read
            ' again after TextOut at 0, 0, so the code relies on TextOut advancing the current
            ' point.
            GetCurrentPositionEx2(hdc_ref, p1) : ptprev = p1(0)
            TextOut(hdc_ref, 0, 0, w, modMain.lstrlen(w))
            GetCurrentPositionEx2(hdc_ref, p1)
            ' The piece stays on the line if it starts at x 0 (moving it down would not make it
            ' fit), if its end x is within tw, or if wp is False. For example, tw = 400, a start
            ' of 380 and an end of 410 with wp True wraps the piece.
            If ptprev = 0 Or p1(0) <= tw Or Not wp Then
                sctl.AddStr(ptprev, p1(1), w, 0, fk, False)
            Else

                'Wrap the text to the next line.
                sctl.AddLine(ptprev)

                'Get the 'leftover' above the baseline.
                Dim extra_above As Integer
                ' extra_above keeps the piece's vertical offset from the old baseline, or zero
                ' when fk is 1, so raised or lowered text keeps that offset on the new line. The
                ' Integer assignment rounds it.
                If fk = 1 Then extra_above = 0 Else extra_above = p1(1) - BrBase
                ' BrBase advances by one break height scaled by fontfactor and is rounded to an
                ' Integer: 100 + 12 * 1.2 = 114.4 becomes 114.
                BrBase = BrBase + fontfactor * BreakHeight

                'Position the text at the new baseline.
                If fChar = 128S Then p1(1) = BrBase + extra_above Else p1(1) = BrBase - fontfactor * FontBaseline / 100 + extra_above
                ' For character set 128, the new y is BrBase plus the offset. Otherwise it is
                ' BrBase less fontfactor * FontBaseline / 100 plus the offset: for example, 114 -
                ' 30 * 20 / 100 = 108. x restarts at nIndent, and the second TextOut leaves the
                ' current point after the wrapped piece.
                MoveToEx2(hdc_ref, nIndent, p1(1))

                'Write the text to this baseline.
                TextOut(hdc_ref, 0, 0, w, modMain.lstrlen(w))

                'Store the string.
                sctl.AddStr(nIndent, p1(1), w, 0, fk, False)

            End If

        End If

    End Sub
    ''' <summary>
    ''' This is the Integer-handle form of the single-piece output routine, calling modMain.TextOut
    ''' directly.
    ''' </summary>
    Private Sub OutOneChar(hdc As Integer, hdc_ref As Integer, ByRef ptprev As Integer, w As String, tw As Integer, wp As Boolean, fk As Single, fontfactor As Single, fChar As Short, ByRef BrBase As Integer, nIndent As Integer)

        Dim p1(1) As Single

        If hdc <> 0 Then
            sctl.PlayText(hdc)
        Else

            GetCurrentPositionEx2(hdc_ref, p1) : ptprev = p1(0)
            modMain.TextOut(hdc_ref, 0, 0, w, modMain.lstrlen(w))
            GetCurrentPositionEx2(hdc_ref, p1)
            ' A piece starting at 0 is never wrapped, even when it is wider than tw, so it is kept
            ' rather than pushed to a new line.
            If ptprev = 0 Or p1(0) <= tw Or Not wp Then
                sctl.AddStr(ptprev, p1(1), w, 0, fk, False)
            Else

                'Wrap the text to the next line.
                sctl.AddLine(ptprev)

                'Get the 'leftover' above the baseline.
                Dim extra_above As Integer
                If fk = 1 Then extra_above = 0 Else extra_above = p1(1) - BrBase
                ' BrBase is ByRef, so the caller's baseline moves down with each wrap.
                BrBase = BrBase + fontfactor * BreakHeight

                'Position the text at the new baseline.
                If fChar = 128S Then p1(1) = BrBase + extra_above Else p1(1) = BrBase - fontfactor * FontBaseline / 100 + extra_above
                ' The wrapped piece is written and stored at nIndent on the new baseline, using
                ' the same y for both.
                MoveToEx2(hdc_ref, nIndent, p1(1))

                'Write the text to this baseline.
                modMain.TextOut(hdc_ref, 0, 0, w, modMain.lstrlen(w))

                'Store the string.
                sctl.AddStr(nIndent, p1(1), w, 0, fk, False)

            End If

        End If

    End Sub

End Class
