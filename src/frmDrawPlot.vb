''' <summary>
''' Edits a list of drawing commands in a grid (XSheet1). Column 0 holds a command keyword and the
''' next columns hold its arguments. The Command property converts the grid to and from one text
''' form, with rows joined by "&lt;BR&gt;" and arguments by "|". Menu handlers insert single
''' commands at the current row through CommandHelp and AddText, while the wizard routines replace
''' the whole list and reset the axis limit boxes to match. cmdStyle_Click reads line and marker
''' styles from the grid into MfMake objects, lets the user edit them in frmSeries, then rewrites
''' the grid. GetGuideXY and AxisY load the limit boxes into mCalcPos before asking frmMain for a
''' coordinate to put in the current cell.
''' </summary>
Public Class frmDrawPlot
    Public Centered As Boolean
    Public ExchangeXY As Boolean
    ''' <summary>
    ''' Coordinate helper created in the constructor. GetGuideXY and AxisY load it with the four
    ''' limit texts before each frmMain.GetCoordinate call.
    ''' </summary>
    Friend mCalcPos As MfMake

    ''' <summary>
    ''' Win32 ShowScrollBar. The Activated handler calls it with wBar 3 (SB_BOTH) to hide and then
    ''' show both of the grid's scroll bars.
    ''' </summary>
    Public Declare Function ShowScrollBar Lib "user32" (ByVal hwnd As Integer, ByVal wBar As Integer, ByVal bShow As Integer) As Integer

    ''' <summary>
    ''' Writes one command line t into the current grid row. The text before the first space goes to
    ''' column 0 and the rest is split on commas into argument columns, so "FILLCOLOR 255, 0, 0"
    ''' gives "FILLCOLOR", "255", "0", "0". Nothing happens when no row is current (RowIndex below
    ''' 0).
    ''' </summary>
    Private Sub AddText(ByVal t As String)
        Dim r As Integer, r0 As Integer, c As Integer, ss() As String
        With XSheet1
            Dim nColCount As Integer = .ColCount, nRowCount As Integer = .RowCount
            r = .RowIndex
            If r >= 0 Then
                ' When the current row already holds a command, the new line is inserted rather
                ' than overwriting it: rows from r downward shift one place and row r is then
                ' reused.
                If Len(Trim(XSheet1(r, 0))) > 0 Then
                    ' The last row must be empty to take the shifted content, so the grid grows by
                    ' one row when that row is occupied.
                    If Len(Trim(XSheet1(nRowCount - 1, 0))) > 0 Then
                        nRowCount += 1
                        .Resize_Renamed(nRowCount, nColCount, False)
                    End If
                    ' Copying from the bottom up moves each row before the row above is copied
                    ' onto it. Row r keeps its old content until it is overwritten below.
                    For r0 = nRowCount - 1 To r + 1 Step -1
                        For c = 0 To nColCount - 1
                            XSheet1(r0, c) = XSheet1(r0 - 1, c)
                        Next
                    Next
                End If
                ' InStr is 1-based, so c-1 characters form the keyword and Mid from c+1 starts
                ' right after the space.
                c = InStr(t, " ")
                If c > 0 Then
                    XSheet1(r, 0) = Trim(Strings.Left(t, c - 1))
                    ss = Split(Mid(t, c + 1), ",")
                    For c = 0 To UBound(ss)
                        ' Arguments past the last existing column are dropped. Unlike the Command
                        ' setter, AddText never adds columns.
                        If 1 + c >= nColCount Then Exit For
                        XSheet1(r, 1 + c) = Trim(ss(c))
                    Next
                    ' After a full loop c is one past the last argument index, and adding 1 gives
                    ' the first unwritten column. Three arguments fill columns 1 to 3, leave c at
                    ' 3, then 4. After an early Exit For, c becomes nColCount and no column is
                    ' cleared.
                    c += 1
                Else
                    ' With no space the whole text is the keyword, and clearing starts at column
                    ' 1.
                    XSheet1(r, 0) = Trim(t)
                    c = 1
                End If
                ' Clears leftover arguments that the row held before, so no stale values follow
                ' the new command.
                For c = c To nColCount - 1 : XSheet1(r, c) = "" : Next
                .UpdateSheet()
                .Focus()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Help sentence appended to style-command prompts, saying that -1 takes the value applied to
    ''' the group. cmdStyle_Click matches this by reading the property from its source object when
    ''' the first argument is negative.
    ''' </summary>
    Private Function DefaultValue() As String
        DefaultValue = "<BR 2>-1を指定するとグループに適用された値を使います。"
    End Function

    Public Property Command() As String
        Set(ByVal Value As String)
            ' The setter starts from a cleared grid, so assigning replaces the list instead of
            ' merging into it.
            SheetClear()
            Dim nRowCount As Integer = XSheet1.RowCount, nColCount As Integer = XSheet1.ColCount
            Dim s() As String = Split(Value, "<BR>")
            With XSheet1
                For r As Integer = 0 To UBound(s)
                    ' Rows and columns grow in steps of ten as the text needs them. A trailing
                    ' "<BR>" yields an empty last element, which just leaves that row blank.
                    If r >= nRowCount Then nRowCount += 10 : .RowCount = nRowCount
                    Value = s(r)
                    Dim c As Integer = InStr(Value, " ")
                    If c = 0 Then
                        XSheet1(r, 0) = Trim(Value)
                    Else
                        XSheet1(r, 0) = Trim(Strings.Left(Value, c - 1))
                        ' Arguments in the text are split on "|" only, so a comma inside an
                        ' argument stays in one cell.
                        Dim t() As String = Split(Mid(Value, 1 + c), "|")
                        For c = 0 To UBound(t)
                            If 1 + c >= nColCount Then nColCount += 10 : .ColCount = nColCount
                            XSheet1(r, 1 + c) = DbqDecode(t(c))
                        Next
                    End If
                Next
                .UpdateSheet()
            End With
        End Set
        Get
            Dim r As Integer, c As Integer, cmd As String = ""
            With XSheet1
                Dim nRowCount As Integer = .RowCount, nColCount As Integer = .ColCount, r0 As Integer = -1
                Dim v As String
                ' Finds the last row with a keyword so trailing blank rows are not emitted. If
                ' column 0 is blank throughout, r0 stays -1 and the result is the empty string.
                For r = nRowCount - 1 To 0 Step -1
                    v = Trim(XSheet1(r, 0))
                    If Len(v) > 0 Then r0 = r : Exit For
                Next
                If r0 < 0 Then
                    Return ""
                End If
                For r = 0 To r0
                    v = Trim(XSheet1(r, 0))
                    ' A blank row inside the list is kept as an empty "<BR>" line, so row
                    ' positions survive a round trip through the setter.
                    If Len(v) = 0 Then
                        cmd &= "<BR>"
                    Else
                        cmd &= v
                        For c = 1 To nColCount - 1
                            v = XSheet1(r, c)
                            ' Arguments are read left to right only up to the first blank cell;
                            ' cells after it in that row are not included.
                            If Len(Trim(v)) = 0 Then Exit For
                            v = DbqEncode(v)
                            ' The first argument follows the keyword after a space and the rest
                            ' are joined with "|", matching how the setter splits them.
                            If c = 1 Then
                                cmd &= " " & v
                            Else
                                cmd &= "|" & v
                            End If
                        Next
                        cmd &= "<BR>"
                    End If
                Next
            End With
            Command = cmd
        End Get
    End Property

    ''' <summary>
    ''' Empties the grid at its current size and relabels the headers: column 0 as the command
    ''' column and each later column as a numbered argument.
    ''' </summary>
    Public Sub SheetClear()
        With XSheet1
            .Clear(.RowCount, .ColCount, False)
            .ColStrs(0) = "コマンド"
            For c As Integer = 1 To XSheet1.ColCount
                .ColStrs(c) = "引数" & c
            Next
            .ShrinkableRow = True
        End With
    End Sub

    ''' <summary>
    ''' Any non-empty row adds at least its keyword plus "&lt;BR&gt;", five or more characters, so
    ''' this branch is taken only when the grid holds no command.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If Len(Command) < 5 Then
            ' The user is told at least one command is needed, and a default LTRB_BOX spanning the
            ' four limit boxes is put in the grid. DialogResult stays unset, so the dialog remains
            ' open with that suggestion.
            GMsgBox("コマンドプロットを作成するには1つ以上のコマンドの入力が必要です。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Command = "LTRB_BOX " & txtLimX1.Text & "|" & txtLimY1.Text & "|" & txtLimX2.Text & "|" & txtLimY2.Text
        Else
            ' On success each limit box stores its current text in its list (AddList) before the
            ' dialog closes with OK.
            txtLimX1.AddList()
            txtLimY1.AddList()
            txtLimX2.AddList()
            txtLimY2.AddList()
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Prompts for an RGB triple with frmInput's colour button shown, then inserts "FILLCOLOR
    ''' r,g,b". The button is hidden again once the prompt returns.
    ''' </summary>
    Private Sub MenuFillColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFillColor.Click
        frmInput.ColButton1.Visible = True
        Dim s1 As String = "以後の描画で使用する塗りつぶしの色を設定します。<BR 2>FILLCOLOR r,g,b<BR>r: 赤の輝度(0～255)<BR>g: 緑の輝度(0～255)<BR>b: 青の輝度(0～255)" & _
                DefaultValue()
        Dim s2 As String = "FILLCOLOR"
        Dim s3 As String = "0,0,0"
        Dim s As String = GInputBox(Nothing, s1, s2, s3, "", "", False)
        frmInput.ColButton1.Visible = False
        ' An empty result, from cancelling or a blank entry, inserts nothing.
        If Len(s) Then AddText("FILLCOLOR " & s)
    End Sub

    ''' <summary>
    ''' On OK, CommandHelp inserts "FILLSTYLE 0" for the user to edit. Per this help, 0 is solid and
    ''' 1 transparent, which are the two codes the pie and stack wizards emit.
    ''' </summary>
    Private Sub MenuFillStyle_Click(sender As Object, e As EventArgs) Handles MenuFillStyle.Click
        CommandHelp("以後の描画で使用する塗りつぶしの種類を設定します。<BR 2>FILLSTYLE style<BR>" & _
                         "0: 塗りつぶし<BR>" & _
                         "1: 透明<BR>" & _
                         "2: 横線<BR>" & _
                         "3: 縦線<BR>" & _
                         "4: 右斜め下<BR>" & _
                         "5: 左斜め下<BR>" & _
                         "6: 格子<BR>" & _
                         "7: 斜め格子" & DefaultValue, "FILLSTYLE 0")
    End Sub

    Private Sub MenuLineColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLineColor.Click
        frmInput.ColButton1.Visible = True
        Dim s1 As String = "以後の描画で使用する線の色を設定します。<BR 2>LINECOLOR r,g,b<BR>r: 赤の輝度(0～255)<BR>g: 緑の輝度(0～255)<BR>b: 青の輝度(0～255)" & DefaultValue()
        Dim s2 As String = "LINECOLOR"
        Dim s3 As String = "0,0,0"
        Dim s As String = GInputBox(Nothing, s1, s2, s3, "", "", False)
        frmInput.ColButton1.Visible = False
        If Len(s) Then AddText("LINECOLOR " & s)
    End Sub

    ''' <summary>
    ''' Per this help, line style 5 is transparent. The pie and stack wizards and cmdStyle_Click
    ''' emit it to draw fills without borders.
    ''' </summary>
    Private Sub MenuLineStyle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLineStyle.Click
        CommandHelp("以後の描画で使用する線の種類を設定します。<BR 2>LINESTYLE style<BR>" & _
                        "0: 実線<BR>" & _
                        "1: 鎖線<BR>" & _
                        "2: 点線<BR>" & _
                        "3: 一点鎖線<BR>" & _
                        "4: 二点鎖線<BR>" & _
                        "5: 透明" & DefaultValue, "LINESTYLE 0")
    End Sub

    ''' <summary>
    ''' The inserted default width is 1. A value of -1 takes the group's value, as DefaultValue's
    ''' text says.
    ''' </summary>
    Private Sub MenuLineWidth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLineWidth.Click
        CommandHelp("以後の描画で使用する線の太さを設定します。<BR 2>LINEWIDTH width" & DefaultValue, "LINEWIDTH 1")
    End Sub

    ''' <summary>
    ''' The LTRB_ commands take two corners of a box. The inserted row holds only the keyword, so
    ''' the coordinates are typed into the argument cells afterwards.
    ''' </summary>
    Private Sub MenuLTRBCross_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLTRBCross.Click
        CommandHelp("左上座標(X1,Y1)と右下座標(X2,Y2)を指定して×記号を描きます。<BR 2>LTRB_CROSS X1,Y1,X2,Y2", "LTRB_CROSS")
    End Sub

    Private Sub MenuLTRBPlus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLTRBPlus.Click
        CommandHelp("左上座標(X1,Y1)と右下座標(X2,Y2)を指定してプラス記号を描きます。<BR 2>LTRB_PLUS X1,Y1,X2,Y2", "LTRB_PLUS")
    End Sub

    Private Sub MenuLTRBRhombus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLTRBRhombus.Click
        CommandHelp("左上座標(X1,Y1)と右下座標(X2,Y2)を指定してひし形を描きます。<BR 2>LTRB_RHOMBUS X1,Y1,X2,Y2", "LTRB_RHOMBUS")
    End Sub

    Private Sub MenuLTRBCircle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLTRBCircle.Click
        CommandHelp("左上座標(X1,Y1)と右下座標(X2,Y2)を指定して円を描きます。<BR 2>LTRB_CIRCLE X1,Y1,X2,Y2", "LTRB_CIRCLE")
    End Sub

    Private Sub MenuLTRBBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLTRBBox.Click
        CommandHelp("左上座標(X1,Y1)と右下座標(X2,Y2)を指定して四角形を描きます。<BR 2>LTRB_BOX X1,Y1,X2,Y2", "LTRB_BOX")
    End Sub

    ''' <summary>
    ''' VLINE and HLINE accept repeated triples, and each triple draws one segment.
    ''' </summary>
    Private Sub MenuVLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuVLine.Click
        CommandHelp("指定した座標を結ぶ垂直な直線を描きます。<BR 2>VLINE X,Y1,Y2<BR>VLINE Xa,Y1a,Y2a,Xb,Y1b,Y2b,...", "VLINE")
    End Sub

    Private Sub MenuHLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuHLine.Click
        CommandHelp("指定した座標を結ぶ水平な直線を描きます。<BR 2>HLINE X1,X2,Y<BR>HLINE X1a,X2a,Ya,X1b,X2b,Yb,...", "HLINE")
    End Sub

    Private Sub MenuLineC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLineC.Click
        CommandHelp("指定した座標を結ぶ直線を描き、始点と終点を結んで閉鎖図形とします。<BR 2>POLYGON X1,Y1,X2,...,Xn,Yn", "POLYGON")
    End Sub

    Private Sub MenuLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLine.Click
        CommandHelp("指定した座標を結ぶ直線を描きます。<BR 2>LINE X1,Y1,X2,Y2<BR>LINE X1a,Y1a,X2a,Y2a,X1b,Y1b,X2b,Y2b,...", "LINE")
    End Sub

    Private Sub MenuPolyline_Click(sender As Object, e As EventArgs) Handles MenuPolyline.Click
        CommandHelp("指定した座標を結ぶ折れ線を描きます。<BR 2>POLYLINE X1,Y1,X2,Y2,...,Xn,Yn", "POLYLINE")
    End Sub

    ''' <summary>
    ''' The centre-based shapes take pixel sizes: either one size for both width and height, or
    ''' separate width and height.
    ''' </summary>
    Private Sub MenuCross_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCross.Click
        CommandHelp("座標(X,Y)を中心として、ピクセルサイズで指定した横幅（と高さ）の×記号を描きます。<BR 2>CROSS X, Y, size<BR>CROSS X, Y, width, height", "CROSS")
    End Sub

    Private Sub MenuPlus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuPlus.Click
        CommandHelp("座標(X,Y)を中心として、ピクセルサイズで指定した横幅（と高さ）のプラス記号（＋）を描きます。<BR 2>PLUS X, Y, size<BR>PLUS X, Y, width, height", "PLUS")
    End Sub

    Private Sub MenuRhombus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuRhombus.Click
        CommandHelp("座標(X,Y)を中心として、ピクセルサイズで指定した横幅（と高さ）のひし形を描きます。<BR 2>RHOMBUS X, Y, size<BR>RHOMBUS X, Y, width, height", "RHOMBUS")
    End Sub

    Private Sub MenuCircle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCircle.Click
        CommandHelp("座標(X,Y)を中心として、ピクセルサイズで指定した横幅（と高さ）の円を描きます。<BR 2>CIRCLE X, Y, size<BR>CIRCLE X, Y, width, height", "CIRCLE")
    End Sub

    Private Sub MenuBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuBox.Click
        CommandHelp("座標(X,Y)を中心として、ピクセルサイズで指定した横幅（と高さ）の四角形を描きます。<BR 2>BOX X, Y, size<BR>BOX X, Y, size, width", "BOX")
    End Sub

    ''' <summary>
    ''' Opens the wizard menu at the top centre of the button. Its items replace the whole list.
    ''' Width / 2 is a Double, hence CInt2.
    ''' </summary>
    Private Sub cmdWizard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdWizard.Click
        MenuWizard.Show(cmdWizard, New Point(CInt2(cmdWizard.Width / 2), 0))
    End Sub

    ''' <summary>
    ''' Loads a sample forest plot: a vertical line at x=1, four HLINE/BOX pairs at y=5, 4, 3 and 2,
    ''' and a dotted (LINESTYLE 2) vertical line at x=2.3. Then LINESTYLE -1 returns to the group
    ''' value, and a rhombus spans 1.8 to 2.8 around y=1. The backslash only separates rows and
    ''' becomes "&lt;BR&gt;" before the text goes to Command.
    ''' </summary>
    Private Sub MenuForestPlot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuForestPlot.Click
        Command = Replace("VLINE 1|0|6\" & _
                "HLINE 1.5|3.6|5\" & _
                "BOX 2.4|5|10\" & _
                "HLINE 1.7|2.8|4\" & _
                "BOX 2.2|4|6\" & _
                "HLINE 1.3|4.0|3\" & _
                "BOX 2.3|3|12\" & _
                "HLINE 1.2|2.7|2\" & _
                "BOX 1.8|2|8\" & _
                "LINESTYLE 2\" & _
                "VLINE 2.3|0|6\" & _
                "LINESTYLE -1\" & _
                "LTRB_RHOMBUS 1.8|1+0.2|2.8|1-0.2", "\", "<BR>")
        ' Limits of 0–5 in X and 0–6 in Y contain every coordinate in the sample, and both axes
        ' are set to linear.
        txtLimX1.Text = "0"
        txtLimX2.Text = "5"
        txtLimY1.Text = "0"
        txtLimY2.Text = "6"
        chkLogX.Checked = False
        chkLogY.Checked = False
    End Sub

    ''' <summary>
    ''' Each activation reapplies the "$" to "LTRB_" conversion pair on the grid and refreshes it.
    ''' </summary>
    Private Sub frmDrawPlot_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        XSheet1.ConvertFrom = "$"
        XSheet1.ConvertTo = "LTRB_"
        XSheet1.UpdateSheet()
        ShowScrollBar(XSheet1.Handle.ToInt32(), 3, 0)
        ShowScrollBar(XSheet1.Handle.ToInt32(), 3, 1)
        ' Enter should act inside the grid when it has focus and press OK elsewhere.
        ' XSheet1_GotFocus and the limit-box GotFocus handler keep AcceptButton in step as focus
        ' moves.
        If Me.ActiveControl Is XSheet1 Then
            AcceptButton = Nothing
        Else
            AcceptButton = cmdOK
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Asks for confirmation only if some cell is non-empty, and the scan stops at the first such
    ''' cell. An already empty grid is left alone without a prompt.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClear.Click
        With XSheet1
            For r As Integer = 0 To .RowCount - 1
                For c As Integer = 0 To .ColCount - 1
                    If Len(XSheet1(r, c)) > 0 Then
                        If GMsgBox("シートの内容をすべてクリアします", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then Exit Sub
                        SheetClear()
                        .UpdateSheet()
                        Exit Sub
                    End If
                Next
            Next
        End With
    End Sub

    Private Sub cmdCommand_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCommand.Click
        MenuCommand.Show(cmdCommand, CInt2(cmdCommand.Width / 2), 0)
    End Sub

    ''' <summary>
    ''' F1 opens help for the command under the cursor. In column 0 the keyword is lowercased and
    ''' its underscores removed, so "LTRB_BOX" opens "cmdplot#ltrbbox". Elsewhere s is never
    ''' assigned, concatenates as empty, and the general "cmdplot" page opens.
    ''' </summary>
    Private Sub frmDrawPlot_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Dim s As String
        If e.KeyCode = Keys.F1 Then
            With XSheet1
                If .ColIndex = 0 Then
                    s = "#" & LCase(.Value)
                    s = Replace(s, "_", "")
                End If
            End With
            ShowHelp(0, "cmdplot" & s, "")
            e.Handled = True
        ElseIf e.KeyCode = Keys.F5 AndAlso e.Shift Then
            frmMain.AlphaHide()
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "cmdplot", "")
    End Sub

    ''' <summary>
    ''' LET takes name,value pairs. The wizards use it to name the values their drawing rows refer
    ''' to, such as R, S and A1 to An.
    ''' </summary>
    Private Sub MenuLet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuLet.Click
        CommandHelp("変数に値を設定します。<BR 2>LET variable,value<BR>LET variable1,value1,variable2,value2,...", "LET")
    End Sub

    Private Sub MenuText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuText.Click
        CommandHelp("左上座標(X1,Y1)と右下座標(X2,Y2)を対角とする領域内に文字列を描きます。<BR 2>TEXT X1,Y1,X2,Y2,text", "TEXT")
    End Sub

    ''' <summary>
    ''' s1 is the help text to show and s2 the line to insert on OK. The keyword before the first
    ''' space of s2 also picks the help anchor with underscores removed but case kept, so "LTRB_BOX"
    ''' uses "cmdplot#LTRBBOX".
    ''' </summary>
    Private Sub CommandHelp(ByVal s1 As String, ByVal s2 As String)
        Dim q As String = s2
        Dim c As Integer = InStr(q, " ")
        If c > 0 Then q = Strings.Left(q, c - 1)
        frmMsgBox.SetHtmlHelp("cmdplot#" & Replace(q, "_", ""))
        If GMsgBox(s1, MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0) = MsgBoxResult.Ok Then
            ' Pending window messages are processed after the box closes and before the grid is
            ' edited.
            System.Windows.Forms.Application.DoEvents()
            AddText(s2)
        End If
    End Sub

    ''' <summary>
    ''' Rewrites every cell in the selected range by splicing its text into a template in which one
    ''' standalone S stands for the old value. Template "S+10" turns a cell holding "5" into "5+10".
    ''' Errors are ignored throughout (On Error Resume Next).
    ''' </summary>
    Private Sub cmdStr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdStr.Click
        On Error Resume Next
        Dim sCond As String = GInputBox(Nothing, "セルの既存の文字列を S として、編集後の文字列を入力してください。<BR>値をX方向のピクセル単位に変換するには「*PX」、Y方向のピクセル単位に変換するには「*PY」とします。<BR>＜例＞<BR>S+10<LTEXT 10>セルの値に10を追加します。<BR>S+20*PX<LTEXT 10>セルの値に20ピクセルを追加します。<BR>log10(S)<TEXT 10>セルの値を対数変換します。", "", "", "", pubDrawPlotCandidates, True)
        If Len(sCond) = 0 Then Exit Sub
        Dim r As Integer, c As Integer
        Dim c0 As Integer, r0 As Integer, c1 As Integer, r1 As Integer
        Dim SPos As Integer, nCount As Integer, nPos As Integer
        Dim up As String = UCase(sCond)
        Dim c2 As Integer
        Dim c3 As Integer
        ' Counts the S characters with no letter or digit right before or after them, using an
        ' uppercased copy so lowercase neighbours also count. In "log10(S)" only the bracketed S
        ' qualifies; in "SQRT(S)" the leading S is skipped because Q follows it. nPos keeps the
        ' position of the last qualifying S.
        Do
            SPos = InStr(SPos + 1, up, "S")
            If SPos = 0 Then Exit Do
            c2 = 1
            c3 = 1
            If SPos > 1 Then
                If Mid(up, SPos - 1, 1) Like "[0-9A-Z]" Then c2 = 0
            End If
            If SPos < Len(up) Then
                If Mid(up, SPos + 1, 1) Like "[0-9A-Z]" Then c3 = 0
            End If
            If c2 = 1 And c3 = 1 Then
                nPos = SPos : nCount += 1
            End If
        Loop
        ' Exactly one standalone S is required so the template splits into one prefix and one
        ' suffix. Zero or several S characters show a message and change nothing.
        If nCount <> 1 Then
            GMsgBox("変換する文字列には S を1つだけ含めてください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        With XSheet1
            ' GetRange fills the column bounds first, then the row bounds.
            .GetRange(c0, r0, c1, r1, False)
            For r = r0 To r1
                For c = c0 To c1
                    ' Prefix and suffix are taken from sCond, not the uppercased copy, so the
                    ' template keeps the case the user typed.
                    XSheet1(r, c) = Strings.Left(sCond, nPos - 1) & XSheet1(r, c) & Mid(sCond, nPos + 1)
                Next
            Next
            .UpdateSheet()
        End With
    End Sub

    ''' <summary>
    ''' The last formula used is kept in cmdConv.Tag and offered as the default next time. A blank
    ''' entry returns without changing the grid or the Tag. The conversion itself is done by
    ''' XSheet1.Convert on the Narrow result.
    ''' </summary>
    Private Sub cmdConv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdConv.Click
        Dim sDefaultFormula As String = cmdConv.Tag
        Dim s1 As String = Narrow(GInputBox(Nothing, "セルの値をXとして、変換式を入力してください。<BR 2>平方根: Sqr(X)<BR>対数: Log(X)<BR>二乗: X^2<BR>など<BR 2>セルの数式を値に変換するには、変換式にXと入力してください。<BR 2>変換式の中で0から始まる行番号変数ROWと列番号変数COLを使用できます。", "", sDefaultFormula, "Sqr(X)", sCmdPlot, True))
        If Len(s1) = 0 Then Exit Sub
        cmdConv.Tag = s1
        XSheet1.Convert(s1)
        XSheet1.UpdateSheet()
    End Sub

    ''' <summary>
    ''' Offsets of the right-hand buttons from the client's right edge and of the group boxes from
    ''' its bottom edge, measured on the first resize from the designer layout.
    ''' </summary>
    Private LeftMargin As Integer, TopMargin As Integer
    Private Sub frmDrawPlot_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' A LeftMargin of 0 means the margins are not yet measured. Both margins are taken
        ' together so they stay consistent; they are normally negative because the controls sit
        ' inside the client area.
        If LeftMargin = 0 Then LeftMargin = cmdOK.Left - Me.ClientRectangle.Width : TopMargin = GroupBox1.Top - Me.ClientRectangle.Height
        Try
            ' Buttons follow the right edge and group boxes follow the bottom edge at their
            ' original distances. The grid stretches toward them and keeps its left and top
            ' offsets as gaps: a grid at Left 8 gets width w-16, so its right edge lies 8 pixels
            ' short of the buttons. Any layout exception is swallowed.
            Dim w As Integer = Me.ClientRectangle.Width + LeftMargin
            Dim h As Integer = Me.ClientRectangle.Height + TopMargin
            cmdOK.Left = w : cmdCancel.Left = w : cmdClear.Left = w : cmdCommand.Left = w : cmdHelp.Left = w
            cmdWizard.Left = w
            cmdConv.Left = w : cmdStr.Left = w : cmdStyle.Left = w
            GroupBox1.Top = h : GroupBox2.Top = h : GroupBox3.Top = h
            XSheet1.SetBounds(XSheet1.Left, XSheet1.Top, CInt2(w - 2 * XSheet1.Left), CInt2(h - 2 * XSheet1.Top))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' mCalcPos is created before InitializeComponent, so it exists before any control is built.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mCalcPos = New MfMake
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The three Y-position options only apply to isotropic drawing, so they are enabled exactly
    ''' when chkIsotropic is checked.
    ''' </summary>
    Private Sub chkIsotropic_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIsotropic.CheckedChanged
        Dim enab As Boolean = chkIsotropic.Checked
        optYPos1.Enabled = enab : optYPos2.Enabled = enab : optYPos3.Enabled = enab
    End Sub

    ''' <summary>
    ''' Shows the text of the cell at the selection end in pnlCellInfo, padded with spaces to at
    ''' least 20 characters. Any error while reading it shows "??".
    ''' </summary>
    Private Sub XSheet1_SelChange(ByVal Sender As Object, ByVal e As XSheet.SelChangeEventArgs) Handles XSheet1.SelChange
        Try
            Dim s As String = XSheet1(e.SelEndY, e.SelEndX)
            If Len(s) < 20 Then s = Strings.Left(s & Space(20), 20)
            pnlCellInfo.Text = s
        Catch ex As Exception
            pnlCellInfo.Text = "??"
        End Try
        ' The "$" conversion is on only while the selection is confined to column 0, the keyword
        ' column, and off for argument cells.
        If e.SelStartX = 0 AndAlso e.SelEndX = 0 Then
            XSheet1.ConvertFrom = "$"
        Else
            XSheet1.ConvertFrom = ""
        End If
    End Sub

    ''' <summary>
    ''' Encodes the isotropic setting as one number: 0 when not isotropic, otherwise 1, -1 or 2 for
    ''' optYPos1, optYPos2 and optYPos3. Isotropic with no option checked also gives 0.
    ''' </summary>
    Public Property GVAlign() As Integer
        Get
            If chkIsotropic.Checked Then
                If optYPos1.Checked Then Return 1
                If optYPos2.Checked Then Return -1
                If optYPos3.Checked Then Return 2
            End If
            GVAlign = 0
        End Get
        Set(ByVal Value As Integer)
            ' All options are cleared first, so at most one ends up checked. Any value other than
            ' -1, 1 or 2 turns isotropic off and leaves optYPos2 preselected.
            optYPos1.Checked = False : optYPos2.Checked = False : optYPos3.Checked = False
            Select Case Value
                Case -1
                    chkIsotropic.Checked = True : optYPos2.Checked = True
                Case 1
                    chkIsotropic.Checked = True : optYPos1.Checked = True
                Case 2
                    chkIsotropic.Checked = True : optYPos3.Checked = True
                Case Else
                    chkIsotropic.Checked = False : optYPos2.Checked = True
            End Select
        End Set
    End Property

    Public Sub MenuAxisVisible(ByVal b As Boolean)
        XSheet1.MenuAxisVisible(b)
    End Sub

    ''' <summary>
    ''' nIndex 0 writes the X of the chosen coordinate into the current cell and any other value
    ''' writes the Y. Y is refused with a message while isotropic drawing is on.
    ''' </summary>
    Public Sub GetGuideXY(ByVal nIndex As Integer)
        If nIndex = 1 AndAlso chkIsotropic.Checked Then
            GMsgBox("[横幅を基準に正方に描く]がチェックされているときは、ガイド線のY座標を取得できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        ' The limits are copied from the text boxes on every call, so the lookup uses what is on
        ' screen rather than the limits from the last OK.
        With mCalcPos
            .LimX1Str = txtLimX1.Text
            .LimY1Str = txtLimY1.Text
            .LimX2Str = txtLimX2.Text
            .LimY2Str = txtLimY2.Text
        End With
        ' pubGuideX and pubGuideY seed the request. The cell is written only when GetCoordinate
        ' returns True and the current cell lies inside the grid.
        Dim x As Single = pubGuideX, y As Single = pubGuideY
        If frmMain.GetCoordinate(mCalcPos, x, y, "", "") Then
            With XSheet1
                Dim r As Integer = .RowIndex, c As Integer = .ColIndex
                If (0 <= r And r < .RowCount) AndAlso (0 <= c And c < .ColCount) Then
                    If nIndex = 0 Then
                        XSheet1(r, c) = x
                    Else
                        XSheet1(r, c) = y
                    End If
                    .UpdateSheet()
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as GetGuideXY with nIndex 1, but always writes Y and does not check
    ''' the isotropic setting.
    ''' </summary>
    Public Sub AxisY()
        With mCalcPos
            .LimX1Str = txtLimX1.Text
            .LimY1Str = txtLimY1.Text
            .LimX2Str = txtLimX2.Text
            .LimY2Str = txtLimY2.Text
        End With
        Dim x As Single = pubGuideX, y As Single = pubGuideY
        If frmMain.GetCoordinate(mCalcPos, x, y, "", "") Then
            With XSheet1
                Dim r As Integer = .RowIndex, c As Integer = .ColIndex
                If (0 <= r And r < .RowCount) AndAlso (0 <= c And c < .ColCount) Then
                    XSheet1(r, c) = y
                    .UpdateSheet()
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' While the grid has focus, Enter stays with the grid instead of pressing OK.
    ''' </summary>
    Private Sub XSheet1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles XSheet1.GotFocus
        AcceptButton = Nothing
    End Sub

    ''' <summary>
    ''' Loads a sample point with error bars. LET sets X=50, XE=20, Y=60 and YE=30. The HLINE then
    ''' runs from 30 to 70 at Y, the VLINE from 30 to 90 at X, and a 10-pixel circle marks the
    ''' point. Limits of 0–100 contain all of it.
    ''' </summary>
    Private Sub MenuXYPlot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuXYPlot.Click
        Command = Replace( _
                "LET X|50|XE|20\" & _
                "LET Y|60|YE|30\" & _
                "ARROWSIZE 10\ARROWSTYLE 6\" & _
                "HLINE X-XE|X+XE|Y\VLINE X|Y-YE|Y+YE" & _
                "\CIRCLE X|Y|10", "\", "<BR>")
        txtLimX1.Text = "0"
        txtLimX2.Text = "100"
        txtLimY1.Text = "0"
        txtLimY2.Text = "100"
        chkLogX.Checked = False
        chkLogY.Checked = False
    End Sub

    Private Sub MenuCirclePlot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCirclePlot.Click
        DoCirclePlot()
    End Sub

    ''' <summary>
    ''' Builds a pie chart command list for n slices, where n must be 2 to 10. The entered text is
    ''' stored in pubCirclePlot_t0 only when n is valid; otherwise nothing happens.
    ''' </summary>
    Private Sub DoCirclePlot()
        frmInput.SetHtmlHelp("piechart")
        Dim t0 As String, s0 As String = pubCirclePlot_t0, v As Integer, n As Integer
        t0 = GInputBox(Nothing, "円グラフの要素の個数を2～10の範囲で入力してください。", "", s0, "4", "", False)
        If Len(t0) Then
            n = CInt2(Val(t0))
            If n >= 2 AndAlso n <= 10 Then
                pubCirclePlot_t0 = t0
                Dim sItems() As String = New String() {"円周と区切り線あり(&L)*", "円周あり(&B)", "円周と区切り線なし(&N)", "キャンセル#"}
                ' ChooseBoxCheck returns the chosen style: 0 for separators and circle, 1 for
                ' circle only, 2 for neither. v is then read as the show-values flag. The Cancel
                ' item or a negative result exits without changes.
                Dim v2 As Integer = ChooseBoxCheck("円グラフのスタイル", "値を表示する(&V)", v, sItems)
                If v2 < 0 OrElse v2 > 2 Then Exit Sub
                ' Slice colours as "r|g|b" argument triples, indexed 1 to 10 to match slice
                ' numbers.
                Dim scol(10), s1 As String
                scol(1) = "255|0|0" : scol(2) = "255|255|0" : scol(3) = "255|0|255"
                scol(4) = "0|0|255" : scol(5) = "0|255|0" : scol(6) = "0|255|255"
                scol(7) = "128|0|0" : scol(8) = "128|128|0" : scol(9) = "128|0|128"
                scol(10) = "0|0|128"
                With New System.Text.StringBuilder
                    ' Per cmdStr's prompt, a value times PX is a pixel amount in X units. So
                    ' R*2/PX turns the 80-unit diameter into the pixel size PIE takes, and R*PY/PX
                    ' gives the same screen length along Y.
                    .Append("LET R|40<BR>")
                    If v Then .Append("LET RT|0.6*R<BR>")
                    s1 = "A1"
                    For i As Integer = 1 To n
                        ' Placeholder values fall linearly as 100*(n+1-i). For n=4 they are 400,
                        ' 300, 200 and 100, and S, the LET of their sum, is 1000.
                        .Append("LET A" & i & "|" & 100 * (n + 1 - i) & "<BR>")
                        If i > 1 Then s1 &= "+A" & i
                    Next
                    .Append("LET S|" & s1 & "<BR>")
                    ' Slices are filled solid with the transparent line style 5, so no borders are
                    ' drawn in this pass.
                    .Append("LINESTYLE 5<BR>FILLSTYLE 0<BR>")
                    ' Angles are fractions of a full turn. Q1 and Q2 start at 0.25, and each slice
                    ' moves Q2 down by Ai/S; for n=4 the first slice runs from 0.25 to -0.15, and
                    ' Q1 then follows Q2.
                    .Append("LET Q1|0.25|Q2|0.25<BR>")
                    For i As Integer = 1 To n - 1
                        .Append("FILLCOLOR " & scol(i) & "<BR>")
                        .Append("LET Q2|Q2-A" & i & "/S<BR>")
                        .Append("PIE 50|50|R*2/PX|Q1*PI*2|Q2*PI*2<BR>")
                        .Append("LET Q1|Q2<BR>")
                    Next
                    ' The last slice ends at -1.5π, which is 0.25 turn minus one whole turn. It
                    ' therefore closes exactly at the start angle without depending on the sum of
                    ' the other fractions.
                    .Append("FILLCOLOR " & scol(n) & "<BR>")
                    .Append("PIE 50|50|R*2/PX|Q1*PI*2|-1.5*PI<BR>")
                    ' For labels, Q steps half a slice to the slice's middle angle, a text box 20
                    ' units wide is centred at radius RT=0.6R along it, and Q steps the other
                    ' half. FILLSTYLE 1 (transparent) keeps the label boxes from filling over the
                    ' slices.
                    If v Then
                        .Append("BACKMODE 1<BR>")
                        .Append("FILLSTYLE 1<BR>")
                        .Append("LET Q|0.25<BR>")
                        For i As Integer = 1 To n
                            .Append("LET Q|Q-0.5*A" & i & "/S|COSQ|cos(Q*2*PI)|SINQ|sin(Q*2*PI)<BR>")
                            .Append("TEXT 40+RT*COSQ|40+RT*PY/PX*SINQ|60+RT*COSQ|60+RT*PY/PX*SINQ|A" & i & "<BR>")
                            .Append("LET Q|Q-0.5*A" & i & "/S<BR>")
                        Next
                    End If
                    ' Style 0 adds a line from the centre to the start angle, one at each slice
                    ' boundary, then an unfilled CHORD from 0 to 2π as the outline. Style 1 draws
                    ' only the outline, and style 2 leaves the slices borderless.
                    If v2 = 0 Then
                        .Append("LINESTYLE 0<BR>")
                        .Append("LINE 50|50|50|50+R*PY/PX<BR>")
                        .Append("LET Q|0.25<BR>")
                        For i As Integer = 1 To n - 1
                            .Append("LET Q|Q-A" & i & "/S<BR>")
                            .Append("LINE 50|50|50+R*cos(Q*2*PI)|50+R*PY/PX*sin(Q*2*PI)<BR>")
                        Next
                        .Append("FILLSTYLE 1<BR>CHORD 50|50|R*2/PX|0|PI*2")
                    ElseIf v2 = 1 Then
                        .Append("LINESTYLE 0<BR>FILLSTYLE 1<BR>CHORD 50|50|R*2/PX|0|PI*2")
                    End If
                    Command = .ToString()
                End With
                ' Linear limits of 0–100 place the centre (50,50) in the middle of the plot.
                txtLimX1.Text = "0"
                txtLimX2.Text = "100"
                txtLimY1.Text = "0"
                txtLimY2.Text = "100"
                chkLogX.Checked = False
                chkLogY.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Doughnut variant of DoCirclePlot. The input is "n" or "n, ratio", where ratio is the
    ''' inner-to-outer radius ratio (0.5 when no comma is given). The input is used only when 2 ≤ n
    ''' ≤ 10 and 0 &lt; ratio &lt; 1, and then stored in pubCircle2Plot_t0.
    ''' </summary>
    Private Sub DoCircle2Plot()
        frmInput.SetHtmlHelp("piechart")
        Dim t0 As String, s0 As String = pubCircle2Plot_t0, v As Integer, n As Integer, rl As Single, m As Integer
        t0 = GInputBox(Nothing, "円グラフの要素の個数を2～10の範囲で入力し、カンマで区切って内側と外側の半径の比（0～1）を入力してください", "", s0, "4, 0.5", "", False)
        If Len(t0) Then
            m = InStr(t0, ",")
            If m = 0 Then
                n = CInt2(Val(t0))
                rl = 0.5
            Else
                n = CInt2(Val(Strings.Left(t0, m - 1)))
                rl = Val(Mid(t0, m + 1))
            End If
            If n >= 2 AndAlso n <= 10 AndAlso rl > 0 AndAlso rl < 1 Then
                pubCircle2Plot_t0 = t0
                Dim sItems() As String = New String() {"円周と区切り線あり(&L)*", "円周あり(&B)", "円周と区切り線なし(&N)", "キャンセル#"}
                Dim v2 As Integer = ChooseBoxCheck("円グラフのスタイル", "値を表示する(&V)", v, sItems)
                If v2 < 0 OrElse v2 > 2 Then Exit Sub
                Dim scol(10), s1 As String
                scol(1) = "255|0|0" : scol(2) = "255|255|0" : scol(3) = "255|0|255"
                scol(4) = "0|0|255" : scol(5) = "0|255|0" : scol(6) = "0|255|255"
                scol(7) = "128|0|0" : scol(8) = "128|128|0" : scol(9) = "128|0|128"
                scol(10) = "0|0|128"
                With New System.Text.StringBuilder
                    ' PIE receives RL as an extra argument after the size. RT places labels midway
                    ' across the ring: ratio 0.5 gives R*0.750, halfway between 0.5R and R.
                    .Append("LET R|40|RL|" & rl & "<BR>")
                    If v Then .Append("LET RT|R*" & Format(0.5 + 0.5 * rl, "0.000") & "<BR>")
                    s1 = "A1"
                    For i As Integer = 1 To n
                        .Append("LET A" & i & "|" & 100 * (n + 1 - i) & "<BR>")
                        If i > 1 Then s1 &= "+A" & i
                    Next
                    .Append("LET S|" & s1 & "<BR>")
                    .Append("LINESTYLE 5<BR>FILLSTYLE 0<BR>")
                    .Append("LET Q1|0.25|Q2|0.25<BR>")
                    For i As Integer = 1 To n - 1
                        .Append("FILLCOLOR " & scol(i) & "<BR>")
                        .Append("LET Q2|Q2-A" & i & "/S<BR>")
                        .Append("PIE 50|50|R*2/PX|RL|Q1*PI*2|Q2*PI*2<BR>")
                        .Append("LET Q1|Q2<BR>")
                    Next
                    .Append("FILLCOLOR " & scol(n) & "<BR>")
                    .Append("PIE 50|50|R*2/PX|RL|Q1*PI*2|-1.5*PI<BR>")
                    If v Then
                        .Append("BACKMODE 1<BR>")
                        .Append("FILLSTYLE 1<BR>")
                        .Append("LET Q|0.25<BR>")
                        For i As Integer = 1 To n
                            .Append("LET Q|Q-0.5*A" & i & "/S|COSQ|cos(Q*2*PI)|SINQ|sin(Q*2*PI)<BR>")
                            .Append("TEXT 40+RT*COSQ|40+RT*PY/PX*SINQ|60+RT*COSQ|60+RT*PY/PX*SINQ|A" & i & "<BR>")
                            .Append("LET Q|Q-0.5*A" & i & "/S<BR>")
                        Next
                    End If
                    If v2 = 0 Then
                        .Append("LINESTYLE 0<BR>")
                        ' Separators run from the inner radius R*RL to the outer radius R instead
                        ' of from the centre, and both ring edges get their own CHORD outline.
                        .Append("LINE 50|50+R*RL*PY/PX|50|50+R*PY/PX<BR>")
                        .Append("LET Q|0.25<BR>")
                        For i As Integer = 1 To n - 1
                            .Append("LET Q|Q-A" & i & "/S<BR>")
                            .Append("LINE 50+R*RL*cos(Q*2*PI)|50+R*RL*PY/PX*sin(Q*2*PI)|50+R*cos(Q*2*PI)|50+R*PY/PX*sin(Q*2*PI)<BR>")
                        Next
                        .Append("FILLSTYLE 1<BR>CHORD 50|50|R*RL*2/PX|0|PI*2<BR>")
                        .Append("CHORD 50|50|R*2/PX|0|PI*2")
                    ElseIf v2 = 1 Then
                        .Append("LINESTYLE 0<BR>FILLSTYLE 1<BR>CHORD 50|50|R*RL*2/PX|0|PI*2<BR>")
                        .Append("CHORD 50|50|R*2/PX|0|PI*2")
                    End If
                    Command = .ToString()
                End With
                txtLimX1.Text = "0"
                txtLimX2.Text = "100"
                txtLimY1.Text = "0"
                txtLimY2.Text = "100"
                chkLogX.Checked = False
                chkLogY.Checked = False
            End If
        End If
    End Sub

    Private Sub MenuStackPlot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuStackPlot.Click
        DoStackPlot()
    End Sub

    ''' <summary>
    ''' Stacked bar of n segments (2 to 10) filling a 0–100 square. Adding ",H" after the count
    ''' stacks left to right instead of bottom to top; bHorizontal is set only when the text after
    ''' the comma is exactly H in either case.
    ''' </summary>
    Private Sub DoStackPlot()
        frmInput.SetHtmlHelp("stackchart")
        Dim s0 As String = pubStackPlot_t0
        Dim t0 As String = GInputBox(Nothing, "積み上げ棒グラフの要素の個数を2～10の範囲で入力してください。<BR>グラフを右向きに積み上げるときは、最後に「,H」を指定します。<BR>なお、下向き、左向きのグラフを描くときは、グラフを描いてから上下反転、左右反転してください。", "", s0, "4", "", False)
        If Len(t0) = 0 Then Exit Sub
        Dim n As Integer, v As Integer, m As Integer, bHorizontal As Boolean
        m = InStr(t0, ",")
        If m > 0 Then
            n = CInt2(Val(Strings.Left(t0, m - 1)))
            bHorizontal = (Mid(t0, m + 1).ToUpper = "H")
        Else
            n = CInt2(Val(t0))
        End If
        If n >= 2 AndAlso n <= 10 Then
            pubStackPlot_t0 = t0
            Dim sItems() As String = New String() {"外周と区切り線あり(&L)*", "外周あり(&B)", "外周と区切り線なし(&N)", "キャンセル#"}
            Dim v2 As Integer = ChooseBoxCheck("積み上げ棒グラフのスタイル", "値を表示する(&V)", v, sItems)
            ' A cancelled style choice just skips building, although the input text was already
            ' stored.
            If v2 >= 0 AndAlso v2 <= 2 Then
                Dim scol(10), s1 As String
                scol(1) = "255|0|0" : scol(2) = "255|255|0" : scol(3) = "255|0|255"
                scol(4) = "0|0|255" : scol(5) = "0|255|0" : scol(6) = "0|255|255"
                scol(7) = "128|0|0" : scol(8) = "128|128|0" : scol(9) = "128|0|128"
                scol(10) = "0|0|128"
                With New System.Text.StringBuilder
                    s1 = "A1"
                    For i As Integer = 1 To n
                        ' Uses the same placeholder values as the pie charts. Segment i spans
                        ' 100*Ai/S, so n=4 gives boundaries at 40, 70, 90 and 100.
                        .Append("LET A" & i & "|" & 100 * (n + 1 - i) & "<BR>")
                        If i > 1 Then s1 &= "+A" & i
                    Next
                    .Append("LET S|" & s1 & "<BR>")
                    .Append("LINESTYLE 5<BR>")
                    .Append("FILLSTYLE 0<BR>")
                    If v Then .Append("BACKMODE 1<BR>")
                    ' Segments are drawn in two passes. Odd-numbered ones go first at their exact
                    ' bounds, then even-numbered ones widened by half a pixel on each side (0.5*PX
                    ' or 0.5*PY) so they overlap both neighbours. The final segment is not widened
                    ' at its far end, so the bar stays within 100.
                    If bHorizontal Then
                        .Append("LET Q1|0|Q2|0<BR>")
                        For i As Integer = 1 To n
                            .Append("LET Q2|Q2+100*A" & i & "/S<BR>")
                            If i Mod 2 = 1 Then
                                .Append("FILLCOLOR " & scol(i) & "<BR>")
                                .Append("POLYGON Q1|100|Q2|100|Q2|0|Q1|0<BR>")
                                If v Then .Append("TEXT Q1|100|Q2|0|A" & i & "<BR>")
                            End If
                            .Append("LET Q1|Q2<BR>")
                        Next
                        ' Style 0 switches to solid lines before the even pass, so the borders of
                        ' the even segments mark every boundary. The other styles keep lines
                        ' transparent.
                        If v2 = 0 Then .Append("LINESTYLE 0<BR>")
                        .Append("LET Q1|0|Q2|0<BR>")
                        For i As Integer = 1 To n
                            .Append("LET Q2|Q2+100*A" & i & "/S<BR>")
                            If i Mod 2 = 0 Then
                                .Append("FILLCOLOR " & scol(i) & "<BR>")
                                If i < n Then
                                    .Append("POLYGON Q1-0.5*PX|100|Q2+0.5*PX|100|Q2+0.5*PX|0|Q1-0.5*PX|0<BR>")
                                Else
                                    .Append("POLYGON Q1-0.5*PX|100|Q2|100|Q2|0|Q1-0.5*PX|0<BR>")
                                End If
                                If v Then .Append("TEXT Q1|100|Q2|0|A" & i & "<BR>")
                            End If
                            .Append("LET Q1|Q2<BR>")
                        Next
                        ' Styles 0 and 1 end with a transparent-filled POLYGON around the whole
                        ' bar, up to Q2, which reaches 100 after the loop.
                        If v2 < 2 Then .Append("LINESTYLE 0<BR>FILLSTYLE 1<BR>POLYGON 0|100|Q2|100|Q2|0|0|0")
                    Else
                        ' In the vertical layout, Q1 is the top of the current segment and Q2 its
                        ' bottom, both measured up from 0.
                        .Append("LET Q1|0|Q2|0<BR>")
                        For i As Integer = 1 To n
                            .Append("LET Q1|Q1+100*A" & i & "/S<BR>")
                            If i Mod 2 = 1 Then
                                .Append("FILLCOLOR " & scol(i) & "<BR>")
                                .Append("POLYGON 0|Q1|100|Q1|100|Q2|0|Q2<BR>")
                                If v Then .Append("TEXT 0|Q1|100|Q2|A" & i & "<BR>")
                            End If
                            .Append("LET Q2|Q1<BR>")
                        Next
                        If v2 = 0 Then .Append("LINESTYLE 0<BR>")
                        .Append("LET Q1|0|Q2|0<BR>")
                        For i As Integer = 1 To n
                            .Append("LET Q1|Q1+100*A" & i & "/S<BR>")
                            If i Mod 2 = 0 Then
                                .Append("FILLCOLOR " & scol(i) & "<BR>")
                                If i < n Then
                                    .Append("POLYGON 0|Q1+0.5*PY|100|Q1+0.5*PY|100|Q2-0.5*PY|0|Q2-0.5*PY<BR>")
                                Else
                                    .Append("POLYGON 0|Q1|100|Q1|100|Q2-0.5*PY|0|Q2-0.5*PY<BR>")
                                End If
                                If v Then .Append("TEXT 0|Q1|100|Q2|A" & i & "<BR>")
                            End If
                            .Append("LET Q2|Q1<BR>")
                        Next
                        If v2 < 2 Then .Append("LINESTYLE 0<BR>FILLSTYLE 1<BR>POLYGON 0|Q1|100|Q1|100|0|0|0")
                    End If
                    Command = .ToString()
                End With
                txtLimX1.Text = "0"
                txtLimX2.Text = "100"
                txtLimY1.Text = "0"
                txtLimY2.Text = "100"
                chkLogX.Checked = False
                chkLogY.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Focus on a limit box or axis option makes Enter press OK, the counterpart of
    ''' XSheet1_GotFocus.
    ''' </summary>
    Private Sub txtLimX1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtLimX1.GotFocus, txtLimY1.GotFocus, txtLimX2.GotFocus, txtLimY2.GotFocus, chkLogX.GotFocus, chkLogY.GotFocus, chkIsotropic.GotFocus
        AcceptButton = cmdOK
    End Sub

    Private Sub MenuCircle2Plot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCircle2Plot.Click
        DoCircle2Plot()
    End Sub

    ''' <summary>
    ''' Shows the marker dialog with its isometric box hidden while it is open. On OK, an index
    ''' below 1 inserts "MARKER 0". Indices 1–22 insert fill and line style commands and then
    ''' "MARKER size,index", and higher indices insert nothing. A transparent colour becomes a
    ''' transparent FILLSTYLE or invisible LINESTYLE instead of a colour command.
    ''' </summary>
    Private Sub MenuMarker_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuMarker.Click
        CenterAlign(frmMarker, DLG_VERTPOS.DVP_Center)
        With frmMarker
            .chkIsometric.Visible = False
            Dim dr As System.Windows.Forms.DialogResult = .ShowDialog()
            .chkIsometric.Visible = True
            If dr = System.Windows.Forms.DialogResult.OK Then
                Dim z As Integer = .imcMarker.SelectedIndex
                If z < 1 Then
                    AddText("MARKER 0")
                ElseIf z <= 22 Then
                    If .colMarkerFill.Transparent Then
                        AddText("FILLSTYLE " & FillStyleConstants.FSTransparent)
                    Else
                        AddText("FILLCOLOR " & .colMarkerFill.ColorText)
                        AddText("FILLSTYLE " & FillStyleConstants.FSSolid)
                    End If
                    If .colMarkerLine.Transparent Then
                        AddText("LINESTYLE " & LineStyleConstants.Invisible)
                    Else
                        AddText("LINECOLOR " & .colMarkerLine.ColorText)
                        AddText("LINESTYLE " & LineStyleConstants.Solid)
                    End If
                    AddText("LINEWIDTH " & .cmbMarkerWidth.Text)
                    AddText("MARKER " & .cmbSize.Text & "," & z)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Edits the styles of the line commands through frmSeries and rewrites the grid. The first
    ''' pass replays the style rows onto MfMake objects and creates one FIG_LINE child of mh0 per
    ''' LINE, VLINE, HLINE or POLYLINE row, carrying the line style and a copy of any active marker.
    ''' The second pass writes, per series, only the style commands that differ from the previous
    ''' series, plus that series' line row and the non-style drawing rows around it. The original
    ''' style rows are not carried over.
    ''' </summary>
    Private Sub cmdStyle_Click(sender As Object, e As EventArgs) Handles cmdStyle.Click
        Dim bMarker As Boolean
        Dim mh0 As New MfMake, mh As New MfMake, mh9 As New MfMake
        Dim h2 As MfMake, mh10 As MfMake, mh1 As MfMake, mhSrc As MfMake
        ' "-1" arguments take their value from the active object, or from frmMain.MfTemplate when
        ' none is active. mh starts as a copy of that style.
        If MfActive Is Nothing Then
            mhSrc = frmMain.MfTemplate
        Else
            mhSrc = MfActive
        End If
        CopyStyle(mh, mhSrc)
        Dim i As Integer, j As Integer
        Dim f As Single, n As Single, f3 As Single
        Dim v2 As String, v3 As String, s1 As String, sFund As String
        Dim nc As Integer
        Dim sb As System.Text.StringBuilder
        Dim u As String
        Dim bNew As Boolean, bFig As Boolean
        Dim k As Integer
        Dim s() As String, ss() As String
        With XSheet1
            ' mh1 is the object that style rows modify: mh for lines, or mh9 while a marker is on.
            ' So a LINECOLOR row after a nonzero MARKER changes the marker, not the line.
            mh1 = mh
            For i = 0 To .RowCount - 1
                s1 = If(XSheet1(i, 0), "").Trim().ToUpper()
                Dim v1 As String = If(XSheet1(i, 1), "").Trim()
                v2 = If(XSheet1(i, 2), "").Trim()
                v3 = If(XSheet1(i, 3), "").Trim()
                f = Val(v1)
                n = Val(v2)
                f3 = Val(v3)
                ' Rows whose first argument is blank are skipped entirely, including line commands
                ' without coordinates.
                If Len(v1) > 0 Then
                    Select Case s1
                        Case "LINECOLOR", "FILLCOLOR", "BACKCOLOR"
                            If s1 = "BACKCOLOR" Then s1 = "BKCOLOR"
                            ' A negative first argument reads the same-named property back from
                            ' mhSrc. Otherwise the three arguments, each passed through
                            ' RGBElement, form the RGB value.
                            If f < 0 Then
                                ' CallByName sets the property named by the keyword, so each
                                ' keyword, after the BK renames, must match an MfMake property
                                ' name.
                                CallByName(mh1, s1, CallType.Let, CallByName(mhSrc, s1, CallType.Get))
                            Else
                                CallByName(mh1, s1, CallType.Let, RGB(RGBElement(f), RGBElement(n), RGBElement(f3)))
                            End If
                        Case "LINESTYLE", "LINEWIDTH", "LINEPITCH", "LINEPITCHMODE", "BACKMODE"
                            If s1 = "BACKMODE" Then s1 = "BKMODE"
                            If f < 0 Then
                                CallByName(mh1, s1, CallType.Let, CallByName(mhSrc, s1, CallType.Get))
                            Else
                                CallByName(mh1, s1, CallType.Let, f)
                            End If
                        ' Each line command gets its own copy of the current line style (mh), plus
                        ' a private copy of mh9 as its child when a marker is active (mh9.FundType
                        ' non-empty). Later style rows therefore do not change earlier lines.
                        Case "LINE", "VLINE", "HLINE", "POLYLINE"
                            h2 = New MfMake
                            CopyStyle(h2, mh)
                            h2.FigType = FigTypeConstants.FIG_LINE
                            If mh9.FundType <> "" Then
                                mh10 = New MfMake
                                mh9.CopyObject(mh10, False, False)
                                h2.Children.Add(mh10, Nothing, Nothing, Nothing)
                                mh10.MfParent = h2
                            End If
                            mh0.Children.Add(h2, Nothing, Nothing, Nothing)
                            h2.MfParent = mh0
                        Case "MARKER"
                            ' MARKER 0 sends style rows back to the line and clears FundType,
                            ' which the line case tests for an active marker. A nonzero size f
                            ' sets an f-by-f diagonal and a shape from the second argument via
                            ' frmMarker.IndexToFundType, or "ellipse" when that argument is
                            ' absent. When FuncMarker returns False, mh9 becomes an isotropic
                            ' FIG_FUNDAMENTAL of that shape.
                            If f = 0 Then
                                mh1 = mh
                                mh9.FundType = ""
                            Else
                                mh1 = mh9
                                sFund = "ellipse"
                                If Not String.IsNullOrEmpty(v2) Then sFund = frmMarker.IndexToFundType(CInt(n))
                                With mh9
                                    .SetDiagonal(0, 0, f, f, False)
                                    If .FuncMarker(sFund, True) = False Then
                                        .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                        .FundType = sFund
                                        .Isotropic = True
                                    End If
                                    .CalcPoints(False)
                                    .AllowSWBorder = True
                                    .IsLineMarker = True
                                End With
                            End If
                    End Select
                End If
            Next
        End With
        ' Without at least one line command there is nothing to edit, so a message is shown with
        ' the editstyle help anchor.
        If mh0.ChildrenCount() = 0 Then
            frmMsgBox.SetHtmlHelp("cmdplot#editstyle")
            GMsgBox("現在のコマンドリストでは[スタイルの設定]コマンドは使えません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        System.Windows.Forms.Application.DoEvents()
        With frmSeries
            .chkRemoveErrorBar.Checked = False
            .GroupBox3.Enabled = False
            .lblNumPoints.Visible = False
            .Centered = False
            CenterAlign(frmSeries, DLG_VERTPOS.DVP_Center)
            ' The series dialog holds at most 100 entries, indices 0–99. All are reset before
            ' filling, and more than 100 line commands ends with a message.
            For i = 0 To 99
                My.Forms.frmSeries(i) = 0 : .ErrorBarSize(i) = 0
            Next
            nc = 0
            For Each h2 In mh0.Children
                If nc > 99 Then
                    GMsgBox("[スタイルの設定]コマンドで " & 100 & " を越える折れ線のスタイルは編集できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                End If
                .XOffset(nc) = 0
                .LinePoint(nc) = 10
                ' Invisible lines are passed as colour -1, which the rebuild below turns back into
                ' LINESTYLE 5 with width 1.
                If h2.LineStyle = LineStyleConstants.Invisible Then
                    .SeriesColor(nc) = -1
                    .SeriesStyle(nc) = 0
                Else
                    .SeriesColor(nc) = h2.LineColor
                    .SeriesStyle(nc) = h2.LineStyle
                End If
                .SeriesWidth(nc) = h2.LineWidth
                .SeriesPitch(nc) = h2.LinePitch
                .SeriesMarker(nc) = 0
                ' Marker data comes from the line's first child; Children is indexed from 1 here.
                ' A fundamental shape, or a FUNC2 figure with a FundType, maps to a marker index.
                ' Anything else is passed as "others" together with a copy of the marker object.
                If h2.ChildrenCount() > 0 Then
                    mh10 = h2.Children(1)
                    If mh10.LineStyle = LineStyleConstants.Invisible Then
                        .SeriesMarkerColor(nc) = -1
                    Else
                        .SeriesMarkerColor(nc) = mh10.LineColor
                    End If
                    .SeriesMarkerWidth(nc) = mh10.LineWidth
                    If mh10.FillStyle = FillStyleConstants.FSTransparent Then
                        .SeriesMarkerFColor(nc) = -1
                    Else
                        .SeriesMarkerFColor(nc) = mh10.FillColor
                    End If
                    .SeriesMarkerSize(nc) = mh10.SizeX()
                    If mh10.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        .SeriesMarker(nc) = .FundTypeToIndex(mh10.FundType)
                        .SeriesMarkerObject(nc) = Nothing
                    ElseIf mh10.FigType = FigTypeConstants.FIG_FUNC2 And mh10.FundType <> "" Then
                        .SeriesMarker(nc) = .FundTypeToIndex(mh10.FundType)
                        .SeriesMarkerObject(nc) = Nothing
                    Else
                        .SeriesMarker(nc) = .FundTypeToIndex("others")
                        .SeriesMarkerObject(nc) = New MfMake
                        mh10.CopyGroup(.SeriesMarkerObject(nc))
                    End If
                End If
                nc += 1
            Next
            .SetMaxSeries(nc)
            .UpdateSeries()
            ' Cancelling the dialog leaves the grid unchanged.
            If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            System.Windows.Forms.Application.DoEvents()
            Dim mk(nc - 1) As String
            For i = 0 To nc - 1
                mk(i) = .IndexToFundType(.SeriesMarker(i))
            Next
        End With
        Dim nc0 As Integer = nc
        sb = New System.Text.StringBuilder
        mh1 = mh
        ' i tracks the last grid row consumed across all series; starting at -1 makes the first Do
        ' iteration read row 0.
        i = -1
        For nc = 0 To nc0 - 1
            With frmSeries
                ' A line-style block is written for the first series and whenever colour, style,
                ' width or pitch differ from the previous series, so identical consecutive series
                ' share one block. Any open marker is closed with MARKER|0 first, because after a
                ' nonzero MARKER style rows apply to the marker.
                If nc = 0 Then
                    bNew = True
                Else
                    bNew = False
                    If .SeriesColor(nc) <> .SeriesColor(nc - 1) Then
                        bNew = True
                    ElseIf .SeriesStyle(nc) <> .SeriesStyle(nc - 1) Then
                        bNew = True
                    ElseIf .SeriesWidth(nc) <> .SeriesWidth(nc - 1) Then
                        bNew = True
                    ElseIf .SeriesPitch(nc) <> .SeriesPitch(nc - 1) Then
                        bNew = True
                    End If
                End If
                If bNew Then
                    If bMarker Then sb.AppendLine("MARKER|0") : bMarker = False
                    If .SeriesColor(nc) < 0 Then
                        sb.AppendLine("LINESTYLE|5")
                        sb.AppendLine("LINEWIDTH|1")
                    Else
                        sb.AppendLine("LINESTYLE|" & .SeriesStyle(nc))
                        sb.AppendLine("LINEWIDTH|" & .SeriesWidth(nc))
                        sb.AppendLine("LINECOLOR|" & ColorText(.SeriesColor(nc), "|"))
                        ' LINEPITCH is written only for a nonzero SeriesStyle.
                        If .SeriesStyle(nc) Then sb.AppendLine("LINEPITCH|" & .SeriesPitch(nc))
                    End If
                End If
                ' A marker block is written when the marker kind, colour, width or fill colour
                ' changes, or when no marker is currently on, for example right after a line block
                ' closed it. Size alone is not compared. A series without a marker closes any open
                ' marker.
                If .SeriesMarker(nc) > 0 Then
                    If nc = 0 Then
                        bNew = True
                    Else
                        bNew = False
                        If .SeriesMarker(nc) <> .SeriesMarker(nc - 1) Then
                            bNew = True
                        ElseIf .SeriesMarkerColor(nc) <> .SeriesMarkerColor(nc - 1) Then
                            bNew = True
                        ElseIf .SeriesMarkerWidth(nc) <> .SeriesMarkerWidth(nc - 1) Then
                            bNew = True
                        ElseIf .SeriesMarkerFColor(nc) <> .SeriesMarkerFColor(nc - 1) Then
                            bNew = True
                        End If
                    End If
                    If bNew Or Not bMarker Then
                        bMarker = True
                        sb.AppendLine("MARKER|" & .SeriesMarkerSize(nc) & "|" & .SeriesMarker(nc))
                        If .SeriesMarkerColor(nc) < 0 Then
                            sb.AppendLine("LINESTYLE|5")
                            sb.AppendLine("LINEWIDTH|1")
                        Else
                            sb.AppendLine("LINESTYLE|0")
                            sb.AppendLine("LINEWIDTH|" & .SeriesMarkerWidth(nc))
                            sb.AppendLine("LINECOLOR|" & ColorText(.SeriesMarkerColor(nc), "|"))
                        End If
                        If .SeriesMarkerFColor(nc) < 0 Then
                            sb.AppendLine("FILLSTYLE|1")
                        Else
                            sb.AppendLine("FILLSTYLE|0")
                            sb.AppendLine("FILLCOLOR|" & ColorText(.SeriesMarkerFColor(nc), "|"))
                        End If
                    End If
                Else
                    If bMarker Then sb.AppendLine("MARKER|0")
                    bMarker = False
                End If
            End With
            ' Copies rows from the original grid until this series' line command is written. The
            ' first line row is taken and sets bFig; a second one steps i back and stops, leaving
            ' it for the next series. Other listed drawing rows are copied wherever they occur,
            ' and for the last series the loop runs to the end of the grid. Rows with other
            ' keywords, including style and MARKER rows, are dropped.
            With XSheet1
                bFig = False
                Do
                    i += 1
                    If i >= .RowCount Then Exit Do
                    s1 = If(XSheet1(i, 0), "").Trim().ToUpper()
                    ' Keywords are normalised by prefix, so every ARROW…, LTRB_… and TEXT… variant
                    ' matches its single case below.
                    If InStr(s1, "ARROW") = 1 Then s1 = "ARROW"
                    If InStr(s1, "LTRB_") = 1 Then s1 = "LTRB"
                    If InStr(s1, "TEXT") = 1 Then s1 = "TEXT"
                    Select Case s1
                        Case "LINE", "VLINE", "HLINE", "POLYLINE"
                            If bFig Then i -= 1 : Exit Do
                            ' Cells are joined with "|" here and split on "|" again below, so each
                            ' argument lands in its own cell. An empty cell ends the row's
                            ' arguments.
                            u = XSheet1(i, 0)
                            For j = 1 To .ColCount - 1
                                If String.IsNullOrEmpty(XSheet1(i, j)) Then Exit For
                                u = u & "|" & XSheet1(i, j)
                            Next
                            sb.AppendLine(u)
                            bFig = True
                        Case "ARC", "ARROW", "BOLD", "CHORD", "CIRCLE", "FILLALPHA", "FILLPITCH", "FILLWIDTH", "FONTNAME", "FONTSIZE", _
                             "GEOMETRICPEN", "GRADATIONMODE", "ITALIC", "LET", "LINEALPHA", "LINEPITCHMODE", "LTRB", "PIE", _
                             "POLYFILLMODE", "POLYGON", "ROUNDBOX", "TEXT", "UNDERLINE"
                            u = XSheet1(i, 0)
                            For j = 1 To .ColCount - 1
                                If String.IsNullOrEmpty(XSheet1(i, j)) Then Exit For
                                u = u & "|" & XSheet1(i, j)
                            Next
                            sb.AppendLine(u)
                    End Select
                Loop
            End With
        Next
        ' AppendLine ends every line with a line break, so the split leaves an empty last element
        ' and k equals the number of generated lines. Three lines give UBound 3, and rows 0–2 are
        ' written. The grid grows to k rows when needed but is never made smaller than its current
        ' row count.
        s = Split(sb.ToString(), vbCrLf)
        k = UBound(s)
        With XSheet1
            If k > .RowCount Then
                .Clear(k, .ColCount, False)
            Else
                .Clear(.RowCount, .ColCount, False)
            End If
            For i = 0 To k - 1
                ss = Split(s(i), "|")
                For j = 0 To UBound(ss)
                    XSheet1(i, j) = ss(j)
                Next
            Next
            .UpdateSheet()
        End With
    End Sub
End Class
