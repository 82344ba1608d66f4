' Menu handlers on the main form that repaste a selected figure's picture, regroup objects using a
' recorded position-and-size rectangle, and draw lines, circles, boxes and box plots on a selected
' axis group from typed comma lists. The axis commands turn the typed numbers into text drawing
' commands joined by "<BR>" and store them in a new "draw" group's CommentStr. They also copy the
' axis's limits and log flags so UpdateDrawPlot can render the commands in the axis's coordinates.
' Each editing path calls SetUndo before it changes any object and ends with Redraw. The
' canvas-trim items only forward fixed codes to DoMenuCanvasTrimming.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    'まだ書き込まれていない変更があるかどうか

    'テンプレートとなるオブジェクト

    '位置とサイズパック

    Private Sub PasteBitmap()
        ' With Resume Next, a failing call such as an unknown picture name does not abort the sub;
        ' execution continues at the next line.
        On Error Resume Next
        If MfActive Is Nothing Then Exit Sub
        Dim mf As MfMake = Nothing

        ' A plain group (empty FundType) with exactly one child is unwrapped so the paste reaches
        ' that child, which is the shape DoMenuGroupApplyBorder builds around a single fundamental
        ' figure.
        If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
            If MfActive.FundType = "" Then
                If MfActive.ChildrenCount = 1 Then
                    mf = MfActive.Children(1)
                End If
            End If
        End If
        If mf Is Nothing Then mf = MfActive

        ' Only a fundamental figure that already has a picture can be repasted, and below its
        ' current picture must be a bitmap for this command.
        If mf.FigType <> FigTypeConstants.FIG_FUNDAMENTAL Then Exit Sub
        If Len(mf.PictureName) = 0 Then Exit Sub

        Dim pic As MfPicture = MfPicCollection.Item(mf.PictureName)
        If pic.IsBitmap Then
            With frmFund
                ' PictureName is cleared before PicLoad so the check afterwards can tell whether a
                ' new picture was produced; if it stays empty, undo is not recorded and the figure
                ' keeps its old picture.
                .PasteFirstTime()
                .PictureName = ""
                .PicLoad(FrmFundPictypeConstants.PICTYPE_BITMAP)
                If Len(.PictureName) > 0 Then
                    Call SetUndo(Nothing)
                    mf.PictureName = .PictureName
                    Redraw(False)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same flow as PasteBitmap for metafiles, but there is no PasteFirstTime call and no
    ''' unwrapping of a single-child group, so the active object itself must be the fundamental
    ''' figure.
    ''' </summary>
    Private Sub PasteMetafile()
        On Error Resume Next
        If MfActive Is Nothing Then Exit Sub
        If MfActive.FigType <> FigTypeConstants.FIG_FUNDAMENTAL Then Exit Sub
        If Len(MfActive.PictureName) = 0 Then Exit Sub

        Dim pic As MfPicture = MfPicCollection.Item(MfActive.PictureName)
        If pic.IsMetafile Then
            With frmFund
                .PictureName = ""
                .PicLoad(FrmFundPictypeConstants.PICTYPE_METAFILE)
                If Len(.PictureName) > 0 Then
                    Call SetUndo(Nothing)
                    MfActive.PictureName = .PictureName
                    Redraw(False)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' The title is taken from the clicked item before error trapping starts; EndMenu still runs
    ''' when the worker fails, because Resume Next continues past the error.
    ''' </summary>
    Private Sub MenuGroup_ApplyBorder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuGroup_ApplyBorder.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        DoMenuGroupApplyBorder()
        EndMenu()
    End Sub

    ''' <summary>
    ''' mfNew ends up as a new group, an existing plain group, or a new wrapper group; if none
    ''' applies it stays Nothing and only the help message is shown.
    ''' </summary>
    Private Sub DoMenuGroupApplyBorder()
        '「位置とサイズを記録メニューで記録した」位置とサイズを境界長方形として、オブジェクトをグループ化する。
        Dim mfNew As MfMake
        ' A recorded width or height of zero disables the whole command, because the rectangle
        ' written below would have no area.
        If vPosSizeWidth <> 0 And vPosSizeHeight <> 0 Then
            If CanMakeGroup() Then
                'グルーピングできる場合
                Call SetUndo(Nothing)
                ' The bounds passed to MakeGroup do not matter, because the recorded rectangle
                ' overwrites the group's points below.
                mfNew = MakeGroup(1, 1, 1, 1, True)
            ElseIf Not MfActive Is Nothing Then
                '既存のグループに対する場合
                If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
                    ' Typed groups such as an axis are left alone, so mfNew stays Nothing and the
                    ' message appears instead.
                    If MfActive.FundType = "" Then
                        Call SetUndo(Nothing)
                        mfNew = MfActive
                    End If
                Else
                    '基本図形の場合、その親としてグループを作成し、
                    'その中に格納する。フレームなどを確実に
                    'メタファイルに含めるための方策。
                    Call SetUndo(Nothing)
                    RemoveMfItem(MfActive, False)
                    AddMfItem(MfActive)
                    mfNew = New MfMake
                    Call CopyStyle(mfNew, MfTemplate)
                    With mfNew
                        .FigType = FigTypeConstants.FIG_GROUP
                        .FundType = ""
                        ' The link is set both ways: the group lists the figure in Children and
                        ' the figure's MfParent points back to the group.
                        .Children.Add(MfActive, Nothing, Nothing, Nothing)
                        MfActive.MfParent = mfNew
                        AddMfItem(mfNew)
                        SetMfActive(mfNew, True)
                    End With
                End If
            End If
        End If

        If mfNew Is Nothing Then
            frmMsgBox.SetHtmlHelp("grouping#applyborder")
            GMsgBox("このコマンドは、[移動]メニューの[位置とサイズの記録]で記録した位置とサイズを境界長方形として、オブジェクトをグループ化します。<BR 2>既存のグループに適用したときは、記録した位置とサイズに合わせてグループの境界長方形を変更します。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        ' The four points run round the recorded rectangle; for Left 10, Top 20, Width 30, Height
        ' 40 they are (10,60), (40,60), (40,20), (10,20). CalcPoints then rebuilds the group's
        ' derived data from them.
        With mfNew
            Call .ClearData()
            Call .AddData(vPosSizeLeft, vPosSizeTop + vPosSizeHeight)
            Call .AddData(vPosSizeLeft + vPosSizeWidth, vPosSizeTop + vPosSizeHeight)
            Call .AddData(vPosSizeLeft + vPosSizeWidth, vPosSizeTop)
            Call .AddData(vPosSizeLeft, vPosSizeTop)
            Call .CalcPoints(False)
        End With

        '変更ありとする
        bEditFlag = True
        Call Redraw(False)
    End Sub

    ''' <summary>
    ''' The title comes from MenuPutOnAxis rather than the sender, and it is cleared directly here
    ''' instead of through EndMenu.
    ''' </summary>
    Private Sub MenuLineOnAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuLineOnAxis.Click
        pubDialogTitle = GetMenuName(MenuPutOnAxis)
        Call DoMenuLineOnAxis()
        pubDialogTitle = ""
    End Sub

    ''' <summary>
    ''' These hold the last accepted input for each axis command and are passed back as the dialog's
    ''' initial text; when empty, each command substitutes its own default.
    ''' </summary>
    Private sPutCircOnAxis As String
    Private sPutLineOnAxis As String

    ''' <summary>
    ''' Builds a circle and optional error bars around one point on the selected axis, stored as
    ''' drawing commands in a new draw group.
    ''' </summary>
    Private Sub DoMenuPutOnAxis()
        Dim s1 As String
        Dim i As Integer
        Dim bNotAxis As Boolean
        On Error Resume Next

        ' The selection must be a group whose FundType is "axis"; anything else, including no
        ' selection, only shows the help message.
        If MfActive Is Nothing Then
            bNotAxis = True
        ElseIf MfActive.FigType <> FigTypeConstants.FIG_GROUP Or MfActive.FundType <> "axis" Then
            bNotAxis = True
        End If

        If bNotAxis Then
            frmMsgBox.SetHtmlHelp("circonaxis#circ")
            GMsgBox("このコマンドは座標軸オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        If Len(sPutCircOnAxis) = 0 Then sPutCircOnAxis = "70,50,10"

        frmInput.SetHtmlHelp("circonaxis#circ")
        s1 = GInputBox(Nothing, _
            "円（基本図形オブジェクト）を配置する中心座標(X,Y)をカンマで区切って入力してください。" & _
            "<BR>円のサイズ（ピクセル単位）を第3引数で指定できます。" & _
            "<BR>また、第4引数にX誤差、第5引数にY誤差を指定すると、中心座標から±X誤差と±Y誤差の直線を表示できます。" & _
            "<BR 2>＜例＞<BR>70,50,10<LTEXT 10>座標(70,50)を中心にサイズ10の点を配置" & _
            "<BR>70,50,0,8,6<LTEXT 10>座標(70,50)を中心に円を描かずに" & _
            "<BR><LTEXT 10>±8のX誤差、±6のY誤差を表示", _
            "座標軸上に円を配置", _
            sPutCircOnAxis, "", "", False)
        s1 = Narrow(s1)
        If Len(Trim(s1)) = 0 Then Exit Sub

        'コンマを探す
        i = InStr(s1, ",")
        Dim s() As String
        If i > 0 Then
            s = Split(s1, ",")
            i = UBound(s)
        End If
        If i < 1 Then
            GMsgBox("引数が正しく入力されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Sub
        End If
        ' The input is remembered only after it passes the comma check, so rejected text does not
        ' replace the default.
        sPutCircOnAxis = s1

        Dim x1 As String
        Dim y1 As String
        Dim r1 As String
        Dim dx As String
        Dim x2 As String
        Dim dy As String
        Dim y2 As String
        Dim rad As String
        Dim sCmd As String
        Dim inputstatus As Integer
        Dim inputstatusy As Integer
        Dim j As Integer

        x1 = s(0)
        y1 = s(1)

        ' The third field is the circle size in pixels, and it defaults to "10" when only X and Y
        ' are given.
        If i >= 2 Then
            r1 = s(2)
        Else
            r1 = "10"
        End If

        sCmd = ""
        ' The X error field takes four forms: "a(b)" gives +a and -b, "+a" only the plus side,
        ' "-b" only the minus side, and a plain value is used for both sides. For "+8(6)", dx
        ' becomes "8", x2 becomes "6" and inputstatus becomes 3.
        If i >= 3 Then
            s1 = Trim(s(3))
            If Len(s1) > 0 Then
                j = InStr(s1, "(")
                If j > 0 Then
                    If Microsoft.VisualBasic.Right(s1, 1) <> ")" Then
                        GMsgBox("X誤差が正しく入力されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Sub
                    End If
                    dx = Microsoft.VisualBasic.Left(s1, j - 1)
                    If Microsoft.VisualBasic.Left(dx, 1) = "+" Then
                        dx = Mid(dx, 2)
                    End If
                    ' The Mid length Len(s1)-j-1 takes exactly the text between "(" and the
                    ' closing ")". A leading "-" inside the parentheses is dropped because the
                    ' minus sign is added when the command is built.
                    x2 = Trim(Mid(s1, j + 1, Len(s1) - j - 1))
                    If Microsoft.VisualBasic.Left(x2, 1) = "-" Then
                        x2 = Mid(x2, 2)
                    End If
                    inputstatus = 3
                ElseIf Microsoft.VisualBasic.Left(s1, 1) = "+" Then
                    dx = Mid(s1, 2)
                    x2 = "0"
                    inputstatus = 1
                ElseIf Microsoft.VisualBasic.Left(s1, 1) = "-" Then
                    dx = "0"
                    x2 = Mid(s1, 2)
                    inputstatus = 2
                Else
                    dx = s1
                    x2 = s1
                    inputstatus = 3
                End If
            End If
        End If
        ' The Y error field is parsed the same way into dy, y2 and inputstatusy; an empty or
        ' absent field leaves its status at 0, so no line is drawn for that axis.
        If i >= 4 Then
            s1 = Trim(s(4))
            If Len(s1) > 0 Then
                j = InStr(s1, "(")
                If j > 0 Then
                    If Microsoft.VisualBasic.Right(s1, 1) <> ")" Then
                        GMsgBox("Y誤差が正しく入力されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Sub
                    End If
                    dy = Microsoft.VisualBasic.Left(s1, j - 1)
                    If Microsoft.VisualBasic.Left(dy, 1) = "+" Then
                        dy = Mid(dy, 2)
                    End If
                    y2 = Trim(Mid(s1, j + 1, Len(s1) - j - 1))
                    If Microsoft.VisualBasic.Left(y2, 1) = "-" Then
                        y2 = Mid(y2, 2)
                    End If
                    inputstatusy = 3
                ElseIf Microsoft.VisualBasic.Left(s1, 1) = "+" Then
                    dy = Mid(s1, 2)
                    y2 = "0"
                    inputstatusy = 1
                ElseIf Microsoft.VisualBasic.Left(s1, 1) = "-" Then
                    dy = "0"
                    y2 = Mid(s1, 2)
                    inputstatusy = 2
                Else
                    dy = s1
                    y2 = s1
                    inputstatusy = 3
                End If
            End If
        End If

        ' The optional sixth field is the arrow size; when it is positive, ARROWSTYLE and
        ' ARROWSIZE commands are placed before the lines.
        If i >= 5 Then
            s1 = Trim(s(5))
            rad = s1
        End If

        'log対応はしていない !!!!!!!!!!!!!!!!!!

        If Eval(rad).Real > 0 Then
            sCmd = sCmd & "ARROWSTYLE 6<BR>"
            sCmd = sCmd & "ARROWSIZE " & rad & "<BR>"
        End If

        ' The endpoints stay as text expressions for the drawing command to evaluate, not computed
        ' here: x1=70, y1=50, dx=8, x2=6 with status 3 yields "HLINE 70-6|70+8|50<BR>".
        Select Case inputstatus
            Case 1
                sCmd = sCmd & "HLINE " & x1 & "|" & x1 & "+" & dx & "|" & y1 & "<BR>"
            Case 2
                sCmd = sCmd & "HLINE " & x1 & "|" & x1 & "-" & x2 & "|" & y1 & "<BR>"
            Case 3
                sCmd = sCmd & "HLINE " & x1 & "-" & x2 & "|" & x1 & "+" & dx & "|" & y1 & "<BR>"
        End Select
        Select Case inputstatusy
            Case 1
                sCmd = sCmd & "VLINE " & x1 & "|" & y1 & "|" & y1 & "+" & dy & "<BR>"
            Case 2
                sCmd = sCmd & "VLINE " & x1 & "|" & y1 & "|" & y1 & "-" & y2 & "<BR>"
            Case 3
                sCmd = sCmd & "VLINE " & x1 & "|" & y1 & "-" & y2 & "|" & y1 & "+" & dy & "<BR>"
        End Select
        ' The circle is added only for a positive size, so "70,50,0,8,6" draws the two error lines
        ' alone.
        If Eval(r1).Real > 0 Then
            sCmd = sCmd & "CIRCLE " & x1 & "|" & y1 & "|" & r1 & "<BR>"
        End If

        ' An empty command list means size 0 and no error fields, which leaves nothing to draw.
        If Len(sCmd) = 0 Then
            GMsgBox("引数が正しく入力されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Sub
        End If

        Dim mfNew As MfMake

        ' The new group spans the axis's bounding box and copies its limit strings and log flags,
        ' so the command coordinates are read in the axis's data units.
        Call SetUndo(Nothing)
        mfNew = New MfMake
        Call CopyStyle(mfNew, MfTemplate)
        With mfNew
            .FigType = FigTypeConstants.FIG_GROUP
            .FundType = "draw"
            Call CopyStyle(mfNew, MfTemplate)
            .SetDiagonal(MfActive.MinX(), MfActive.MinY(), MfActive.MaxX(), MfActive.MaxY(), False)
            Call .CalcPoints(False)
            .LimX1Str = MfActive.LimX1Str : .LimY1Str = MfActive.LimY1Str
            .LimX2Str = MfActive.LimX2Str : .LimY2Str = MfActive.LimY2Str
            .LogX = MfActive.LogX : .LogY = MfActive.LogY
            .CommentStr = sCmd
        End With
        ' UpdateDrawPlot renders the stored commands, and the selection then moves from the axis
        ' to the new group.
        Call UpdateDrawPlot(mfNew, True)
        MfActive.Selected = False
        Call SetMfActive(mfNew, False)
        Call Redraw(False)
        bEditFlag = True
    End Sub

    ''' <summary>
    ''' Turns a comma list into lines, rectangles or box plots on the selected axis; a trailing B,
    ''' BP or BPH keyword picks the mode.
    ''' </summary>
    Private Sub DoMenuLineOnAxis()
        Dim s1 As String
        Dim i As Integer
        Dim bNotAxis As Boolean
        Dim bBox As Boolean
        Dim bBoxPlot As Boolean
        Dim bBoxPlotH As Boolean
        On Error Resume Next

        If MfActive Is Nothing Then
            bNotAxis = True
        ElseIf MfActive.FigType <> FigTypeConstants.FIG_GROUP Or MfActive.FundType <> "axis" Then
            bNotAxis = True
        End If

        If bNotAxis Then
            frmMsgBox.SetHtmlHelp("circonaxis#line")
            GMsgBox("このコマンドは座標軸オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        If Len(sPutLineOnAxis) = 0 Then sPutLineOnAxis = "20,20,80,80"

        frmInput.SetHtmlHelp("circonaxis#line")
        s1 = GInputBox(Nothing, _
            "直線オブジェクトの始点座標(X1,Y1)と終点座標(X2,Y2)をカンマで区切って入力してください。" & _
            "<BR>複数の直線を描くには、必要な数だけ始点座標と終点座標をカンマで続けて入力してください。" & _
            "<BR>「X1,Y1,X2,Y2,B」で長方形を描きます。" & _
            "<BR>「X1,X2,Y1,Y2,Y3,Y4,Y5,BP」で箱ひげ図を描きます。" & _
            "<BR>「X1,X2,X3,X4,X5,Y1,Y2,BPH」で横向きの箱ひげ図を描きます。", _
            "座標軸上に直線/長方形を配置", _
            sPutLineOnAxis, "", "", False)
        s1 = Narrow(s1)
        If Len(s1) = 0 Then Exit Sub

        Dim s1b As String

        ' The raw text, including any keyword, is kept in s1b because that is what gets remembered
        ' as the next default.
        s1b = s1
        ' Each keyword must be preceded by a comma, which is removed together with it:
        ' "20,20,80,80,B" leaves "20,20,80,80" with bBox set. Input ending in "BPH" does not end
        ' in "BP", so the checks do not overlap.
        If UCase(Microsoft.VisualBasic.Right(s1, 2)) = "BP" Then
            s1 = Trim(Microsoft.VisualBasic.Left(s1, Len(s1) - 2))
            If Microsoft.VisualBasic.Right(s1, 1) <> "," Then GMsgBox("コマンドBPの前にカンマが必要です。", MsgBoxStyle.Information, "", Nothing, 0) : Exit Sub
            s1 = Microsoft.VisualBasic.Left(s1, Len(s1) - 1)
            bBoxPlot = True
        End If
        If UCase(Microsoft.VisualBasic.Right(s1, 3)) = "BPH" Then
            s1 = Trim(Microsoft.VisualBasic.Left(s1, Len(s1) - 3))
            If Microsoft.VisualBasic.Right(s1, 1) <> "," Then GMsgBox("コマンドBPHの前にカンマが必要です。", MsgBoxStyle.Information, "", Nothing, 0) : Exit Sub
            s1 = Microsoft.VisualBasic.Left(s1, Len(s1) - 1)
            bBoxPlotH = True
        End If
        If UCase(Microsoft.VisualBasic.Right(s1, 1)) = "B" Then
            s1 = Trim(Microsoft.VisualBasic.Left(s1, Len(s1) - 1))
            If Microsoft.VisualBasic.Right(s1, 1) <> "," Then GMsgBox("コマンドBの前にカンマが必要です。", MsgBoxStyle.Information, "", Nothing, 0) : Exit Sub
            s1 = Microsoft.VisualBasic.Left(s1, Len(s1) - 1)
            bBox = True
        End If

        'コンマを探す
        i = InStr(s1, ",")
        Dim s() As String
        If i > 0 Then
            s = Split(s1, ",")
            i = UBound(s) + 1
        End If
        If i < 4 Then
            GMsgBox("直線の始点と終点の座標が正しく入力されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Sub
        End If
        sPutLineOnAxis = s1b

        Dim j As Integer

        s1 = ""
        If bBox Then
            ' Each group of four fields is a left, top, right, bottom box; leftover fields are
            ' ignored, so six fields give one box.
            For j = 0 To i - 4 Step 4
                s1 = s1 & "LTRB_BOX " & s(j) & "|" & s(j + 1) & "|" & s(j + 2) & "|" & s(j + 3) & "<BR>"
            Next
        ElseIf bBoxPlot Then
            ' Each group of seven fields is X left, X right, Y min, Q1, median, Q3, Y max. The
            ' VLINE draws both whiskers at the middle X, from min to Q1 and from Q3 to max; the
            ' POLYGON spans Q1 to Q3; the HLINE marks the median.
            If i Mod 7 = 0 Then
                For j = 0 To i - 7 Step 7
                    s1 = s1 & "VLINE " & "0.5*(" & s(j) & "+" & s(j + 1) & ")|" & s(j + 2) & "|" & s(j + 3) & "|0.5*(" & s(j) & "+" & s(j + 1) & ")|" & s(j + 5) & "|" & s(j + 6) & "<BR>"
                    s1 = s1 & "POLYGON " & s(j) & "|" & s(j + 3) & "|" & s(j + 1) & "|" & s(j + 3) & "|" & s(j + 1) & "|" & s(j + 5) & "|" & s(j) & "|" & s(j + 5) & "<BR>"
                    s1 = s1 & "HLINE " & s(j) & "|" & s(j + 1) & "|" & s(j + 4) & "<BR>"
                Next
            ElseIf i = 10 Then
                s1 = s1 & "HLINE " & s(0) & "|" & s(4) & "|" & s(7) & "<BR>"
                s1 = s1 & "VLINE " & s(2) & "|" & s(5) & "|" & s(9) & "<BR>"
                s1 = s1 & "POLYGON " & s(1) & "|" & s(6) & "|" & s(3) & "|" & s(6) & "|" & s(3) & "|" & s(8) & "|" & s(1) & "|" & s(8) & "<BR>"
            Else
                GMsgBox("箱ひげ図を描くには、Xの最小値(グラフの左端)、最大値(グラフの右端)、Yの最小値、第1四分点、中央値、第3四分点、最大値をカンマで区切って入力してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
        ElseIf bBoxPlotH Then
            ' Each group of seven fields is X min, Q1, median, Q3, X max, Y bottom, Y top. The
            ' HLINE draws both whiskers at the middle Y, the LINEC outlines the box from Q1 to Q3,
            ' and the VLINE marks the median.
            If i Mod 7 = 0 Then
                For j = 0 To i - 7 Step 7
                    s1 = s1 & "HLINE " & s(j) & "|" & s(j + 1) & "|0.5*(" & s(j + 5) & "+" & s(j + 6) & ")|" & s(j + 3) & "|" & s(j + 4) & "|0.5*(" & s(j + 5) & "+" & s(j + 6) & ")<BR>"
                    s1 = s1 & "LINEC " & s(j + 1) & "|" & s(j + 5) & "|" & s(j + 3) & "|" & s(j + 5) & "|" & s(j + 3) & "|" & s(j + 6) & "|" & s(j + 1) & "|" & s(j + 6) & "<BR>"
                    s1 = s1 & "VLINE " & s(j + 2) & "|" & s(j + 5) & "|" & s(j + 6) & "<BR>"
                Next
            Else
                GMsgBox("横方向の箱ひげ図を描くには、Xの最小値、第1四分点、中央値、第3四分点、最大値、Yの最小値(グラフの下端)、最大値(グラフの上端)をカンマで区切って入力してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
        Else
            ' In plain mode each group of four fields is one line from (X1,Y1) to (X2,Y2); a
            ' trailing partial group is ignored.
            For j = 0 To i - 4 Step 4
                s1 = s1 & "LINE " & s(j) & "|" & s(j + 1) & "|" & s(j + 2) & "|" & s(j + 3) & "<BR>"
            Next
        End If
        If Len(s1) = 0 Then
            GMsgBox("引数が正しく入力されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0) : Exit Sub
        End If

        Dim mfNew As MfMake

        ' The group is built as in DoMenuPutOnAxis so that the commands use the axis's limits and
        ' log settings.
        SetUndo(Nothing)
        mfNew = New MfMake
        Call CopyStyle(mfNew, MfTemplate)
        With mfNew
            .FigType = FigTypeConstants.FIG_GROUP
            .FundType = "draw"
            .SetDiagonal(MfActive.MinX(), MfActive.MinY(), MfActive.MaxX(), MfActive.MaxY(), False)
            Call .CalcPoints(False)
            .LimX1Str = MfActive.LimX1Str : .LimY1Str = MfActive.LimY1Str
            .LimX2Str = MfActive.LimX2Str : .LimY2Str = MfActive.LimY2Str
            .LogX = MfActive.LogX : .LogY = MfActive.LogY
            .CommentStr = s1
        End With
        Call UpdateDrawPlot(mfNew, True)
        MfActive.Selected = False
        Call SetMfActive(mfNew, False)
        bEditFlag = True
        Call Redraw(False)
    End Sub

    ''' <summary>
    ''' Items one to eight pass codes 0 to 7, and item nine passes 9, so code 8 is never sent from
    ''' this menu.
    ''' </summary>
    Private Sub MenuCanvasTrim1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim1.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(0)
        Call EndMenu()
    End Sub

    Private Sub MenuCanvasTrim2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim2.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(1)
        Call EndMenu()
    End Sub

    Private Sub MenuCanvasTrim3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim3.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(2)
        Call EndMenu()
    End Sub

    Private Sub MenuCanvasTrim4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim4.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(3)
        Call EndMenu()
    End Sub
    Private Sub MenuCanvasTrim5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim5.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(4)
        Call EndMenu()
    End Sub
    Private Sub MenuCanvasTrim6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim6.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(5)
        Call EndMenu()
    End Sub
    Private Sub MenuCanvasTrim7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim7.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(6)
        Call EndMenu()
    End Sub
    Private Sub MenuCanvasTrim8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim8.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(7)
        Call EndMenu()
    End Sub
    Private Sub MenuCanvasTrim9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim9.Click
        pubDialogTitle = GetMenuName(sender)
        On Error Resume Next
        Call DoMenuCanvasTrimming(9)
        Call EndMenu()
    End Sub

    Private Sub MenuCanvasTrim_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCanvasTrim.DropDownOpening
        ' The ninth item is available only while there is a trimming to undo.
        MenuCanvasTrim9.Enabled = bTrimUndo
    End Sub

End Class
