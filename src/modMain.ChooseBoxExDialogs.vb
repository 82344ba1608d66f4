' Builds a modal choice dialog at run time on the shared form frmChoose and returns the chosen
' value. Each Choose function parses its button specs, measures text with the form's font,
' disposes the previous call's controls, and adds a wrapped prompt label and a column of buttons.
' It then sizes the form, shows it, and returns Val(frmChoose.Tag). The three variants differ only
' in input format and extras: label/colour pairs, plain labels with an optional help button, and
' plain labels plus a checkbox whose state is written back ByRef. Every variant reads
' pubDialogTitle, resets pubDialogBoxPos, and reuses the same form, so calls must not overlap. The
' small helpers after them test image file extensions, compare two segment directions, and rewrite
' an equation as an expression.
Option Strict Off
Option Explicit On


Partial Module modMain

    ''' <summary>
    ''' Arguments come in pairs: a label spec, then an OLE colour for that button's text. They are
    ''' given either as a flat list or as a single array. For example ("OK*", &amp;HFF, "キャンセル", 0)
    ''' gives UBound 3, so the last index is (3+1)/2-1 = 1, which means two buttons.
    ''' </summary>
    Public Function ChooseBoxExColor(ByVal sTitle As String, ByVal sPrompt As String, ByVal ParamArray cmdList0() As Object) As Integer
        Dim NowCursor As Cursor
        Dim n, pos As Integer, formWidth, formHeight As Integer
        Dim nMaxButtonCmd, nLimitButtonCmd As Integer
        Dim cmdList() As String, colList() As Integer, MsgPrompt As String
        Dim cmdStr(), toolTipStr() As String
        Dim szWide, szHeight As SizeF, szTemati As SizeF
        Dim btn As System.Windows.Forms.Button
        Dim objList As Object, n1 As Integer

        nMaxButtonCmd = UBound(cmdList0)
        ' Exactly one argument means the caller passed one array. Its elements are read as
        ' label/colour pairs, and nMaxButtonCmd becomes the last button index, not a count.
        If nMaxButtonCmd = 0 Then
            objList = cmdList0(0)
            nMaxButtonCmd = (UBound(objList) + 1) / 2 - 1
            ReDim cmdList(nMaxButtonCmd), colList(nMaxButtonCmd)
            For n = 0 To nMaxButtonCmd
                cmdList(n) = objList(2 * n)
                colList(n) = objList(2 * n + 1)
            Next
        Else
            nMaxButtonCmd = (nMaxButtonCmd + 1) / 2 - 1
            ReDim cmdList(nMaxButtonCmd), colList(nMaxButtonCmd)
            For n = 0 To nMaxButtonCmd
                cmdList(n) = cmdList0(2 * n)
                colList(n) = cmdList0(2 * n + 1)
            Next
        End If

        ' The wrapped prompt is what gets measured and shown, so the dialog's width follows the
        ' wrapped text, not the raw string.
        MsgPrompt = WordWrap(sPrompt, 30)

        'Display the buttons
        ReDim cmdStr(nMaxButtonCmd), toolTipStr(nMaxButtonCmd)
        ' A value of -1 means no button is the Enter (Accept) or Esc (Cancel) default, which is
        ' the case unless a spec marks one.
        nLimitButtonCmd = -1
        n1 = -1
        For n = 0 To nMaxButtonCmd
            ' Spec syntax is "label|tooltip". A leading "|" makes the rest the label with no
            ' tooltip. If several specs carry the same marker, the later one wins.
            pos = InStr(cmdList(n), "|")
            If pos = 1 Then
                cmdStr(n) = Mid(cmdList(n), 2)
            ElseIf pos > 0 Then
                cmdStr(n) = Left(cmdList(n), pos - 1)
                toolTipStr(n) = Mid(cmdList(n), pos + 1)
            Else
                cmdStr(n) = cmdList(n)
            End If
            ' A trailing "*" marks the Accept button and "#" marks the Cancel button. A label
            ' exactly equal to "キャンセル" also becomes Cancel. "*" is tested both before and after
            ' "#", so "OK*#" and "OK#*" both set both flags.
            If cmdStr(n).EndsWith("*") Then
                cmdStr(n) = RDel1(cmdStr(n))
                nLimitButtonCmd = n
            End If
            If cmdStr(n).EndsWith("#") Then
                cmdStr(n) = RDel1(cmdStr(n))
                n1 = n
            ElseIf cmdStr(n) Like "キャンセル" Then
                n1 = n
            End If
            If cmdStr(n).EndsWith("*") Then
                cmdStr(n) = RDel1(cmdStr(n))
                nLimitButtonCmd = n
            End If
        Next
        ' The form is positioned before its size is recalculated below.
        CenterAlign(frmChoose, DLG_VERTPOS.DVP_Center)
        With frmChoose
            ' The title falls back in this order: the argument, then pubDialogTitle, then the
            ' application title.
            If Len(sTitle) Then
                .Text = StrWide(sTitle)
            ElseIf Len(pubDialogTitle) Then
                .Text = StrWide(pubDialogTitle)
            Else
                .Text = StrWide(My.Application.Info.Title)
            End If
            '
            Dim wid1 As Single
            With .CreateGraphics()
                ' szWide starts as the width of 16 "W"s, which is the minimum button width. Every
                ' label plus a four-"W" padding (szTemati) can widen it. szHeight is only scratch
                ' here; after the loop it holds the prompt's size plus the same padding.
                szWide = .MeasureString(New String("W", 16), frmChoose.Font)
                szTemati = .MeasureString("WWWW", frmChoose.Font)
                For n = 0 To nMaxButtonCmd
                    szHeight = .MeasureString(cmdStr(n), frmChoose.Font)
                    If szHeight.Width + szTemati.Width > szWide.Width Then
                        szWide.Width = szHeight.Width + szTemati.Width
                    End If
                Next
                szHeight = .MeasureString(MsgPrompt, frmChoose.Font)
                szHeight.Width = szHeight.Width + szTemati.Width
                ' The Graphics object from CreateGraphics is disposed here; it is used only for
                ' measuring.
                .Dispose()
            End With
            '
            .SuspendLayout()
            ' The previous call's controls are removed first: defaults, tooltips, then the
            ' controls themselves. Disposing a child removes it from Controls, so the loop runs
            ' backwards to keep indices valid.
            .AcceptButton = Nothing
            .CancelButton = Nothing
            .ToolTip1.RemoveAll()
            For n = .Controls.Count - 1 To 0 Step -1
                .Controls(n).Dispose()
            Next
            .Controls.Clear()
            '
            wid1 = (szHeight.Width - szWide.Width) / 2
            ' wid1 is half of (padded prompt width minus button width). If the prompt is wider,
            ' the label sits at the left margin. Otherwise it shifts right to centre over the
            ' buttons; for example, a prompt of 200 and buttons of 300 give wid1 = -50, so the
            ' label goes to x = 58.
            Dim Label1 As New System.Windows.Forms.Label
            Label1.Name = "Label1"
            Label1.Text = MsgPrompt
            Label1.AutoSize = True
            If wid1 > 0 Then
                Label1.Location = New System.Drawing.Point(8, 8)
            Else
                Label1.Location = New System.Drawing.Point(8 - wid1, 8)
            End If
            .Controls.Add(Label1)
            '
            For n = 0 To nMaxButtonCmd
                btn = New System.Windows.Forms.Button
                btn.Name = "cmd" & n
                ' Buttons stack below the prompt at 26-pixel steps, each 22 high, which leaves a
                ' 4-pixel gap between them. All buttons share the widest measured width.
                btn.Bounds = New System.Drawing.Rectangle(8,
                    16 + szHeight.Height + 26 * n, szWide.Width, 22)
                btn.ForeColor = System.Drawing.ColorTranslator.FromOle(colList(n))
                ' A colour equal to the button background would make the text invisible, so it
                ' falls back to black.
                If btn.ForeColor.ToArgb() = btn.BackColor.ToArgb() Then
                    btn.ForeColor = System.Drawing.Color.Black
                End If
                btn.Text = cmdStr(n)
                If Len(toolTipStr(n)) Then
                    .ToolTip1.SetToolTip(btn, toolTipStr(n))
                End If
                .Controls.Add(btn)
                ' VB6との違い
                AddHandler btn.Click, AddressOf frmChoose.Button_Click
                ' The result comes from the shared frmChoose handlers, which are wired to every
                ' new button; this method only reads Tag after ShowDialog returns.
                AddHandler btn.Paint, AddressOf frmChoose.Button_Paint
                AddHandler btn.MouseDown, AddressOf frmChoose.Button_MouseDown
                AddHandler btn.MouseUp, AddressOf frmChoose.Button_MouseUp
                ' This assigns the defaults chosen by the "*" and "#" scan, so Enter and Esc
                ' trigger those buttons.
                If n = nLimitButtonCmd Then
                    .AcceptButton = btn
                End If
                If n = n1 Then
                    .CancelButton = btn
                End If
            Next
            .ResumeLayout()
            '
            formWidth = .Width - .ClientSize.Width
            ' formWidth is the border and caption overhead. The client width becomes 16 (an
            ' 8-pixel margin on each side) plus whichever is wider, the padded prompt or the
            ' buttons.
            If wid1 > 0 Then
                .Width = 16 + szHeight.Width + formWidth
            Else
                .Width = 16 + szWide.Width + formWidth
            End If
            ' For the client height, 24 covers the 8-pixel top margin plus the 16 offset, and 22
            ' covers the last button. For example, a prompt 30 high with three buttons gives
            ' 24+30+52+22 = 128, so the last button ends at 120, leaving an 8-pixel bottom margin.
            formHeight = .Height - .ClientSize.Height
            .Height = 24 + szHeight.Height + 26 * nMaxButtonCmd +
                22 + formHeight

            ' The cursor is forced to the default while the modal dialog is open and restored
            ' afterwards only if it was something else.
            NowCursor = Cursor.Current
            Cursor.Current = Cursors.Default
            .Tag = Nothing ' キャンセル時はNothing
            .ShowDialog()
            If NowCursor <> Cursors.Default Then
                Cursor.Current = NowCursor
            End If

        End With
        ' The shared position setting goes back to centred after every dialog, so a caller's
        ' custom position applies to one call only.
        pubDialogBoxPos = DLG_VERTPOS.DVP_Center
        ChooseBoxExColor = Val(frmChoose.Tag)
    End Function

    ''' <summary>
    ''' This is the same as ChooseBoxExColor, except that each argument, or each element of a single
    ''' array argument, is one label spec with no colour.
    ''' </summary>
    Public Function ChooseBoxEx(ByVal sTitle As String, ByVal sPrompt As String, ByVal ParamArray cmdList0() As Object) As Integer
        Dim NowCursor As Cursor
        Dim n, pos As Integer, formWidth, formHeight As Integer
        Dim nMaxButtonCmd, nLimitButtonCmd As Integer
        Dim cmdList(), MsgPrompt As String
        Dim cmdStr(), toolTipStr() As String
        Dim szWide, szHeight As SizeF, szTemati As SizeF
        Dim btn As System.Windows.Forms.Button
        Dim objList As Object, n1 As Integer

        nMaxButtonCmd = UBound(cmdList0)
        If nMaxButtonCmd = 0 Then
            objList = cmdList0(0)
            nMaxButtonCmd = UBound(objList)
            ReDim cmdList(nMaxButtonCmd)
            For n = 0 To nMaxButtonCmd
                cmdList(n) = objList(n)
            Next
        Else
            nMaxButtonCmd = UBound(cmdList0)
            ReDim cmdList(nMaxButtonCmd)
            For n = 0 To nMaxButtonCmd
                cmdList(n) = cmdList0(n)
            Next
        End If
        ' One trailing empty spec is dropped, so ("はい", "いいえ", "") gives two buttons.
        If Len(cmdList(nMaxButtonCmd)) = 0 Then
            nMaxButtonCmd = nMaxButtonCmd - 1
        End If
        'Display the buttons
        If Len(frmChoose.hstr) > 0 Then
            ' When the form has help text in hstr, a "ヘルプ" button is added. If the last spec
            ' starts with "キャンセル", help is inserted before it so cancel stays last; for example
            ' ("OK", "キャンセル") becomes ("OK", "ヘルプ", "キャンセル").
            nMaxButtonCmd = nMaxButtonCmd + 1
            ReDim Preserve cmdList(nMaxButtonCmd)
            If cmdList(nMaxButtonCmd - 1).StartsWith("キャンセル") Then
                cmdList(nMaxButtonCmd) = cmdList(nMaxButtonCmd - 1)
                cmdList(nMaxButtonCmd - 1) = "ヘルプ"
            Else
                cmdList(nMaxButtonCmd) = "ヘルプ"
            End If
        End If

        MsgPrompt = WordWrap(sPrompt, 30)

        'Display the buttons
        ReDim cmdStr(nMaxButtonCmd), toolTipStr(nMaxButtonCmd)
        nLimitButtonCmd = -1
        n1 = -1
        ' This uses the same spec parsing as in ChooseBoxExColor, covering the tooltip split and
        ' the "*" and "#" markers.
        For n = 0 To nMaxButtonCmd
            pos = InStr(cmdList(n), "|")
            If pos = 1 Then
                cmdStr(n) = Mid(cmdList(n), 2)
            ElseIf pos > 0 Then
                cmdStr(n) = Left(cmdList(n), pos - 1)
                toolTipStr(n) = Mid(cmdList(n), pos + 1)
            Else
                cmdStr(n) = cmdList(n)
            End If
            If cmdStr(n).EndsWith("*") Then
                cmdStr(n) = RDel1(cmdStr(n))
                nLimitButtonCmd = n
            End If
            If cmdStr(n).EndsWith("#") Then
                cmdStr(n) = RDel1(cmdStr(n))
                n1 = n
            ElseIf cmdStr(n) Like "キャンセル" Then
                n1 = n
            End If
            If cmdStr(n).EndsWith("*") Then
                cmdStr(n) = RDel1(cmdStr(n))
                nLimitButtonCmd = n
            End If
        Next
        CenterAlign(frmChoose, DLG_VERTPOS.DVP_Center)
        With frmChoose
            If Len(sTitle) Then
                .Text = StrWide(sTitle)
            ElseIf Len(pubDialogTitle) Then
                .Text = StrWide(pubDialogTitle)
            Else
                .Text = StrWide(My.Application.Info.Title)
            End If
            '
            Dim wid1 As Single
            ' The sizing and layout below match ChooseBoxExColor, except that buttons keep the
            ' default text colour.
            With .CreateGraphics()
                szWide = .MeasureString(New String("W", 16), frmChoose.Font)
                szTemati = .MeasureString("WWWW", frmChoose.Font)
                For n = 0 To nMaxButtonCmd
                    szHeight = .MeasureString(cmdStr(n), frmChoose.Font)
                    If szHeight.Width + szTemati.Width > szWide.Width Then
                        szWide.Width = szHeight.Width + szTemati.Width
                    End If
                Next
                szHeight = .MeasureString(MsgPrompt, frmChoose.Font)
                szHeight.Width = szHeight.Width + szTemati.Width
                .Dispose()
            End With
            '
            .SuspendLayout()
            .AcceptButton = Nothing
            .CancelButton = Nothing
            .ToolTip1.RemoveAll()
            For n = .Controls.Count - 1 To 0 Step -1
                .Controls(n).Dispose()
            Next
            .Controls.Clear()
            '
            wid1 = (szHeight.Width - szWide.Width) / 2
            Dim Label1 As New System.Windows.Forms.Label
            Label1.Name = "Label1"
            Label1.Text = MsgPrompt
            Label1.AutoSize = True
            If wid1 > 0 Then
                Label1.Location = New System.Drawing.Point(8, 8)
            Else
                Label1.Location = New System.Drawing.Point(8 - wid1, 8)
            End If
            .Controls.Add(Label1)
            '
            For n = 0 To nMaxButtonCmd
                btn = New System.Windows.Forms.Button
                btn.Name = "cmd" & n
                btn.Bounds = New System.Drawing.Rectangle(8,
                    16 + szHeight.Height + 26 * n, szWide.Width, 22)
                btn.Text = cmdStr(n)
                If Len(toolTipStr(n)) Then
                    .ToolTip1.SetToolTip(btn, toolTipStr(n))
                End If
                .Controls.Add(btn)
                ' VB6との違い
                AddHandler btn.Click, AddressOf frmChoose.Button_Click
                AddHandler btn.Paint, AddressOf frmChoose.Button_Paint
                AddHandler btn.MouseDown, AddressOf frmChoose.Button_MouseDown
                AddHandler btn.MouseUp, AddressOf frmChoose.Button_MouseUp
                If n = nLimitButtonCmd Then
                    .AcceptButton = btn
                End If
                If n = n1 Then
                    .CancelButton = btn
                End If
            Next
            .ResumeLayout()
            '
            formWidth = .Width - .ClientSize.Width
            If wid1 > 0 Then
                .Width = 16 + szHeight.Width + formWidth
            Else
                .Width = 16 + szWide.Width + formWidth
            End If
            formHeight = .Height - .ClientSize.Height
            ' The height formula is the same as in ChooseBoxExColor: margins, prompt height, 26
            ' per extra button, and 22 for the last.
            .Height = 24 + szHeight.Height + 26 * nMaxButtonCmd +
                22 + formHeight

            NowCursor = Cursor.Current
            Cursor.Current = Cursors.Default
            .Tag = Nothing ' キャンセル時はNothing
            .ShowDialog()
            If NowCursor <> Cursors.Default Then
                Cursor.Current = NowCursor
            End If
        End With
        pubDialogBoxPos = DLG_VERTPOS.DVP_Center
        ChooseBoxEx = Val(frmChoose.Tag)
    End Function
    '
    Public Function ChooseBoxExCheck(ByVal sTitle As String, ByVal sPrompt As String, _
            ByVal sCheck As String, ByRef nCheckValue As Integer, ByVal ParamArray cmdList0() As Object) As Integer
        ' This adds a checkbox below the buttons. nCheckValue goes in as nonzero for checked and
        ' comes back as 1 or 0, however the dialog was closed. Button specs are handled as in
        ' ChooseBoxEx.
        Dim NowCursor As Cursor
        Dim n, pos As Integer, formWidth, formHeight As Integer
        Dim nMaxButtonCmd, nLimitButtonCmd As Integer
        Dim cmdList(), MsgPrompt, stCheck, sToolTipCheck As String
        Dim cmdStr(), toolTipStr() As String
        Dim szWide, szHeight As SizeF, szTemati As SizeF, szCheck As SizeF
        Dim btn As System.Windows.Forms.Button
        Dim objList As Object, n1 As Integer

        nMaxButtonCmd = UBound(cmdList0)
        If nMaxButtonCmd = 0 Then
            objList = cmdList0(0)
            nMaxButtonCmd = UBound(objList)
            ReDim cmdList(nMaxButtonCmd)
            For n = 0 To nMaxButtonCmd
                cmdList(n) = objList(n)
            Next
        Else
            nMaxButtonCmd = UBound(cmdList0)
            ReDim cmdList(nMaxButtonCmd)
            For n = 0 To nMaxButtonCmd
                cmdList(n) = cmdList0(n)
            Next
        End If
        If Len(cmdList(nMaxButtonCmd)) = 0 Then
            nMaxButtonCmd = nMaxButtonCmd - 1
        End If
        'Display the buttons
        If Len(frmChoose.hstr) > 0 Then
            nMaxButtonCmd = nMaxButtonCmd + 1
            ReDim Preserve cmdList(nMaxButtonCmd)
            If cmdList(nMaxButtonCmd - 1).StartsWith("キャンセル") Then
                cmdList(nMaxButtonCmd) = cmdList(nMaxButtonCmd - 1)
                cmdList(nMaxButtonCmd - 1) = "ヘルプ"
            Else
                cmdList(nMaxButtonCmd) = "ヘルプ"
            End If
        End If

        MsgPrompt = WordWrap(sPrompt, 30)

        'Display the buttons
        ReDim cmdStr(nMaxButtonCmd), toolTipStr(nMaxButtonCmd)
        nLimitButtonCmd = -1
        n1 = -1
        For n = 0 To nMaxButtonCmd
            pos = InStr(cmdList(n), "|")
            If pos = 1 Then
                cmdStr(n) = Mid(cmdList(n), 2)
            ElseIf pos > 0 Then
                cmdStr(n) = Left(cmdList(n), pos - 1)
                toolTipStr(n) = Mid(cmdList(n), pos + 1)
            Else
                cmdStr(n) = cmdList(n)
            End If
            If cmdStr(n).EndsWith("*") Then
                cmdStr(n) = RDel1(cmdStr(n))
                nLimitButtonCmd = n
            End If
            If cmdStr(n).EndsWith("#") Then
                cmdStr(n) = RDel1(cmdStr(n))
                n1 = n
            ElseIf cmdStr(n) Like "キャンセル" Then
                n1 = n
            End If
            If cmdStr(n).EndsWith("*") Then
                cmdStr(n) = RDel1(cmdStr(n))
                nLimitButtonCmd = n
            End If
        Next
        ' An empty checkbox text falls back to SHOW_NO_CONFIRM. The text then uses the same
        ' "text|tooltip" split as the buttons.
        If sCheck = "" Then sCheck = SHOW_NO_CONFIRM
        pos = InStr(sCheck, "|")
        If pos = 0 Then
            stCheck = sCheck
            sToolTipCheck = ""
        Else
            stCheck = Left(sCheck, pos - 1)
            sToolTipCheck = Mid(sCheck, pos + 1)
        End If
        '
        CenterAlign((frmChoose), DLG_VERTPOS.DVP_Center)
        With frmChoose
            If Len(sTitle) Then
                .Text = StrWide(sTitle)
            ElseIf Len(pubDialogTitle) Then
                .Text = StrWide(pubDialogTitle)
            Else
                .Text = StrWide(My.Application.Info.Title)
            End If
            '
            Dim wid1 As Single
            With .CreateGraphics()
                szWide = .MeasureString(New String("W", 16), frmChoose.Font)
                szTemati = .MeasureString("WWWW", frmChoose.Font)
                For n = 0 To nMaxButtonCmd
                    szHeight = .MeasureString(cmdStr(n), frmChoose.Font)
                    If szHeight.Width + szTemati.Width > szWide.Width Then
                        szWide.Width = szHeight.Width + szTemati.Width
                    End If
                Next
                ' check
                If Len(stCheck) Then
                    ' The checkbox text plus the four-"W" padding can widen the button column, and
                    ' through it the form.
                    szHeight = .MeasureString(stCheck & "WWWW", frmChoose.Font)
                    If szHeight.Width > szWide.Width Then
                        szWide.Width = szHeight.Width
                    End If
                End If
                '
                szHeight = .MeasureString(MsgPrompt, frmChoose.Font)
                szHeight.Width = szHeight.Width + szTemati.Width
                szCheck = .MeasureString(stCheck, frmChoose.Font)
                szCheck.Width = szCheck.Width + szTemati.Width
                .Dispose()
            End With
            '
            .SuspendLayout()
            .AcceptButton = Nothing
            .CancelButton = Nothing
            .ToolTip1.RemoveAll()
            For n = .Controls.Count - 1 To 0 Step -1
                .Controls(n).Dispose()
            Next
            .Controls.Clear()
            '
            wid1 = (szHeight.Width - szWide.Width) / 2
            Dim Label1 As New System.Windows.Forms.Label
            Label1.Name = "Label1"
            Label1.Text = MsgPrompt
            Label1.AutoSize = True
            If wid1 > 0 Then
                Label1.Location = New System.Drawing.Point(8, 8)
            Else
                Label1.Location = New System.Drawing.Point(8 - wid1, 8)
            End If
            .Controls.Add(Label1)
            '
            For n = 0 To nMaxButtonCmd
                btn = New System.Windows.Forms.Button
                btn.Name = "cmd" & n
                btn.Bounds = New System.Drawing.Rectangle(8,
                    16 + szHeight.Height + 26 * n, szWide.Width, 22)
                btn.Text = cmdStr(n)
                If Len(toolTipStr(n)) Then
                    .ToolTip1.SetToolTip(btn, toolTipStr(n))
                End If
                .Controls.Add(btn)
                ' VB6との違い
                AddHandler btn.Click, AddressOf frmChoose.Button_Click
                AddHandler btn.Paint, AddressOf frmChoose.Button_Paint
                AddHandler btn.MouseDown, AddressOf frmChoose.Button_MouseDown
                AddHandler btn.MouseUp, AddressOf frmChoose.Button_MouseUp
                If n = nLimitButtonCmd Then
                    .AcceptButton = btn
                End If
                If n = n1 Then
                    .CancelButton = btn
                End If
            Next
            '
            Dim chk As New System.Windows.Forms.CheckBox
            ' The checkbox takes the row after the last button, at index nMaxButtonCmd+1, and any
            ' nonzero input shows it checked.
            chk.Name = "Check1"
            chk.AutoSize = True
            chk.Text = stCheck
            chk.Checked = CBool(nCheckValue)
            chk.Location = New System.Drawing.Point(8,
                16 + szHeight.Height + 26 * (nMaxButtonCmd + 1))
            If Len(sToolTipCheck) > 0 Then
                .ToolTip1.SetToolTip(chk, sToolTipCheck)
            End If
            .Controls.Add(chk)
            '
            .ResumeLayout()
            '
            formWidth = .Width - .ClientSize.Width
            If wid1 > 0 Then
                .Width = 16 + szHeight.Width + formWidth
            Else
                .Width = 16 + szWide.Width + formWidth
            End If
            formHeight = .Height - .ClientSize.Height
            ' One extra 26-pixel row is reserved for the checkbox, compared with the button-only
            ' variants.
            .Height = 24 + szHeight.Height + 26 * (nMaxButtonCmd + 1) _
                + 22 + formHeight

            NowCursor = Cursor.Current
            Cursor.Current = Cursors.Default
            .Tag = Nothing ' キャンセル時はNothing
            .ShowDialog()
            If NowCursor <> Cursors.Default Then
                Cursor.Current = NowCursor
            End If
            ' The checkbox state is written back even when the dialog was cancelled.
            If chk.Checked Then
                nCheckValue = 1
            Else
                nCheckValue = 0
            End If
        End With
        pubDialogBoxPos = DLG_VERTPOS.DVP_Center
        ChooseBoxExCheck = Val(frmChoose.Tag)
    End Function

    ''' <summary>
    ''' The name is upper-cased so the Like suffix patterns match regardless of case. For example,
    ''' "photo.jpg" is True, but "pic.jpg.bak" is False because only the final extension counts.
    ''' </summary>
    Public Function IsGraphicFileName(ByVal f As String) As Boolean
        f = UCase(f)
        IsGraphicFileName = (f Like "*.BMP") OrElse (f Like "*.DIB") OrElse
            (f Like "*.WMF") OrElse (f Like "*.EMF") OrElse
            (f Like "*.JPEG") OrElse (f Like "*.JPG") OrElse (f Like "*.GIF") OrElse
            (f Like "*.PNG") OrElse (f Like "*.TIF") OrElse (f Like "*.TIFF")
    End Function

    ''' <summary>
    ''' This returns |cos| of the angle between two segments: the absolute dot product divided by
    ''' both lengths, always in the range 0 to 1. Parallel or opposite segments give 1 and
    ''' perpendicular ones give 0. For example, (0,0)-(1,0) against (0,0)-(1,1) gives 1/√2 ≈ 0.707.
    ''' </summary>
    Private Function naiseki(ByRef lc1 As LineCum, ByRef lc2 As LineCum) As Double
        Dim dx As Double, dy As Double
        Dim l1, l2 As Double
        Dim dx2, dy2 As Double
        dx = lc1.X2 - lc1.X1
        dy = lc1.Y2 - lc1.Y1
        l1 = Math.Sqrt(dx * dx + dy * dy)
        dx2 = lc2.X2 - lc2.X1
        dy2 = lc2.Y2 - lc2.Y1
        l2 = Math.Sqrt(dx2 * dx2 + dy2 * dy2)
        ' If either segment has zero length, the function returns the Double default of 0 rather
        ' than dividing by zero.
        If l1 > 0 And l2 > 0 Then
            naiseki = Math.Abs(dx * dx2 + dy * dy2) / l1 / l2
        End If
    End Function
    ''' <summary>
    ''' All spaces are removed first, so "y = x^2" becomes "y=x^2" before the "=" is located.
    ''' </summary>
    Public Function ConvImplicitFunc(ByVal s As String) As String
        Dim pos, pos2 As Integer, s3 As String
        Do
            pos = InStr(s, " ")
            If pos = 0 Then Exit Do
            s = Left(s, pos - 1) & Mid(s, pos + 1)
        Loop
        ' Only the last "=" is rewritten, and only when no ":" follows it. For example, in "a=1:b"
        ' the colon comes later, so the string is returned unchanged.
        pos = InStrRev(s, "=")
        pos2 = InStrRev(s, ":")
        If pos > pos2 Then
            ' An "=" preceded by "=", ">" or "<" belongs to a comparison and is left alone. OrElse
            ' keeps Mid from being called with start 0 when "=" is the first character.
            If pos = 1 OrElse InStr("=><", Mid(s, pos - 1, 1)) = 0 Then
                s3 = Mid(s, pos + 1)
                ' "lhs=rhs" becomes "lhs-(rhs)", and "lhs=0" becomes just "lhs". For example,
                ' "x^2+y^2=1" becomes "x^2+y^2-(1)".
                If s3 = "0" Then
                    s = Left(s, pos - 1)
                Else
                    s = Left(s, pos - 1) & "-(" & s3 & ")"
                End If
            End If
        End If
        ConvImplicitFunc = s
    End Function
End Module
