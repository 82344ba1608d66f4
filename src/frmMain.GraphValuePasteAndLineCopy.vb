' Parses clipboard text into a string grid, builds and reads comma-separated value strings (a
' leading flag, a spread mode, then values) used by graph paste, and guards pasting into
' distribution and bar graphs. It also covers the color palette right-click menus, export and
' import of the 16 user colors, axis refresh and single-key shortcuts. It copies coordinates from
' selected line objects and copies table cell ranges. Form-level fields remember dialog choices
' and "don't ask again" answers between calls, so later calls skip or preselect those dialogs.
Imports System.IO

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The bNoConf flags and nNoConf values are "don't ask again" states: once set, the matching
    ''' confirmation or choice dialog is skipped. The other integers are the last choices passed to
    ''' those dialogs. The line-copy sort reads nCopyDirection, not the dialog's return value.
    ''' </summary>
    Private bNoConfPasteBunpu As Boolean, bNoConfPasteBarGraph As Boolean, nLastTwoLineCopy As Integer, nNoConfCopyDirection As Integer, nNoConfCopyStackOrder As Integer, nCopyDirection As Integer, nCopyStackOrder As Integer, nLastTableCopy As Integer


    ''' <summary>
    ''' Fills ss with an nr-by-nc grid. nc comes from the first row only. For example, "1,2,3" then
    ''' "4,5" gives nr=2 and nc=3, and ss(1,2) stays unassigned. Extra cells in later rows are
    ''' dropped. Empty clipboard text returns nr=nc=0 and leaves ss untouched.
    ''' </summary>
    Private Sub AnalyzeClipboard(ByRef nr As Integer, ByRef nc As Integer, ByRef ss(,) As String)
        Dim i As Integer
        Dim j As Integer
        Dim s As String
        Dim ms() As String
        Dim c As String
        Dim m() As String
        Dim n As Integer

        nr = 0
        nc = 0
        ' Trailing CR/LF is trimmed first, so a final newline from a spreadsheet copy does not add
        ' an empty row.
        s = RTrimCrLf(Clipboard.GetText)
        If Len(s) = 0 Then Exit Sub
        ms = Split(s, vbCrLf)
        nr = UBound(ms) + 1
        ' The delimiter is chosen from the first row, in this order: tab, then comma, then spaces.
        ' The same delimiter is then applied to every row.
        If InStr(ms(0), vbTab) > 0 Then
            c = vbTab
        ElseIf InStr(ms(0), ",") > 0 Then
            c = ","
        Else
            ' For spaces, the row is trimmed and runs of spaces are collapsed, so "  1   2 "
            ' splits into exactly two fields.
            c = " "
            ms(0) = Trim(ms(0))
            Do While InStr(ms(0), "  ") > 0
                ms(0) = Replace(ms(0), "  ", " ")
            Loop
        End If
        m = Split(ms(0), c)
        nc = UBound(m) + 1
        ReDim ss(nr - 1, nc - 1)
        For i = 0 To nr - 1
            If c = " " Then
                ms(i) = Trim(ms(i))
                Do While InStr(ms(i), "  ") > 0
                    ms(i) = Replace(ms(i), "  ", " ")
                Loop
            End If
            m = Split(ms(i), c)
            n = UBound(m)
            For j = 0 To nc - 1
                If j <= n Then ss(i, j) = Trim(m(j))
            Next
        Next
    End Sub

    ''' <summary>
    ''' For "1,0,2,4,,6", items from index 2 are "2", "4", "" and "6". The empty one is skipped, so
    ''' the result is 12/3 = 4. A string with no comma, or with no non-empty values, returns 0.
    ''' </summary>
    Private Function MeanFromLoopStr(ByVal s As String) As Single
        'LoopStr のカンマ区切り第3項目以降の相加平均を返す
        Dim nc() As String
        Dim i As Integer
        Dim n As Integer
        Dim x As Double

        If InStr(s, ",") = 0 Then
            MeanFromLoopStr = 0
        Else
            nc = Split(s, ",")
            For i = 2 To UBound(nc)
                If Len(nc(i)) > 0 Then
                    x = x + Eval(nc(i)).Real
                    n = n + 1
                End If
            Next
            If n > 0 Then
                MeanFromLoopStr = x / n
            Else
                MeanFromLoopStr = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' The values are kept in z so the squared deviations can be summed after the mean is known. z
    ''' is sized by the item count, so it always has room.
    ''' </summary>
    Private Function StdFromLoopStr(ByVal s As String) As Single
        'LoopStr のカンマ区切り第3項目以降の標準偏差を返す
        Dim nc() As String
        Dim i As Integer
        Dim n As Integer
        Dim x As Double
        Dim y As Double
        Dim z() As Double

        If InStr(s, ",") = 0 Then
            StdFromLoopStr = 0
        Else
            nc = Split(s, ",")
            ReDim z(UBound(nc))
            For i = 2 To UBound(nc)
                If Len(nc(i)) > 0 Then
                    z(n) = Eval(nc(i)).Real
                    x = x + z(n)
                    n = n + 1
                End If
            Next
            If n = 0 Then
                StdFromLoopStr = 0
            Else
                x /= n
                For i = 0 To n - 1
                    y += (z(i) - x) * (z(i) - x)
                Next
                ' The second item picks the spread. 0 is sample SD, with n-1. 1 is population SD,
                ' with n. 2 is sample SD divided by sqrt(n). For 2,4,6 the mean is 4 and y=8,
                ' giving 2, about 1.633 and about 1.155. Any other mode leaves the result 0.
                Select Case CInt2(nc(1))
                    Case 0
                        If n > 1 Then
                            StdFromLoopStr = Math.Sqrt(y / (n - 1))
                        Else
                            StdFromLoopStr = 0
                        End If
                    Case 1
                        StdFromLoopStr = Math.Sqrt(y / n)
                    Case 2
                        If n > 1 Then
                            StdFromLoopStr = Math.Sqrt(y / (n - 1)) / Math.Sqrt(n)
                        Else
                            StdFromLoopStr = 0
                        End If
                End Select
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the string that MeanFromLoopStr and StdFromLoopStr read: "1", then iOptSD, then
    ''' column icol of the nr rows. mt holds nr+2 entries for this reason.
    ''' </summary>
    Private Function ConvLoopStr(ByRef ss(,) As String, nr As Integer, icol As Integer, iOptSD As Integer) As String
        Dim i As Integer
        Dim mt() As String
        ReDim mt(nr + 1)
        mt(0) = "1"
        mt(1) = iOptSD
        For i = 0 To nr - 1
            mt(2 + i) = Trim(ss(i, icol))
        Next
        ConvLoopStr = Join(mt, ",")
        ' Trailing empty cells are stripped. Column values "3", "5" and "" with iOptSD 0 give
        ' "1,0,3,5," and end as "1,0,3,5". If every cell is empty, only "1,0" is left.
        Do While ConvLoopStr Like "*,"
            ConvLoopStr = Strings.Left(ConvLoopStr, Len(ConvLoopStr) - 1)
        Loop
    End Function


    ''' <summary>
    ''' A graph counts as linked when it is a group (empty FundType) with any child holding a
    ''' LimZ1Str, or when it is a single object with its own LimZ1Str. Linked graphs are refused,
    ''' and only unlinked ones reach ConvertBunpuGraphValue.
    ''' </summary>
    Private Sub PasteBunpuGraphValue(ByVal gTarget As MfMake, ByVal t As String)
        'テーブルとリンクした分布グラフを編集
        Dim bLink As Boolean
        Dim m As MfMake
        If gTarget.FundType = "" Then
            For Each m In gTarget.Children
                If Len(m.LimZ1Str) > 0 Then
                    bLink = True
                    Exit For
                End If
            Next
        Else
            bLink = Len(gTarget.LimZ1Str) > 0
        End If
        If bLink Then
            GMsgBox("テーブルとリンクされた分布グラフに値を貼り付けることはできません。<BR>リンク元テーブルを編集してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        ' bNoConfPasteBunpu holds the dialog's Checked state. Once it is true, the notice is not shown again
        ' while this form lives.
        If bNoConfPasteBunpu = False Then
            ' SetFeedback is called before GMsgBox so the dialog's Checked state can be read back
            ' afterwards.
            frmMsgBox.SetFeedback()
            GMsgBox("クリップボードの値を貼り付けて分布グラフを更新します。", MsgBoxStyle.Information, "", Nothing, 0)
            bNoConfPasteBunpu = frmMsgBox.Checked
        End If
        Call ConvertBunpuGraphValue(gTarget, t)
    End Sub

    ''' <summary>
    ''' Uses the same link test as PasteBunpuGraphValue. After the optional notice, the clipboard
    ''' text t goes to ConvertBarGraphValue.
    ''' </summary>
    Private Sub PasteBarGraphValue(ByVal gTarget As MfMake, ByVal t As String)
        'テーブルとリンクした棒グラフを編集
        Dim bLink As Boolean
        Dim m As MfMake
        If gTarget.FundType = "" Then
            For Each m In gTarget.Children
                If Len(m.LimZ1Str) > 0 Then
                    bLink = True
                    Exit For
                End If
            Next
        Else
            bLink = Len(gTarget.LimZ1Str) > 0
        End If
        If bLink Then
            GMsgBox("テーブルとリンクされた棒グラフに値を貼り付けることはできません。<BR>リンク元テーブルを編集してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        ' Same rule as bNoConfPasteBunpu, kept separately for bar graphs.
        If bNoConfPasteBarGraph = False Then
            frmMsgBox.SetFeedback()
            ' The notice wording depends on the first child's LoopStr. A leading "1", the flag
            ' that ConvLoopStr writes, gets the values-only message. Anything else gets the
            ' values-and-error message.
            If Strings.Left(gTarget.Children(1).LoopStr, 1) = "1" Then
                GMsgBox("クリップボードの値を貼り付けて棒グラフを更新します。", MsgBoxStyle.Information, "", Nothing, 0)
            Else
                GMsgBox("クリップボードからグラフの値と誤差を貼り付けて棒グラフを更新します。", MsgBoxStyle.Information, "", Nothing, 0)
            End If
            bNoConfPasteBarGraph = frmMsgBox.Checked
        End If
        Call ConvertBarGraphValue(gTarget, t)
    End Sub


    Private Sub Button1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.Clear(Color.Yellow)
    End Sub

    ''' <summary>
    ''' Right-clicking a user color button opens the color menu at the button's center, half its
    ''' width and height. Paste is enabled. Taking the color from the active object is enabled only
    ''' when MfActive exists.
    ''' </summary>
    Private Sub btnColorUser_MouseDown(sender As Object, e As MouseEventArgs) Handles btnColorUser_0.MouseDown, btnColorUser_1.MouseDown, btnColorUser_2.MouseDown, btnColorUser_3.MouseDown, btnColorUser_4.MouseDown, btnColorUser_5.MouseDown, btnColorUser_6.MouseDown, btnColorUser_7.MouseDown, btnColorUser_8.MouseDown, btnColorUser_9.MouseDown, btnColorUser_10.MouseDown, btnColorUser_11.MouseDown, btnColorUser_12.MouseDown, btnColorUser_13.MouseDown, btnColorUser_14.MouseDown, btnColorUser_15.MouseDown
        If e.Button = MouseButtons.Right Then
            SelectedButton = sender
            MenuRGBPaste.Enabled = True
            MenuRGBFromAO.Enabled = MfActive IsNot Nothing
            PopupMenuColor.Show(SelectedButton, CInt2(SelectedButton.Width / 2), CInt2(SelectedButton.Height / 2))
        End If
    End Sub

    ''' <summary>
    ''' Right-clicking one of the fixed palette buttons opens the same menu, but both paste and
    ''' take-from-object are disabled. The clicked button is kept in SelectedButton.
    ''' </summary>
    Private Sub btnColor_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles btnColor_8.MouseDown, btnColor_6.MouseDown, btnColor_7.MouseDown, btnColor_9.MouseDown, btnColor_10.MouseDown, btnColor_11.MouseDown, btnColor_12.MouseDown, btnColor_13.MouseDown, btnColor_14.MouseDown, btnColor_15.MouseDown, btnColor_16.MouseDown, btnColor_17.MouseDown, btnColor_18.MouseDown, btnColor_19.MouseDown,
        btnColor_32.MouseDown, btnColor_31.MouseDown, btnColor_30.MouseDown, btnColor_29.MouseDown, btnColor_28.MouseDown, btnColor_27.MouseDown, btnColor_26.MouseDown, btnColor_25.MouseDown, btnColor_24.MouseDown, btnColor_23.MouseDown, btnColor_22.MouseDown, btnColor_21.MouseDown, btnColor_20.MouseDown, btnColor_47.MouseDown, btnColor_46.MouseDown, btnColor_45.MouseDown, btnColor_44.MouseDown, btnColor_43.MouseDown, btnColor_42.MouseDown, btnColor_41.MouseDown, btnColor_40.MouseDown, btnColor_39.MouseDown, btnColor_38.MouseDown, btnColor_37.MouseDown, btnColor_36.MouseDown, btnColor_35.MouseDown, btnColor_34.MouseDown, btnColor_33.MouseDown, btnColor_0.MouseDown, btnColor_1.MouseDown, btnColor_2.MouseDown, btnColor_3.MouseDown, btnColor_4.MouseDown, btnColor_5.MouseDown, btnColor_48.MouseDown, btnColor_49.MouseDown, btnColor_50.MouseDown, btnColor_51.MouseDown, btnColor_52.MouseDown, btnColor_53.MouseDown, btnColor_54.MouseDown, btnColor_55.MouseDown
        If e.Button = MouseButtons.Right Then
            SelectedButton = sender
            MenuRGBPaste.Enabled = False
            MenuRGBFromAO.Enabled = False
            PopupMenuColor.Show(SelectedButton, CInt2(SelectedButton.Width / 2), CInt2(SelectedButton.Height / 2))
        End If
    End Sub


    ''' <summary>
    ''' Writes 16 lines, one per user color button in index order. Each line is the button color's
    ''' OLE integer, written with Shift-JIS encoding.
    ''' </summary>
    Public Sub DoColorExport()
        'ユーザー定義色のエクスポート
        Dim dl As SaveFileDialog
        Dim sFileName As String
        Dim m As StreamWriter
        Dim i, n As Integer

        dl = SaveFileDialog1
        dl.AddExtension = True
        dl.CheckFileExists = False
        dl.CheckPathExists = True
        dl.OverwritePrompt = True
        dl.DefaultExt = "txt"
        dl.Filter = "テキスト(*.txt)|*.txt"
        dl.InitialDirectory = pubWorkDir
        dl.Title = "ユーザー定義色のエクスポート"
        dl.FileName = "MfCustColors.txt"
        If dl.ShowDialog = DialogResult.OK Then
            sFileName = dl.FileName
            dl = Nothing
            Try
                ' Any failure while creating or writing the file is reported together with the
                ' exception message.
                m = New StreamWriter(sFileName, False, EncodingShiftJIS())
                For i = 0 To 15
                    n = ColorTranslator.ToOle(btnColorUser(i).BackColor)
                    m.WriteLine("{0}", n)
                Next
                m.Close()
                m.Dispose()
            Catch ex As Exception
                GMsgBox("ユーザー定義色のエクスポートに失敗しました。<BR>" & ex.Message, MsgBoxStyle.OkOnly, "", Nothing, 0)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Import asks for confirmation first, because the 16 current user colors are replaced.
    ''' </summary>
    Public Sub DoColorImport()
        'ユーザー定義色のインポート
        Dim dl As OpenFileDialog
        Dim sFileName As String
        Dim m As StreamReader
        Dim i As Integer
        Dim n() As Integer
        Dim t As String

        If GMsgBox("ユーザー定義色をインポートすると、現在のユーザー定義色は失われます。<BR>現在のユーザー定義色を残す必要があるときは、ユーザー定義色のエクスポートを先に行ってください。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then Exit Sub

        dl = OpenFileDialog1
        dl.AddExtension = True
        dl.CheckFileExists = True
        dl.CheckPathExists = True
        dl.DefaultExt = "txt"
        dl.Filter = "テキスト(*.txt)|*.txt"
        dl.InitialDirectory = pubWorkDir
        dl.Title = "ユーザー定義色のインポート"
        dl.FileName = "MfCustColors.txt"
        If dl.ShowDialog = DialogResult.OK Then
            sFileName = dl.FileName
            dl = Nothing
            Try
                m = New StreamReader(sFileName, EncodingShiftJIS())
                ' All 16 values are decoded into n before any button changes, so a short or
                ' rejected file leaves the colors as they were.
                ReDim n(15)
                For i = 0 To 15
                    If m.EndOfStream Then
                        ' Running out of lines early sets i to -1, which marks the file as invalid
                        ' below.
                        i = -1
                        Exit For
                    End If
                    t = m.ReadLine
                    n(i) = DecodeRGB(t)
                Next
                ' After a full read, i is 16. A 17th line that is not empty rejects the file. Only
                ' that one line is checked.
                If i > 0 AndAlso Not m.EndOfStream Then
                    If Len(m.ReadLine) > 0 Then
                        i = -1
                    End If
                End If
                m.Close()
                m.Dispose()

                If i < 0 Then
                    GMsgBox("ユーザー定義色のファイルはWindowsのカラー値（黒は0、赤は255、白は16777215）を記入した16行のテキストデータでなければなりません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If

                ' Each button's tooltip is refreshed to match its new color.
                For i = 0 To 15
                    btnColorUser(i).BackColor = ColorTranslator.FromOle(n(i))
                    ToolTipColor.SetToolTip(btnColorUser(i), ColorTipText(btnColorUser(i).BackColor))
                Next
            Catch ex As Exception
                If m IsNot Nothing Then m.Dispose()
            End Try
        End If
    End Sub


    Private Sub MenuGridAlign_Paint(sender As Object, e As PaintEventArgs) Handles MenuGridAlign.Paint

    End Sub

    Private Sub MenuUpdateAxis_Click(sender As System.Object, e As System.EventArgs) Handles MenuUpdateAxis.Click
        '座標軸更新
        Dim gs As MfPageObj
        Dim g As MfMake
        Try
            If GMsgBox("座標軸を配置した後、オブジェクトの拡大や縮小を行ったとき、目盛り線の長さや目盛り文字列の位置が元の設定とずれることがあります。<BR>このコマンドを実行すると、キャンバス上のすべての座標軸を元の設定に合わせて更新します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub

            ' Collects every top-level axis group on the page first, so SetUndo runs once before
            ' any axis changes. With no axes, the page is left unmarked and not redrawn.
            gs = New MfPageObj
            For Each g In MfCollection(MfPage)
                If g.FigType = FigTypeConstants.FIG_GROUP AndAlso g.FundType = "axis" Then
                    gs.Add(g, Nothing, Nothing, Nothing)
                End If
            Next
            If gs.Count > 0 Then
                SetUndo(Nothing)
                For Each g In gs
                    Call UpdateGraphAxis(g, False)
                Next
                bEditFlag = True
                Redraw(False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMain_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' With On Error Resume Next, a failing shortcut action does not stop the key handling.
        On Error Resume Next
        Select Case e.KeyChar
            Case Chr(42) 'KEY_GuideAxis
                DoGuideAxis()
            Case Chr(58) 'KEY_GuideIntercept
                DoGuideToIntersect()
            Case Chr(92) 'KEY_Alternate1
                SelectAlternate(0)
            Case Chr(124) 'KEY_Alternate2
                SelectAlternate(1)
            Case Chr(91) 'KEY_FrontMost
                DoMenuFrontMost()
            Case Chr(93) 'KEY_BackMost
                DoMenuBackMost()
            Case Chr(123) 'KEY_Front
                DoMenuFront()
            Case Chr(125) 'KEY_Back
                DoMenuBack()
            Case Chr(94) 'KEY_ToggleGuide
                pubGuideShow = Not pubGuideShow
                Redraw(False)
            Case Chr(46) 'KEY_ToggleGrid
                ' The grid display cycles through 0, 1 and 2.
                nGridShow = (nGridShow + 1) Mod 3
                CheckGrid()
                Redraw(False)
            Case Chr(44) 'KEY_GuideToPointer
                Call GuideToPointer()
            Case Chr(64) 'KEY_SlidB(10)
                Call MoveGuideOnActiveObject(10)
            Case Chr(96) 'KEY_SlidB(16)
                Call MoveGuideOnActiveObject(16)
        End Select
    End Sub

    ''' <summary>
    ''' Builds one working copy per child line. Each copy is a copy of the selected group that holds
    ''' only that child. As a result, nc counts child lines rather than groups. bWithXData is set
    ''' when any group has more than one child.
    ''' </summary>
    Private Sub CopyLineObjects()
        '直線オブジェクトを選択している場合、それらの値-座標をコピー
        Dim nc As Integer
        Dim bWithXData As Boolean
        Dim g As MfMake
        Dim g1 As MfMake
        Dim g2 As MfMake
        Dim icase As Integer
        Dim gs As New MfPageObj
        Dim i As Integer

        For Each g In MfCollection(MfPage)
            If g.Selected AndAlso g.NoParent AndAlso g.IsGroupLine Then
                If g.ChildrenCount > 1 Then bWithXData = True
                For Each gg As MfMake In g.Children
                    Dim m1 As New MfMake
                    gg.CopyObject(m1, False, False)
                    Dim m2 As New MfMake
                    g.CopyObject(m2, False, False)
                    m1.MfParent = m2
                    m2.Children.Add(m1, Nothing, Nothing, Nothing)
                    gs.Add(m2, Nothing, Nothing, Nothing)
                    nc += 1
                Next
                ' The last copy made from the active object is flagged Operated, so it can be told
                ' apart when ordering.
                If g Is MfActive Then gs.Last.Operated = True
            End If
        Next
        ' Fewer than two lines leaves nothing to combine.
        If nc <= 1 Then Exit Sub

        Dim m As String = "直線オブジェクトからデータをコピーするには、直線オブジェクトが座標軸上に配置されていなければなりません。"
        ' Every line copy must sit on an axis, checked with FindAxis, before any coordinate is
        ' copied.
        If nc = 2 Then
            For i = 1 To nc
                If FindAxis(gs(i)) Is Nothing Then
                    frmMsgBox.SetHtmlHelp("copyxy")
                    GMsgBox("2つの" & m, MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            Next i

            icase = ChooseBox2(nLastTwoLineCopy, "", New Object() {
                "(&A) Y1, Y2|2つのオブジェクトのY座標をXYデータとしてコピー",
                "(&B) X1, X2|2つのオブジェクトのX座標をXYデータとしてコピー",
                "(&C) X1, Y2|1つ目のオブジェクトのX座標と2つ目のオブジェクトのY座標をXYデータとしてコピー",
                "(&D) X2, Y2-Y1|2つのオブジェクトのY座標の差をコピー(X座標あり)",
                "(&E) Y2-Y1|2つのオブジェクトのY座標の差をコピー(X座標なし)",
                "(&F) (Y1+Y2)/2, Y2-Y1|2つのオブジェクトのY座標の平均値と差をXYデータとしてコピー",
                "(&G) X2, Y1+Y2|2つのオブジェクトのY座標の和をコピー(X座標あり)",
                "(&H) Y1+Y2|2つのオブジェクトのY座標の和をコピー(X座標なし)",
                "(&I) X2, f(Y1,Y2)...|2つのオブジェクトのY座標を演算してコピー(X座標あり)",
                "(&J) f(Y1,Y2)...|2つのオブジェクトのY座標を演算してコピー(X座標なし)",
                "(&K) [X1 X2], [Y1 Y2]|X座標はX座標、Y座標はY座標でまとめてコピー",
                "(&L) X1, Y1, X2, Y2|XY座標を単純に並べてコピー",
                "キャンセル#"})

            ' Only choices 0 to 11 proceed. Cancel and negative results return.
            If icase < 0 OrElse icase > 11 Then Exit Sub
            ' The copy taken from the active object becomes g2. If none is active, collection
            ' order is kept.
            If gs(1).Operated Then
                g1 = gs(2)
                g2 = gs(1)
            Else
                g1 = gs(1)
                g2 = gs(2)
            End If
            ' Choices 0 to 9 pair vertices one by one, so both first children must have the same
            ' DataCount. Choices 10 and 11 only append, so they skip this check.
            If icase <= 9 Then
                If g1.Children(1).DataCount <> g2.Children(1).DataCount Then
                    GMsgBox("2つのオブジェクトの頂点数が一致しません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            End If

            ' Each copy routine returning 1 ends the method. Any other value falls through to the
            ' error message below.
            Select Case icase
                Case 0 'Y1, Y2
                    If CopyXYData(g1, g2, False, False) = 1 Then Exit Sub
                Case 1 'X1, X2
                    If CopyXYData(g1, g2, True, False) = 1 Then Exit Sub
                Case 2 'X1, Y2
                    If CopyX1Y2(g1, g2) = 1 Then Exit Sub
                Case 3 'X2, Y2-Y1
                    If CopyOpnY2(g1, g2, True, "Y2-Y1") = 1 Then Exit Sub
                Case 4 'Y2-Y1
                    If CopyOpnY2(g1, g2, False, "Y2-Y1") = 1 Then Exit Sub
                Case 5 '(Y1+Y2)/2, Y2-Y1
                    If CopyXYData(g1, g2, False, True) = 1 Then Exit Sub
                Case 6 'X2, Y1+Y2
                    If CopyOpnY2(g1, g2, True, "Y1+Y2") = 1 Then Exit Sub
                Case 7 'Y1+Y2
                    If CopyOpnY2(g1, g2, False, "Y1+Y2") = 1 Then Exit Sub
                Case 8 'X2, f(Y1,Y2)
                    If CopyOpnY2(g1, g2, True, "") = 1 Then Exit Sub
                Case 9 'f(Y1,Y2)
                    If CopyOpnY2(g1, g2, False, "") = 1 Then Exit Sub
                Case 10 '[X1 X2], [Y1 Y2]
                    If CopyAppend(g1, g2, False) = 1 Then Exit Sub
                Case 11 'X1, Y1, X2, Y2
                    If CopyAppend(g1, g2, True) = 1 Then Exit Sub
            End Select
            GMsgBox("演算エラーが発生しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)

        ElseIf nc >= 3 Then
            For i = 1 To nc
                If FindAxis(gs(i)) Is Nothing Then
                    frmMsgBox.SetHtmlHelp("copyxy")
                    GMsgBox("複数の" & m, MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
            Next i

            ' The branch for three or more lines fills gs2 in the chosen order and then hands it
            ' to CopyAppend2.
            Dim gs2 As New MfPageObj
            Dim np As Integer
            Dim nx, ny As Integer

            ' np 0 means ordering by position and asks for the direction. np 2 means all objects
            ' are at one position, as the message states. Any other value goes straight to the
            ' sort with the stored nCopyDirection.
            np = CheckPositions(gs)
            Select Case np
                Case 0
                    ' When nNoConfCopyDirection is nonzero the dialog is skipped and the stored nCopyDirection is reused.
                    If nNoConfCopyDirection = 0 Then
                        icase = ChooseBoxExCheck2(nCopyDirection, "", nc & "個のオブジェクトのXY座標をコピーします。", "", nNoConfCopyDirection, New Object() {
                            "縦方向にコピー(&V)|上から下に処理した後、右の列に移る",
                            "横方向にコピー(&H)|左から右に処理した後、下の行に移る",
                            "キャンセル#"})
                        If icase <> 0 AndAlso icase <> 1 Then Exit Sub
                    End If
                Case 2
                    ' When all lines share one position and any group had several children, gs is
                    ' copied in collection order without asking.
                    If bWithXData Then
                        Call CopyAppend2(gs)
                        Exit Sub
                    End If
                    If nNoConfCopyStackOrder = 0 Then
                        icase = ChooseBoxExCheck2(nCopyStackOrder, "", nc & "個のオブジェクトのXY座標をコピーします。\nすべてのオブジェクトの位置が同じです。", "", nNoConfCopyStackOrder, New Object() {
                            "背面から前面に向かって処理(&B)",
                            "前面から背面に向かって処理(&F)",
                            "キャンセル#"})
                        If icase <> 0 AndAlso icase <> 1 Then Exit Sub
                    End If
                    ' nCopyStackOrder 0 keeps collection order, back to front. Otherwise the list is reversed.
                    If nCopyStackOrder = 0 Then
                        Call CopyAppend2(gs)
                        Exit Sub
                    End If
                    For i = gs.Count To 1 Step -1
                        gs2.Add(gs(i), Nothing, Nothing, Nothing)
                    Next i
                    Call CopyAppend2(gs2)
                    Exit Sub
            End Select

            ' Operated is cleared because it was set for the active object. Here it marks objects
            ' already placed by the sort.
            For Each g In gs
                g.Operated = False
            Next
            ' Selection sort. Each pass picks the unplaced object with the smallest MinX, ties
            ' broken by MinY (column-wise, nCopyDirection 0), or the reverse for nCopyDirection 1. Coordinates are
            ' compared after multiplying by 10 and converting with CInt2, so values converting to
            ' the same integer count as a tie. The loop ends when every object is placed.
            Do
                ' Both keys start at a large value, so the first unplaced object always wins the
                ' first comparison.
                nx = 1000000000
                ny = 1000000000
                g1 = Nothing
                If nCopyDirection = 0 Then
                    For Each g In gs
                        If Not g.Operated Then
                            If CInt2(10 * g.MinX) < nx Then
                                nx = CInt2(10 * g.MinX)
                                ny = CInt2(10 * g.MinY)
                                g1 = g
                            ElseIf CInt2(10 * g.MinX) = nx AndAlso CInt2(10 * g.MinY) < ny Then
                                ny = CInt2(10 * g.MinY)
                                g1 = g
                            End If
                        End If
                    Next
                Else
                    For Each g In gs
                        If Not g.Operated Then
                            If CInt2(10 * g.MinY) < ny Then
                                ny = CInt2(10 * g.MinY)
                                nx = CInt2(10 * g.MinX)
                                g1 = g
                            ElseIf CInt2(10 * g.MinY) = ny AndAlso CInt2(10 * g.MinX) < nx Then
                                nx = CInt2(10 * g.MinX)
                                g1 = g
                            End If
                        End If
                    Next
                End If
                ' g1 stays Nothing only when every object is already placed.
                If g1 Is Nothing Then Exit Do
                g1.Operated = True
                gs2.Add(g1, Nothing, Nothing, Nothing)
            Loop
            Call CopyAppend2(gs2)
        End If
    End Sub

    ''' <summary>
    ''' Only table objects are handled. The table is loaded into a temporary XSheet, and the given
    ''' corners are normalized. For example, C1=3, R1=5, C2=1, R2=2 becomes columns 1 to 3 and rows
    ''' 2 to 5. A range outside the table exits without copying.
    ''' </summary>
    Private Sub CellCopy(m As MfMake, nIndexC1 As Integer, nIndexR1 As Integer, nIndexC2 As Integer, nIndexR2 As Integer)
        Dim xs As XSheet
        Dim nRow As Integer, nCol As Integer

        If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso m.FundType = "table" Then
            xs = New XSheet
            xs.Clear(1, 1, False)
            Call GetTableData(m, nRow, nCol, xs)
            If nIndexC1 > nIndexC2 Then Call LSwap(nIndexC1, nIndexC2)
            If nIndexR1 > nIndexR2 Then Call LSwap(nIndexR1, nIndexR2)
            If nIndexC1 < 0 OrElse nIndexC2 >= nCol OrElse nIndexR1 < 0 OrElse nIndexR2 >= nRow Then Exit Sub

            xs.SetRange(nIndexR1, nIndexR2, nIndexC1, nIndexC2)

            Dim sMenu() As String = {"コピー(&C)", "値をコピー(&V)", "行/列を入れ替えて値をコピー(&T)", "キャンセル#"}
            ' nLastTableCopy remembers the last choice, and that entry is marked with "*". An unset or
            ' cancelled value marks plain copy instead.
            If 0 <= nLastTableCopy AndAlso nLastTableCopy <= 2 Then
                sMenu(nLastTableCopy) &= "*"
            Else
                sMenu(0) &= "*"
            End If
            frmChoose.SetHtmlHelp("tablecopy")
            nLastTableCopy = ChooseBox("", sMenu)
            Select Case nLastTableCopy
                Case 0
                    xs.Copy(False)
                Case 1
                    xs.CopyAsValue()
                Case 2
                    xs.CopyExcgValue()
                Case Else
                    ' A cancelled menu, or any other result, clears the sheet without copying.
                    ' nLastTableCopy then holds that result, so the next menu marks plain copy.
                    xs.Clear(1, 1, False)
                    Exit Sub
            End Select
            xs.Clear(1, 1, False)
            ' pubCopySource is recorded only for plain copy and value copy, not the transposed
            ' copy. It holds page, key and the normalized corners, joined by "|".
            If nLastTableCopy = 0 OrElse nLastTableCopy = 1 Then pubCopySource = MfPage & "|" & m.Key & "|" & nIndexC1 & "|" & nIndexR1 & "|" & nIndexC2 & "|" & nIndexR2
        End If
    End Sub


End Class
