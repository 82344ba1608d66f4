' Builds modal choice dialogs on the shared frmChoose form. Each entry point flattens its command
' list, parses per-entry markers, rebuilds the form's buttons and returns Val of the form's Tag
' once ShowDialog ends. ChooseBox lays out buttons alone. ChooseBoxCheck also adds a checkbox
' whose state comes back through nCheckValue. The "2" variants rewrite the default marker onto a
' preselected entry, delegate, and store the result in iSelect only when it falls among the
' ordinary entries. State shared across calls lives on frmChoose (hstr, ToolTip1, Controls, Tag)
' and in pubDialogTitle and pubDialogBoxPos.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Windows.Forms

Partial Module modMain

    ''' <summary>
    ''' Default checkbox text for ChooseBoxCheck when the caller passes an empty sCheck, in the same
    ''' "title|tooltip" form as button entries.
    ''' </summary>
    Public Const SHOW_NO_CONFIRM As String = "この確認を表示しない|再起動するまで同じ設定を使います。"

    ''' <summary>
    ''' Each entry is "title", "title|tooltip" or "|title". A trailing "*" on the title makes that
    ''' button the Enter default and a trailing "#" makes it the Escape button; a title of exactly
    ''' キャンセル also becomes the Escape button. The result is Val of frmChoose.Tag after the modal
    ''' dialog closes.
    ''' </summary>
    Public Function ChooseBox(sTitle As String, ByVal ParamArray cmdList0() As Object) As Integer
        Dim i As Integer
        Dim idx As Integer
        Dim nc As Integer

        ':::VB5以降用です。ジャグ配列やParamArrayを使用しています。
        ':::cmdList0はControl Arrayとして渡されたコマンド一覧(Control0.ｘｘｘ - ControlN.ｘｘｘ)でも、
        ':::配列(Array(Control0.ｘｘｘ,  ControlN.ｘｘｘ))でも使用できます。

        nc = UBound(cmdList0)
        Dim tList() As String = Nothing
        Dim cmd As Object

        ':::配列一覧を標準的なコマンド列に変換(1次元に)

        If nc = 0 Then
            ' A single argument is taken as an array holding all entries; otherwise each argument
            ' is one entry.
            cmd = cmdList0(0)
            nc = UBound(cmd)
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmd(i)
            Next
        Else
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmdList0(i)
            Next
        End If

        ' An empty last entry is dropped, so an array built with a trailing separator does not
        ' produce a blank button.
        If Len(tList(nc)) = 0 Then nc = nc - 1
        ' When frmChoose.hstr is non-empty a help button is added. If the last entry starts with
        ' キャンセル, help goes just before it so cancel stays last; e.g. {"Yes","キャンセル"} becomes
        ' {"Yes","ヘルプ","キャンセル"}.
        If Len(frmChoose.hstr) > 0 Then
            nc = nc + 1
            ReDim Preserve tList(nc)
            If tList(nc - 1).StartsWith("キャンセル") Then
                tList(nc) = tList(nc - 1)
                tList(nc - 1) = "ヘルプ"
            Else
                tList(nc) = "ヘルプ"
            End If
        End If

        ' Indexes 0..nc of these arrays match button order and the index that ends up in Tag.
        Dim sButtonTitle(nc) As String
        Dim sButtonTooltip(nc) As String

        Dim iEscapeI As Integer
        Dim iEnterI As Integer
        ' -1 means no Enter or Escape button; the layout loop then leaves AcceptButton and
        ' CancelButton as Nothing.
        iEscapeI = -1
        iEnterI = -1
        For i = 0 To nc
            ' A leading "|" (idx = 1) keeps only the text after it as the title and sets no
            ' tooltip.
            idx = InStr(tList(i), "|")
            If idx = 1 Then
                sButtonTitle(i) = Mid(tList(i), 2)
            ElseIf idx > 0 Then
                sButtonTitle(i) = Left(tList(i), idx - 1)
                sButtonTooltip(i) = Mid(tList(i), idx + 1)
            Else
                sButtonTitle(i) = tList(i)
            End If
            ' "*" is checked both before and after "#" so either marker order works. "OK#*" loses
            ' "*" here and then "#"; "OK*#" loses "#" below and then "*". Both leave "OK" as the
            ' Enter and Escape button.
            If (sButtonTitle(i).EndsWith("*")) Then
                sButtonTitle(i) = RDel1(sButtonTitle(i))
                iEnterI = i
            End If

            If sButtonTitle(i).EndsWith("#") Then
                sButtonTitle(i) = RDel1(sButtonTitle(i))
                iEscapeI = i
            ElseIf sButtonTitle(i) Like "キャンセル" Then
                iEscapeI = i
            End If
            If sButtonTitle(i).EndsWith("*") Then
                sButtonTitle(i) = RDel1(sButtonTitle(i))
                iEnterI = i
            End If
        Next i


        ' The form is positioned before its size is recalculated below.
        CenterAlign(frmChoose, DLG_VERTPOS.DVP_Center)

        With frmChoose
            ' Title fallback order: argument, then pubDialogTitle, then the application title,
            ' each shown through StrWide.
            If Len(sTitle) Then
                .Text = StrWide(sTitle)
            ElseIf Len(pubDialogTitle) Then
                .Text = StrWide(pubDialogTitle)
            Else
                .Text = StrWide(My.Application.Info.Title)
            End If

            '' *** MsgBoxにならい、横幅はボタンの幅に合わせる。
            Dim sz As SizeF
            Dim g As Graphics
            g = .CreateGraphics

            Const BUTTON_WIDTH_MIN = 16
            ' Buttons are at least as wide as 16 "W" characters in the form font.
            sz = g.MeasureString(New String("W", BUTTON_WIDTH_MIN), frmChoose.Font)

            For idx = 0 To nc
                Dim sz1 As SizeF
                ' Each title is measured with four extra "W" widths of padding, and the widest one
                ' sets the width for every button.
                sz1 = g.MeasureString(sButtonTitle(idx) & "WWWW", frmChoose.Font)
                If sz1.Width > sz.Width Then
                    sz.Width = sz1.Width
                End If
            Next
            g.Dispose()
            g = Nothing

            .SuspendLayout()
            ' Disposing a control removes it from the form's Controls, so index 0 always points at
            ' the next remaining control until the collection is empty.
            Do While .Controls.Count > 0
                .Controls(0).Dispose()
            Loop
            .Controls.Clear()
            .AcceptButton = Nothing
            .CancelButton = Nothing

            ' Tooltips for the previous call's buttons are cleared so only this call's entries
            ' carry tooltips.
            .ToolTip1.RemoveAll()

            Dim oButton As Button

            For i = 0 To nc

                ''コマンドボタンのロード
                oButton = New Button()
                With oButton
                    .Name = "cmd" & i
                    ' Buttons stack vertically 26 pixels apart with height 22, leaving a 4-pixel
                    ' gap, starting 8 pixels from the top left.
                    .Bounds = New Rectangle(8, 8 + 26 * i, sz.Width, 22)
                    .Text = sButtonTitle(i)

                    If Len(sButtonTooltip(i)) Then
                        frmChoose.ToolTip1.SetToolTip(oButton, sButtonTooltip(i))
                    End If
                    frmChoose.Controls.Add(oButton)

                    AddHandler oButton.Click, AddressOf frmChoose.Button_Click
                    AddHandler oButton.Paint, AddressOf frmChoose.Button_Paint
                    AddHandler oButton.MouseDown, AddressOf frmChoose.Button_MouseDown
                    AddHandler oButton.MouseUp, AddressOf frmChoose.Button_MouseUp
                End With
                ' The last entry that carried a marker wins, since later indexes overwrite iEnterI
                ' or iEscapeI.
                If i = iEnterI Then
                    .AcceptButton = oButton
                End If
                If i = iEscapeI Then
                    .CancelButton = oButton
                End If
            Next i

            .ResumeLayout()

            Dim dWidth As Integer     'フォームの幅-クライアント領域の幅
            Dim dHeight As Integer    'フォームの高さ-クライアント領域の高さ

            ' Form size is set from the wanted client size plus the frame and caption size
            ' measured here.
            dWidth = (.Width - .ClientSize.Width)
            .Width = 16 + sz.Width + dWidth

            dHeight = (.Height - .ClientSize.Height)
            ' The client height ends 8 pixels below the last button; with three buttons (nc = 2)
            ' the last bottom is 8 + 52 + 22 = 82, so height is 16 + 52 + 22 = 90.
            .Height = 16 + 26 * nc + 22 + dHeight


            Dim oldCursor As Cursor
            ' The cursor is forced to the default while the dialog is up and restored afterwards
            ' only if it was something else, e.g. a wait cursor.
            oldCursor = Cursor.Current
            Cursor.Current = Cursors.Default

            ' Tag is cleared first so the returned value comes only from this showing of the
            ' dialog.
            .Tag = Nothing
            .ShowDialog()
            'マウスカーソルを元に戻す
            If oldCursor <> Cursors.Default Then
                Cursor.Current = oldCursor
            End If

            ' Each dialog resets pubDialogBoxPos to the centered setting after it closes.
            pubDialogBoxPos = DLG_VERTPOS.DVP_Center
            Return Val(.Tag)
        End With
    End Function

    ''' <summary>
    ''' Digits, ASCII letters, parentheses, space, "=" and "," are kept as they are; every other
    ''' character goes through StrConv with vbWide. Any exception returns the input unchanged.
    ''' </summary>
    Public Function StrWide(s As String) As String
        Dim i As Integer
        Dim sTmp1 As String
        Dim sTmp11 As String
        Try
            sTmp11 = ""
            For i = 1 To Len(s)
                sTmp1 = Mid(s, i, 1)
                ' "( )" inside the brackets lists three characters: "(", space and ")".
                If sTmp1 Like "[0-9a-zA-Z( )=,]" Then
                    sTmp11 = sTmp11 & sTmp1
                Else
                    sTmp11 = sTmp11 & StrConv(sTmp1, vbWide)
                End If
            Next
        Catch ex As Exception
            Return s
        End Try
        Return (sTmp11)
    End Function

    ''' <summary>
    ''' Same entry parsing and layout as ChooseBox, plus a checkbox under the buttons. A nonzero
    ''' nCheckValue starts it checked, and after the dialog it is set to 1 or 0 from the checkbox
    ''' state.
    ''' </summary>
    Public Function ChooseBoxCheck(sTitle As String,
                                   sCheck As String,
                                   ByRef nCheckValue As Integer,
                                   ByVal ParamArray cmdList0() As Object) As Integer

        Dim i As Integer
        Dim idx As Integer
        Dim nc As Integer
        nc = UBound(cmdList0)

        Dim tList() As String = Nothing
        Dim cmd As Object
        If nc = 0 Then
            cmd = cmdList0(0)
            nc = UBound(cmd)
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmd(i)
            Next
        Else
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmdList0(i)
            Next
        End If

        If Len(tList(nc)) = 0 Then nc = nc - 1
        If Len(frmChoose.hstr) > 0 Then
            nc = nc + 1
            ReDim Preserve tList(nc)
            If tList(nc - 1).StartsWith("キャンセル") Then
                tList(nc) = tList(nc - 1)
                tList(nc - 1) = "ヘルプ"
            Else
                tList(nc) = "ヘルプ"
            End If
        End If

        Dim sButtonTitle(nc) As String
        Dim sButtonTooltip(nc) As String

        Dim iEscapeI As Integer
        Dim iEnterI As Integer
        iEscapeI = -1
        iEnterI = -1
        For i = 0 To nc
            idx = InStr(tList(i), "|")
            If idx = 1 Then
                sButtonTitle(i) = Mid(tList(i), 2)
            ElseIf idx > 0 Then
                sButtonTitle(i) = Left(tList(i), idx - 1)
                sButtonTooltip(i) = Mid(tList(i), idx + 1)
            Else
                sButtonTitle(i) = tList(i)
            End If
            If (sButtonTitle(i).EndsWith("*")) Then
                sButtonTitle(i) = RDel1(sButtonTitle(i))
                iEnterI = i
            End If

            If sButtonTitle(i).EndsWith("#") Then
                sButtonTitle(i) = RDel1(sButtonTitle(i))
                iEscapeI = i
            ElseIf sButtonTitle(i) Like "キャンセル" Then
                iEscapeI = i
            End If
            If sButtonTitle(i).EndsWith("*") Then
                sButtonTitle(i) = RDel1(sButtonTitle(i))
                iEnterI = i
            End If
        Next i

        Dim strCheckTitle As String
        Dim strCheckTooltip As String

        ' An empty sCheck uses SHOW_NO_CONFIRM. Unlike button entries, a leading "|" here gives an
        ' empty checkbox label.
        If sCheck = "" Then sCheck = SHOW_NO_CONFIRM
        idx = InStr(sCheck, "|")
        If idx = 0 Then
            strCheckTitle = (sCheck)
            strCheckTooltip = ""
        Else
            strCheckTitle = Left(sCheck, idx - 1)
            strCheckTooltip = Mid(sCheck, idx + 1)
        End If

        CenterAlign(frmChoose, DLG_VERTPOS.DVP_Center)

        With frmChoose
            If Len(sTitle) Then
                .Text = StrWide(sTitle)
            ElseIf Len(pubDialogTitle) Then
                .Text = StrWide(pubDialogTitle)
            Else
                .Text = StrWide(My.Application.Info.Title)
            End If

            '' *** MsgBoxにならい、横幅はテキストの幅に合わせる。
            Dim sz As SizeF
            Dim g As Graphics
            g = .CreateGraphics
            Const BUTTON_WIDTH_MIN = 16

            sz = g.MeasureString(New String("W", BUTTON_WIDTH_MIN), frmChoose.Font)

            For idx = 0 To nc
                Dim sz1 As SizeF
                sz1 = g.MeasureString(sButtonTitle(idx) & "WWWW", frmChoose.Font)
                If sz1.Width > sz.Width Then
                    sz.Width = sz1.Width
                End If
            Next

            ' The checkbox text gets the same four-"W" padding and can widen the dialog beyond the
            ' buttons.
            If Len(strCheckTitle) Then
                Dim sz1 As SizeF
                sz1 = g.MeasureString(strCheckTitle & "WWWW", frmChoose.Font)
                If sz1.Width > sz.Width Then
                    sz.Width = sz1.Width
                End If
            End If
            Dim szt As SizeF

            szt = g.MeasureString(strCheckTitle, frmChoose.Font)

            g.Dispose()
            g = Nothing

            .SuspendLayout()
            ' Accept and Cancel are cleared before the old buttons are disposed, so the form never
            ' keeps a reference to a disposed button.
            .AcceptButton = Nothing
            .CancelButton = Nothing

            .ToolTip1.RemoveAll()
            Do While .Controls.Count > 0
                .Controls(0).Dispose()
            Loop
            .Controls.Clear()

            Dim oButton As Button
            Dim i0 As Integer
            For i0 = 0 To nc

                ''コマンドボタンのロード
                oButton = New Button()
                With oButton
                    .Name = "cmd" & i0
                    .Bounds = New Rectangle(8, 8 + 26 * i0, sz.Width, 22)
                    .Text = sButtonTitle(i0)
                    If Len(sButtonTooltip(i0)) Then
                        frmChoose.ToolTip1.SetToolTip(oButton, sButtonTooltip(i0))
                    End If
                    frmChoose.Controls.Add(oButton)

                    AddHandler oButton.Click, AddressOf frmChoose.Button_Click
                    AddHandler oButton.Paint, AddressOf frmChoose.Button_Paint
                    AddHandler oButton.MouseDown, AddressOf frmChoose.Button_MouseDown
                    AddHandler oButton.MouseUp, AddressOf frmChoose.Button_MouseUp
                End With
                If i0 = iEnterI Then
                    .AcceptButton = oButton
                End If
                If i0 = iEscapeI Then
                    .CancelButton = oButton
                End If
            Next i0

            Dim CheckBox1 As CheckBox

            CheckBox1 = New CheckBox()
            With CheckBox1
                .Name = "Check1"
                .AutoSize = True
                .Text = strCheckTitle
                ' Under Option Strict Off any nonzero nCheckValue converts to True.
                .Checked = nCheckValue
                ' The checkbox takes the row just below the last button, and the height formula
                ' below counts nc + 1 rows for it.
                .Location = New Point(8, 8 + 26 * (nc + 1))

                If Len(strCheckTooltip) > 0 Then
                    frmChoose.ToolTip1.SetToolTip(CheckBox1, strCheckTooltip)
                End If
                frmChoose.Controls.Add(CheckBox1)

            End With

            .ResumeLayout()

            Dim dWidth As Integer     'フォームの幅-クライアント領域の幅
            Dim dHeight As Integer    'フォームの高さ-クライアント領域の高さ

            dWidth = (.Width - .ClientSize.Width)
            .Width = 16 + sz.Width + dWidth

            dHeight = (.Height - .ClientSize.Height)
            .Height = 16 + 26 * (nc + 1) + 22 + dHeight


            Dim oldCursor As Cursor
            oldCursor = Cursor.Current
            Cursor.Current = Cursors.Default

            .Tag = Nothing
            .ShowDialog()
            'マウスカーソルを元に戻す
            If oldCursor <> Cursors.Default Then
                Cursor.Current = oldCursor
            End If

            ' The checkbox is read after ShowDialog returns, whichever button closed the dialog.
            If CheckBox1.Checked Then
                nCheckValue = 1
            Else
                nCheckValue = 0
            End If
            pubDialogBoxPos = DLG_VERTPOS.DVP_Center
            Return Val(.Tag)
        End With

    End Function

    '    文字列の単語単位での折り返し
    '    MsgBoxやInputBoxのように、自動改行されるわけではない。
    '    旧関数のおきかえ用

    Private Function WordWrap(s As String, LineLength As Integer) As String
        Dim sTmp1 As String
        Dim sTmp2 As String
        Dim sTmp3 As String
        Dim LineWidth As Single
        Dim g As Graphics
        Dim i As Integer
        Dim iLen As Integer

        ' "\n" and "<BR>" become one line break and "<BR 2>" two, so callers can embed breaks in
        ' plain strings.
        s = Replace(s, "\n", vbCrLf)
        s = Replace(s, "<BR>", vbCrLf)
        s = Replace(s, "<BR 2>", vbCrLf & vbCrLf)


        g = frmChoose.CreateGraphics()
        Try
            ' The wrap width is LineLength "W" characters in the form font, not a character count.
            LineWidth = g.MeasureString(New String("W", LineLength), frmChoose.Font).Width
            iLen = Len(s)

            sTmp2 = ""
            sTmp1 = ""

            For i = 1 To iLen
                sTmp3 = Mid$(s, i, 1)
                sTmp1 = sTmp1 & sTmp3
                ' A break is made after the character that overflowed, so a line can run one
                ' character past LineWidth.
                If g.MeasureString(sTmp1, frmChoose.Font).Width > LineWidth Then
                    If (i = iLen) Then
                        Exit For
                    End If

                    ' If the next character is one of 、。,. the break is delayed so the punctuation
                    ' stays on the current line; the test repeats for each following character
                    ' until a break is allowed.
                    If InStr("、。,.", Mid(s, i + 1, 1)) Then
                        '次の文字が記号なら送らない
                    Else
                        If Len(sTmp2) = 0 Then
                            sTmp2 = sTmp1
                        Else
                            sTmp2 = sTmp2 & vbCrLf & sTmp1
                        End If
                        sTmp1 = ""
                    End If
                End If

            Next
        Finally
            If (g IsNot Nothing) Then
                g.Dispose()
            End If
        End Try
        ' Whatever text is still pending after the loop becomes the last line.
        If Len(sTmp2) = 0 Then
            WordWrap = sTmp1
        Else
            WordWrap = sTmp2 & vbCrLf & sTmp1
        End If
    End Function

    ''' <summary>
    ''' Marks entry iSelect as the Enter default, removing one trailing "*" from every title while
    ''' keeping tooltips, then runs ChooseBox. iSelect is updated only when the result is an
    ''' ordinary entry, never cancel or help.
    ''' </summary>
    Public Function ChooseBox2(ByRef iSelect As Integer, sTitle As String, ByVal ParamArray cmdList0() As Object) As Integer
        Dim i As Integer

        Dim T As String
        Dim nc As Integer
        Dim a0 As Integer
        Dim s2 As String
        nc = UBound(cmdList0)
        Dim tList() As String = Nothing
        If nc = 0 Then
            Dim cmd As Object
            cmd = cmdList0(0)
            nc = UBound(cmd)
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmd(i)
            Next
        Else
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmdList0(i)
            Next
        End If

        If Len(tList(nc)) = 0 Then nc = nc - 1
        For i = 0 To nc
            T = tList(i)
            a0 = InStr(T, "|")
            If a0 <> 0 Then
                s2 = Mid(T, a0 + 1)
                T = Left(T, a0 - 1)
            End If
            ' Only one trailing "*" is removed, so caller defaults give way to iSelect; a "#"
            ' before the "*" is left for ChooseBox to parse.
            If (T.EndsWith("*")) Then
                T = RDel1(T)
            End If
            If i = iSelect Then
                T = T & "*"
            End If
            If a0 <> 0 Then
                tList(i) = T & "|" & s2
            Else
                tList(i) = T
            End If
        Next i
        ' ChooseBox works on its own copy of the list, so the help button it may append never
        ' appears in tList here.
        i = ChooseBox(sTitle, tList)
        ' nc steps back over trailing entries starting with キャンセル or ヘルプ; e.g. {"A","B","キャンセル"}
        ' leaves nc = 1, so clicking cancel (2) does not change iSelect.
        Do While (tList(nc).StartsWith("キャンセル")) OrElse (tList(nc).StartsWith("ヘルプ"))
            nc = nc - 1

        Loop
        If (0 <= i) And (i <= nc) Then
            iSelect = i
        End If
        Return i
    End Function

    ''' <summary>
    ''' Same preselection and iSelect rule as ChooseBox2, delegating to ChooseBoxCheck.
    ''' </summary>
    Public Function ChooseBoxCheck2(ByRef iSelect As Integer, sTitle As String, sCheck As String, ByRef nCheckValue As Integer, ByVal ParamArray cmdList0() As Object) As Integer

        Dim i As Integer

        Dim T As String
        Dim nc As Integer
        Dim a0 As Integer
        Dim s2 As String
        nc = UBound(cmdList0)
        Dim tList() As String = Nothing
        If nc = 0 Then
            Dim cmd As Object
            cmd = cmdList0(0)
            nc = UBound(cmd)
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmd(i)
            Next
        Else
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmdList0(i)
            Next
        End If

        If Len(tList(nc)) = 0 Then nc = nc - 1
        For i = 0 To nc
            T = tList(i)
            a0 = InStr(T, "|")
            If a0 <> 0 Then
                s2 = Mid(T, a0 + 1)
                T = Left(T, a0 - 1)
            End If
            If (T.EndsWith("*")) Then
                T = RDel1(T)
            End If

            If i = iSelect Then
                T = T & "*"
            End If
            If a0 <> 0 Then
                tList(i) = T & "|" & s2
            Else
                tList(i) = T
            End If
        Next i
        i = ChooseBoxCheck(sTitle, sCheck, nCheckValue, tList)
        Do While (tList(nc).StartsWith("キャンセル")) OrElse (tList(nc).StartsWith("ヘルプ"))
            nc = nc - 1
        Loop
        If (0 <= i) And (i <= nc) Then
            iSelect = i
        Else
            ' When the dialog ends outside the ordinary entries and the default checkbox text was
            ' used, nCheckValue is forced to 0. A cancelled dialog therefore never reports the
            ' default "don't show" box as checked.
            If (Len(sCheck) = 0) Then
                nCheckValue = 0
            End If
        End If
        Return i
    End Function

    ''' <summary>
    ''' Same preselection and iSelect rule as ChooseBox2, passing sPrompt to ChooseBoxEx.
    ''' </summary>
    Public Function ChooseBoxEx2(ByRef iSelect As Integer, sTitle As String, sPrompt As String, ByVal ParamArray cmdList0() As Object) As Integer
        Dim i As Integer

        Dim T As String
        Dim nc As Integer
        Dim a0 As Integer
        Dim s2 As String
        nc = UBound(cmdList0)
        Dim tList() As String = Nothing
        If nc = 0 Then
            Dim cmd As Object
            cmd = cmdList0(0)
            nc = UBound(cmd)
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmd(i)
            Next
        Else
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmdList0(i)
            Next
        End If

        If Len(tList(nc)) = 0 Then nc = nc - 1
        For i = 0 To nc
            T = tList(i)
            a0 = InStr(T, "|")
            If a0 <> 0 Then
                s2 = Mid(T, a0 + 1)
                T = Left(T, a0 - 1)
            End If
            If (T.EndsWith("*")) Then
                T = RDel1(T)
            End If
            If i = iSelect Then
                T = T & "*"
            End If
            If a0 <> 0 Then
                tList(i) = T & "|" & s2
            Else
                tList(i) = T
            End If
        Next i
        i = ChooseBoxEx(sTitle, sPrompt, tList)
        Do While (tList(nc).StartsWith("キャンセル")) OrElse (tList(nc).StartsWith("ヘルプ"))
            nc = nc - 1

        Loop
        If (0 <= i) And (i <= nc) Then
            iSelect = i
        End If
        Return i
    End Function

    ''' <summary>
    ''' Same preselection rule as ChooseBoxCheck2, passing sPrompt, sCheck and nCheckValue to
    ''' ChooseBoxExCheck.
    ''' </summary>
    Public Function ChooseBoxExCheck2(ByRef iSelect As Integer, sTitle As String, sPrompt As String, sCheck As String, ByRef nCheckValue As Integer, ByVal ParamArray cmdList0() As Object) As Integer
        Dim i As Integer

        Dim T As String
        Dim nc As Integer
        Dim a0 As Integer
        Dim s2 As String
        nc = UBound(cmdList0)
        Dim tList() As String = Nothing
        If nc = 0 Then
            Dim cmd As Object
            cmd = cmdList0(0)
            nc = UBound(cmd)
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmd(i)
            Next
        Else
            ReDim tList(nc)
            For i = 0 To nc
                tList(i) = cmdList0(i)
            Next
        End If

        If Len(tList(nc)) = 0 Then nc = nc - 1
        For i = 0 To nc
            T = tList(i)
            a0 = InStr(T, "|")
            If a0 <> 0 Then
                s2 = Mid(T, a0 + 1)
                T = Left(T, a0 - 1)
            End If
            If (T.EndsWith("*")) Then
                T = RDel1(T)
            End If

            If i = iSelect Then
                T = T & "*"
            End If
            If a0 <> 0 Then
                tList(i) = T & "|" & s2
            Else
                tList(i) = T
            End If
        Next i
        i = ChooseBoxExCheck(sTitle, sPrompt, sCheck, nCheckValue, tList)
        Do While (tList(nc).StartsWith("キャンセル")) OrElse (tList(nc).StartsWith("ヘルプ"))
            nc = nc - 1
        Loop
        If (0 <= i) And (i <= nc) Then
            iSelect = i
        Else
            ' As in ChooseBoxCheck2, when the default checkbox text was used and the dialog ended
            ' outside the ordinary entries, the checkbox result is reset to 0.
            If (Len(sCheck) = 0) Then
                nCheckValue = 0
            End If
        End If
        Return i
    End Function
End Module
