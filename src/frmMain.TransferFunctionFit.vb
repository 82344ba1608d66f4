' Builds a pair of magnitude and phase function plots from two selected line objects, with an
' optional third one, by passing their points to a fitting dialog and then turning the fitted
' expression into plottable function objects. AddFunc2 reads each object's data through
' GetDataFromObject and checks that the X values agree. It then shows frmTFFit, rewrites the
' user's expression so its result is named H, and appends Y=abs(H) for one curve and Y=arg(H) for
' the other. Each new function object gets a data-source child that copies the fitted points, and
' all of them are added to the page after SetUndo. Other handlers adjust object coordinates,
' report file and process memory details, enable File menu items according to the page contents,
' and paint checked toolbar buttons.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form


    '----------------------------
    '　　描画用テンプレート
    '----------------------------
    '                                EditFlagとは意味合いが異なることに注意


    '----------------------------
    '　　Func2の実行
    '----------------------------
    Private Sub AddFunc2(ByVal g1 As MfMake, ByVal g2 As MfMake,
                         Optional ByVal g3 As MfMake = Nothing)
        ' Each d1/d2/d3 group is filled by GetDataFromObject: x1..y2 later become range limits and
        ' text-box values, a..d go to SetDiagonal, and n, x and y hold the point count and
        ' coordinates.
        Dim d1x1 As Double, d1x2 As Double, d1y1 As Double, d1y2 As Double
        Dim d1LogX As Boolean, d1LogY As Boolean
        Dim d2x1 As Double, d2x2 As Double, d2y1 As Double, d2y2 As Double
        Dim d2LogX As Boolean, d2LogY As Boolean
        Dim d3x1 As Double, d3x2 As Double, d3y1 As Double, d3y2 As Double
        Dim d3LogX As Boolean, d3LogY As Boolean
        Dim d1a As Double, d1b As Double, d1c As Double, d1d As Double
        Dim d2a As Double, d2b As Double, d2c As Double, d2d As Double
        Dim d3a As Double, d3b As Double, d3c As Double, d3d As Double
        Dim d1n As Integer
        Dim d1x() As Double, d1y() As Double
        Dim d2n As Integer
        Dim d2x() As Double, d2y() As Double
        Dim d3n As Integer
        Dim d3x() As Double, d3y() As Double
        Dim msg1 As String
        Dim bi, n As Integer
        Dim gf1 As MfMake, gf2 As MfMake
        Dim tmpstr As String
        Dim strPair As Boolean
        Dim k1 As Integer
        Dim tmpx As String
        Dim f1 As MfMake, f2 As MfMake
        Dim frm As Form
        Dim mCode As DialogResult
        Dim b2LogX As Boolean, b2LogY As Boolean
        Dim b1LogX As Boolean, b1LogY As Boolean

        ' An object with fewer than two points ends the command without a message.
        GetDataFromObject(g1, d1x1, d1x2, d1LogX, d1y1, d1y2, d1LogY,
                          d1a, d1b, d1c, d1d, d1n, d1x, d1y, 1)
        If d1n < 2 Then Exit Sub

        GetDataFromObject(g2, d2x1, d2x2, d2LogX, d2y1, d2y2, d2LogY,
                          d2a, d2b, d2c, d2d, d2n, d2x, d2y, 2)
        If d2n < 2 Then Exit Sub

        ' When g3 is absent, d3n stays 0, which selects the two-object check below and SetData
        ' instead of SetData2.
        If Not g3 Is Nothing Then
            GetDataFromObject(g3, d3x1, d3x2, d3LogX, d3y1, d3y2, d3LogY,
                              d3a, d3b, d3c, d3d, d3n, d3x, d3y, 2)
            If d3n < 2 Then Exit Sub
        End If

        ' Only the shorter point count is used from here on, e.g. 120 and 100 points give d1n =
        ' 100.
        If d2n < d1n Then d1n = d2n

        If d3n = 0 Then
            For bi = 0 To d1n - 1
                ' X values are compared as a ratio on a log scale: 100 against 101 gives |ln
                ' 0.990| ≈ 0.00995 and passes, while 100 against 102 gives 0.0198 and stops the
                ' command.
                If Math.Abs(Math.Log(d1x(bi) / d2x(bi))) > 0.01 Then
                    msg1 = "2つの直線オブジェクトのX座標の値が一致しません。"
                    GMsgBox(msg1, MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                End If
            Next
        Else
            ' The third set may be longer than the common count, since its extra points are
            ' ignored, but it may not be shorter.
            If d3n < d1n Then
                msg1 = "コヒーレンスのデータ点数が一致しません。"
                GMsgBox(msg1, MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Sub
            End If
            For bi = 0 To d1n - 1
                If Math.Abs(Math.Log(d1x(bi) / d2x(bi))) > 0.01 Or
                    Math.Abs(Math.Log(d1x(bi) / d3x(bi))) > 0.01 Then
                    msg1 = "3つの直線オブジェクトのX座標の値が一致しません。"
                    GMsgBox(msg1, MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                End If
            Next
        End If


        '直線の属性が異なっていたら、警告を発する

        tmpstr = Nothing

        ' Only the first difference is named, in the order width, colour, style, and g3 is
        ' compared with g1 only when g1 and g2 match; Len(Nothing) is 0, so matching attributes
        ' skip the prompt.
        If g1.LineWidth <> g2.LineWidth Then
            tmpstr = "幅"
        ElseIf g1.LineColor <> g2.LineColor Then
            tmpstr = "色"
        ElseIf g1.LineStyle <> g2.LineStyle Then
            tmpstr = "スタイル"
        End If

        If Len(tmpstr) = 0 And g3 IsNot Nothing Then
            If g1.LineWidth <> g3.LineWidth Then
                tmpstr = "幅"
            ElseIf g1.LineColor <> g3.LineColor Then
                tmpstr = "色"
            ElseIf g1.LineStyle <> g3.LineStyle Then
                tmpstr = "スタイル"
            End If
        End If

        If Len(tmpstr) > 0 Then
            msg1 = "直線オブジェクトの" & tmpstr & "が異なります。続行しますか。"
            If GMsgBox(msg1, MsgBoxStyle.YesNo, "", Nothing, 0) <> vbYes Then Exit Sub
        End If

        ' gf1 and gf2 hold Single copies of the first d1n points and later become children of f1
        ' and f2, so each fitted curve carries the data it was fitted to.
        gf1 = New MfMake
        gf2 = New MfMake
        For bi = 0 To d1n - 1
            gf1.AddData(CSng(d1x(bi)), CSng(d1y(bi)))
            gf2.AddData(CSng(d2x(bi)), CSng(d2y(bi)))
        Next

        gf1.FigType = FigTypeConstants.FIG_DATASOURCE
        gf2.FigType = FigTypeConstants.FIG_DATASOURCE

        Application.DoEvents()

        f1 = New MfMake
        f2 = New MfMake


        frm = frmTFFit
        CenterAlign(frm, DLG_VERTPOS.DVP_Center)
        With frmTFFit
            ' The dialog gets the common X array, the Y values of g1 and g2, and the third
            ' object's Y values when one was given.
            If d3n = 0 Then
                .SetData(d1n, d1x, d1y, d2y)
            Else
                .SetData2(d1n, d1x, d1y, d2y, d3y)
            End If

            'displayを初期状態にセットする
            .cmdFit.Tag = ""
            ' The dialog's result boxes, tag and progress bar are cleared because frmTFFit is
            ' shown again on every call and would otherwise display the previous fit.
            For n = 0 To 9
                .txtParamResult(n).Text = ""
            Next n
            .ProgressBar1.Value = 0
            ' The range boxes are filled from the first object's limits only.
            .txtMinX.Text = CStr(CSng(d1x1))
            .txtMaxX.Text = CStr(CSng(d1x2))
            .txtMinY.Text = CStr(CSng(d1y1))
            .txtMaxY.Text = CStr(CSng(d1y2))


            mCode = .ShowDialog()

            ' ClearData runs before the result is checked, so it happens on both OK and cancel.
            .ClearData()
            Application.DoEvents()

            If mCode <> DialogResult.OK Then
                Exit Sub
            End If

            ' Styles are layered: the template first, then the active object's style with the
            ' template colour kept if chkAOStyle is checked, then the active object's colour if
            ' chkAOColor is checked; with both checked, the curves take both the active style and
            ' the active colour.
            CopyStyle(f1, MfTemplate)
            CopyStyle(f2, MfTemplate)

            If .chkAOStyle.Checked Then
                If MfActive IsNot Nothing Then
                    CopyStyle(f1, MfActive)
                    CopyStyle(f2, MfActive)
                    f1.LineColor = MfTemplate.LineColor
                    f2.LineColor = MfTemplate.LineColor
                End If
            End If

            If .chkAOColor.Checked Then
                If MfActive IsNot Nothing Then
                    f1.LineColor = MfActive.LineColor
                    f2.LineColor = MfActive.LineColor
                End If
            End If

            ' Both curves got the same style copies, so testing f1 alone decides for both; an
            ' invisible line would leave the new curves undrawn.
            If f1.LineStyle = LineStyleConstants.Invisible Then
                f1.LineStyle = LineStyleConstants.Solid
                f2.LineStyle = LineStyleConstants.Solid
            End If

            f1.FigType = FigTypeConstants.FIG_FUNC2
            ' The values are passed in the order a, c, b, d.
            f1.SetDiagonal(CSng(d1a), CSng(d1c), CSng(d1b), CSng(d1d), False)
            ' The parameter T runs over log10 of the first object's X limits with 200 points, and
            ' X=10^T below maps it back, so the points are evenly spaced on a log axis; limits 1
            ' and 1000 give T from 0 to 3.
            f1.MinStr = "log10(" & d1x1 & ")"
            f1.MaxStr = "log10(" & d1x2 & ")"
            f1.PointStr = "200"


            f2.FigType = FigTypeConstants.FIG_FUNC2
            f2.SetDiagonal(CSng(d2a), CSng(d2c), CSng(d2b), CSng(d2d), False)
            f2.MinStr = "log10(" & d1x1 & ")"
            f2.MaxStr = "log10(" & d1x2 & ")"
            f2.PointStr = "200"

            '関数 ----------------------------------------------------

            Dim bOverwriteFlag As Boolean
            ' The four blocks below rename the result variable of the dialog's expression to h or
            ' H so that it becomes the intermediate that abs(H) and arg(H) read. A y=, y =, Y= or
            ' Y = is replaced when it starts the text or follows a space or colon, e.g. "a=2:
            ' y=a*x" becomes "a=2: h=a*x". Only the unspaced forms set strPair.
            tmpx = .txtFunction.Text
            k1 = InStr(tmpx, "y=")
            If k1 = 1 Then
                tmpx = "h=" & Mid(tmpx, 3)
                bOverwriteFlag = True
                strPair = True
            End If
            k1 = 0
            Do
                k1 = InStr(k1 + 1, tmpx, "y=")
                If k1 = 0 Then Exit Do
                ' A match at position 1 was already replaced above, so every match found here has
                ' k1 ≥ 2 and a preceding character to test.
                tmpstr = Mid(tmpx, k1 - 1, 1)
                If tmpstr = " " Or tmpstr = ":" Then
                    ' The Mid statement overwrites the text in place with text of the same length,
                    ' so the search positions stay valid.
                    Mid(tmpx, k1, 2) = "h="
                    strPair = True
                    bOverwriteFlag = True
                End If
            Loop

            k1 = InStr(tmpx, "y =")
            If k1 = 1 Then
                tmpx = "h =" & Mid(tmpx, 4)
                bOverwriteFlag = True
            End If
            k1 = 0
            Do
                k1 = InStr(k1 + 1, tmpx, "y =")
                If k1 = 0 Then Exit Do
                tmpstr = Mid(tmpx, k1 - 1, 1)
                If tmpstr = " " Or tmpstr = ":" Then
                    Mid(tmpx, k1, 3) = "h ="
                    bOverwriteFlag = True
                End If
            Loop

            k1 = InStr(tmpx, "Y=")
            If k1 = 1 Then
                tmpx = "H=" & Mid(tmpx, 3)
                strPair = True
                bOverwriteFlag = True
            End If
            k1 = 0
            Do
                k1 = InStr(k1 + 1, tmpx, "Y=")
                If k1 = 0 Then Exit Do
                tmpstr = Mid(tmpx, k1 - 1, 1)
                If tmpstr = " " Or tmpstr = ":" Then
                    Mid(tmpx, k1, 2) = "H="
                    strPair = True
                    bOverwriteFlag = True
                End If
            Loop

            k1 = InStr(tmpx, "Y =")
            If k1 = 1 Then
                tmpx = "H =" & Mid(tmpx, 4)
                bOverwriteFlag = True
            End If
            k1 = 0
            Do
                k1 = InStr(k1 + 1, tmpx, "Y =")
                If k1 = 0 Then Exit Do
                tmpstr = Mid(tmpx, k1 - 1, 1)
                If tmpstr = " " Or tmpstr = ":" Then
                    Mid(tmpx, k1, 3) = "H ="
                    bOverwriteFlag = True
                End If
            Loop

            ' Without an explicit result, the whole text, or the part after the last colon, is
            ' taken as the expression: "P1*x" becomes "H=P1*x", and "a=2: a*x" becomes "a=2: H =
            ' a*x".
            If Not bOverwriteFlag Then
                k1 = InStrRev(tmpx, ":")
                If k1 = 0 Then
                    tmpx = "H=" & tmpx
                Else
                    tmpstr = Mid(tmpx, k1 + 1)
                    If Strings.Left(tmpstr, 1) = " " Then
                        tmpstr = " H =" & tmpstr
                    Else
                        tmpstr = "H=" & tmpstr
                    End If
                    tmpx = Strings.Left(tmpx, k1) & tmpstr
                End If
            End If

            '---------------------------------------------------------

            If strPair Then
                ' strPair selects compact or spaced text for the appended parts, matching the form
                ' the user wrote; f1 plots the magnitude and f2 the phase of the same H.
                f1.XFuncStr = "X=10^T"
                f2.XFuncStr = "X=10^T"
                f1.YFuncStr = tmpx & ":Y=abs(H)"
                f2.YFuncStr = tmpx & ":Y=arg(H)"
            Else
                f1.XFuncStr = "X = 10^T"
                f2.XFuncStr = "X = 10^T"
                f1.YFuncStr = tmpx & ": Y = abs(H)"
                f2.YFuncStr = tmpx & ": Y = arg(H)"
            End If


            ' Fitted values are listed as P1..Pn in braces, e.g. n = 2 with 1.5 and 0.2 gives
            ' "{P1=1.5:P2=0.2}". FitValue is indexed from 1 here, while chkFix below is indexed
            ' from 0.
            n = CInt2(.txtNumParam.Value)
            tmpstr = Nothing
            For bi = 1 To n
                tmpstr = tmpstr & "P" & bi & "=" & CStr(CSng(.FitValue(bi)))
                If bi < n Then tmpstr = tmpstr & ":"
            Next

            f1.LoopStr = "{" & tmpstr & "}"
            f2.LoopStr = "{" & tmpstr & "}"

            Dim sMsg As String
            sMsg = "【非線形最小二乗(Downhill Simplex法)】" & vbCrLf
            For bi = 1 To n
                Dim tmp As String
                tmp = "P" & bi
                ' Appending "、" to both sides makes the match whole-name, so a list containing
                ' "P10、" does not mark P1 as not used.
                If InStr(.ParamNotUsed & "、", tmp & "、") > 0 Then
                    sMsg = sMsg & tmp & " = not used" & vbCrLf
                Else
                    If .chkFix(bi - 1).Checked Then
                        sMsg = sMsg & tmp & " = " & CStr(CSng(.FitValue(bi))) & " (fixed)" & vbCrLf
                    Else
                        sMsg = sMsg & tmp & " = " & CStr(CSng(.FitValue(bi))) & vbCrLf
                    End If
                End If
            Next

            sMsg = sMsg & "最大近似点数 = " & .txtNumFit.Text & vbCrLf
            sMsg = sMsg & "評価式 = " & .txtResult.Text & vbCrLf
            sMsg = sMsg & "最小評価値 = " & CStr(CSng(.MinSS))

            f1.CommentStr = sMsg
            f2.CommentStr = sMsg

        End With

        'Log座標か、Linear座標かを識別する
        b1LogX = d1LogX
        b1LogY = d1LogY

        ' Each curve takes its own source object's limits and log flags, f1 from g1 and f2 from
        ' g2, and these must be set before FuncRange and CalcPoints run. For f2, ConvPi writes
        ' phase limits near multiples of π as pi expressions.
        With f1
            .LimX1Str = CStr(CSng(d1x1))
            .LimX2Str = CStr(CSng(d1x2))
            .LimY1Str = CStr(CSng(d1y1))
            .LimY2Str = CStr(CSng(d1y2))
            .LogX = b1LogX
            .LogY = b1LogY

            'XおよびY範囲を設定する
            .FuncRange()
            .CalcPoints(False)
        End With

        'Log座標か、Linear座標かを識別する
        b2LogX = d2LogX
        b2LogY = d2LogY

        'XおよびY範囲を設定する
        With f2
            .LimX1Str = CStr(CSng(d2x1))
            .LimX2Str = CStr(CSng(d2x2))
            .LimY1Str = ConvPi(d2y1)
            .LimY2Str = ConvPi(d2y2)
            .LogX = b2LogX
            .LogY = b2LogY

            'XおよびY範囲を設定する
            .FuncRange()
            .CalcPoints(False)
        End With

        ' Undo is recorded before any collection changes, so one undo removes all four new
        ' objects.
        SetUndo(Nothing)

        ' For each pair, the data child is added, linked to its parent function and placed in the
        ' parent's Children before the function object itself is added; the source objects are
        ' then deselected and f1 becomes active.
        AddMfItem(gf1)
        gf1.MfParent = f1
        f1.Children.Add(gf1, Nothing, Nothing, Nothing)
        AddMfItem(f1)

        f1.Selected = True
        g1.Selected = False

        AddMfItem(gf2)
        gf2.MfParent = f2
        f2.Children.Add(gf2, Nothing, Nothing, Nothing)
        AddMfItem(f2)

        f2.Selected = True
        g2.Selected = False

        If g3 IsNot Nothing Then
            g3.Selected = False
        End If

        SetMfActive(f1, True)

        Redraw(False)

        ' Marks the document as changed.
        bEditFlag = True

    End Sub

    '----------------------------
    '　　πをまじえて数値表示
    '----------------------------
    Function ConvPi(ByVal x As Double) As String
        ' The nearest multiple n of π is found by rounding |x|/π, and x is written with pi when it
        ' lies within π/1000 of that multiple. For example, -3.1416 gives "-pi", 6.2832 gives
        ' "2*pi", and 1.0 gives n = 1, misses the tolerance and prints "1".
        Dim s As String
        Dim n As Integer

        If x < 0 Then
            n = CInt2(Math.Round(-x / Math.PI))

            If Math.Abs(n * Math.PI + x) < Math.PI / 1000 Then
                If n = 1 Then
                    s = "-pi"
                Else
                    s = "-" & n & "*pi"
                End If

            Else
                s = CStr(CSng(x))

            End If

        ElseIf x > 0 Then
            n = CInt2(Math.Round(x / Math.PI))

            If Math.Abs(n * Math.PI - x) < Math.PI / 1000 Then
                If n = 1 Then
                    s = "pi"
                Else
                    s = n & "*pi"
                End If

            Else
                s = CStr(CSng(x))
            End If

        Else
            s = "0"
        End If

        ConvPi = s

    End Function

    '----------------------------
    '　　座標調整
    '----------------------------
    Private Sub MenuAdjustCoord_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuAdjustCoord.Click
        ' Because On Error Resume Next is active in this handler, an unhandled error inside
        ' DoMenuAdjustCoordinate returns here and EndMenu is still reached.
        StartMenuF2(sender, "")
        On Error Resume Next
        DoMenuAdjustCoordinate()
        EndMenu()
    End Sub

    Private Sub DoMenuAdjustCoordinate()
        Dim x As Single
        Dim sAdjustType As Integer
        Dim sDirectionType As Integer
        Dim g1 As MfMake
        Dim AA As Boolean

        Dim frm As Form
        frm = frmAdjust
        CenterAlign(frm, DLG_VERTPOS.DVP_Center)
        With frmAdjust
            If .ShowDialog(Me) = DialogResult.Cancel Then Exit Sub

            ' Val turns non-numeric text into 0. sAdjustType is 1 only when the start option is
            ' checked, and sDirectionType is 1 for X, 2 for Y and 0 otherwise.
            x = CSng(Val(.TextBox1.Text))
            If .optAdjustStart.Checked Then
                sAdjustType = 1
            End If

            If .optAdjustX.Checked Then
                sDirectionType = 1
            ElseIf .optAdjustY.Checked Then
                sDirectionType = 2
            End If

        End With

        AA = False

        ' With nothing selected and the user's confirmation, every object on the current page is
        ' adjusted, including child objects; otherwise only selected objects without a parent are
        ' adjusted.
        If Not AnySelection() Then
            If GMsgBox("このページのすべてのオブジェクトの座標を調整しますか。",
                       MsgBoxStyle.OkCancel, "", Nothing, 0) = vbCancel Then Exit Sub
            AA = True
        End If

        SetUndo(Nothing)

        For Each g1 In MfCollection(MfPage)
            If (g1.NoParent And g1.Selected) Or AA Then
                g1.AdjustCoordinate(x, sAdjustType, sDirectionType)
            End If
        Next

        Redraw(False)

    End Sub

    '----------------------------
    '　　情報の表示
    '----------------------------

    Private Function InBytes(ByVal dl As Long) As String
        ' The thresholds are decimal but the divisor is 1024. For example, 1500 is shown as
        ' CInt2(1.46) K plus the exact "1,500" bytes, and 999 is shown as plain bytes.
        Dim s As String
        If dl < 1000 Then
            s = CStr(dl) & "バイト"
        ElseIf dl < 1000000 Then
            s = CInt2(dl / 1024) & "Kバイト（" & Format(dl, "###,###") & "バイト)"
        Else
            s = Format(CInt2(dl / 1024 / 1024), "###,###,###") & "Mバイト（" &
                Format(dl, "###,###,###,###,###") & "バイト）"
        End If
        InBytes = s
    End Function

    Private Sub MenuProperty_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuProperty.Click

        On Error Resume Next
        Dim n As Integer
        Dim m As Integer
        Dim pagemax As Integer
        Dim i As Integer
        Dim s As String
        Dim s1 As String
        Dim s2 As String
        Dim fil As String
        Dim dataFile As String
        Dim fileSize As Long
        Dim fi As System.IO.FileInfo
        Dim t1 As String
        Dim t3 As String

        ' Object counts are summed over pages 0 through MfPageMax inclusive.
        pagemax = MfPageMax

        For i = 0 To pagemax
            n = n + MfCollection(i).Count()
        Next
        m = MfPicCollection.Count()

        If Len(pubCommonFileName) > 0 Then
            ' With no separator in the file name, the current directory is shown, with a trailing
            ' backslash removed unless it is a root of three characters or fewer. A separator at
            ' position 3 or less is kept, so "C:\a.mfx" shows "C:\" and "C:\dir\a.mfx" shows
            ' "C:\dir".
            i = InStrRev(pubCommonFileName, IO.Path.DirectorySeparatorChar)
            If i = 0 Then
                s = FileIO.FileSystem.CurrentDirectory
                If Len(s) > 3 Then
                    If Strings.Right(s, 1) = "\" Then
                        s = Strings.Left(s, Len(s) - 1)
                    End If
                End If
            Else
                If i > 3 Then
                    s = Strings.Left(pubCommonFileName, i - 1)
                Else
                    s = Strings.Left(pubCommonFileName, i)
                End If
            End If

            fi = FileIO.FileSystem.GetFileInfo(pubCommonFileName)
            s1 = Format(fi.CreationTime, "yyyy/MM/dd   HH:mm:ss")
            t1 = Format(fi.LastAccessTime, "yyyy/MM/dd   HH:mm:ss")
            t3 = Format(fi.LastWriteTime, "yyyy/MM/dd   HH:mm:ss")
            fileSize = FileLen(pubCommonFileName)
            s2 = InBytes(fileSize)
            fil = "ファイル名:<LTEXT 14>" & GetTitle(pubCommonFileName) &
                  "<BR>場所:<LTEXT 14>" & s &
                  "<BR>作成日時:<LTEXT 14>" & s1 &
                  "<BR>更新日時:<LTEXT 14>" & t3
            fil = fil & "<BR>サイズ:<LTEXT 14>" & s2 &
                  "<BR>オブジェクトの数:<LTEXT 14>" & n

            'バイナリデータファイルの存在を確認する
            If Strings.Right(LCase(pubCommonFileName), 4) = ".mfx" Then
                ' The companion file name replaces the last three characters of ".mfx" with "mfd";
                ' it is assumed to share the main file's directory, so s is reused.
                dataFile = Strings.Left(pubCommonFileName, Len(pubCommonFileName) - 3) & "mfd"
                If System.IO.File.Exists(dataFile) Then
                    fi = FileIO.FileSystem.GetFileInfo(dataFile)
                    s1 = Format(fi.CreationTime, "yyyy/MM/dd   HH:mm:ss")
                    t1 = Format(fi.LastAccessTime, "yyyy/MM/dd   HH:mm:ss")
                    t3 = Format(fi.LastWriteTime, "yyyy/MM/dd   HH:mm:ss")
                    fileSize = FileLen(dataFile)
                    s2 = InBytes(fileSize)

                    fil = fil & "<BR><BR>ファイル名:<LTEXT 14>" & GetTitle(dataFile) &
                          "<BR>場所:<LTEXT 14>" & s &
                          "<BR>作成日時:<LTEXT 14>" & s1 &
                          "<BR>更新日時:<LTEXT 14>" & t3
                    fil = fil & "<BR>サイズ:<LTEXT 14>" & s2 &
                          "<BR>ピクチャーの数:<LTEXT 14>" & m
                End If
            End If

        Else
            fil = "ファイル名:<LTEXT 14>保存されていません。" &
                  "<BR>オブジェクトの数:<LTEXT 14>" & n &
                  "<BR>ピクチャーの数:<LTEXT 14>" & m

        End If

        ' The page is redrawn before nRedrawTick is read, so the reported time is for a fresh draw
        ' of the current page.
        Redraw(False)
        fil = fil & "<BR><BR>現在のページの描画に要した時間: " _
              & nRedrawTick & " ms"

        Using p1 As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
            '起動中のプロセスの情報を更新する
            p1.Refresh()

            fil = fil & "<BR><BR>非共有メモリ:<LTEXT 20>" & InBytes(p1.PrivateMemorySize64)
            fil = fil & "<BR>プロセスの物理メモリ:<LTEXT 20>" & InBytes(p1.WorkingSet64)
            fil = fil & "<BR>プロセスの仮想メモリ:<LTEXT 20>" & InBytes(p1.VirtualMemorySize64)
            p1.Close()
        End Using

        frmMsgBox.Alpha(False)
        GMsgBox(fil, MsgBoxStyle.OkOnly, "", Nothing, 0)
        frmMsgBox.Alpha(True)

    End Sub

    '----------------------------
    '　　「ファイル」ドロップダウンが閉じられる
    '----------------------------
    Private Sub MenuFile_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuFile.DropDownClosed

        Dim xp As ToolStripItem

        ' The TypeOf test skips separators and other non-menu entries.
        For Each xp In MenuFile.DropDownItems
            '　(これをしていないと、最後のファイル名で使えなくなってしまう)
            If TypeOf xp Is ToolStripMenuItem Then
                xp.Enabled = True
            End If
        Next

    End Sub

    '----------------------------
    '　　「ファイル」ドロップダウンが開けられる
    '----------------------------
    Private Sub MenuFile_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuFile.DropDownOpening

        Dim b, bp As Boolean

        ' An unfinished drawing is ended as if the canvas were double-clicked, and the pointer
        ' tool is selected before the item states are computed.
        If bDrawFlag Then
            picCanvas_DoubleClick(picCanvas, New System.EventArgs)
        End If

        FigTypeTask(FigTypeConstants.FIG_POINTER)

        b = MfCollection(MfPage).Count() > 0      'ページ内の総オブジェクト数
        bp = MfActive IsNot Nothing              '対象オブジェクト数

        ' Whole-page save items need at least one object on the current page, while the "_Objects"
        ' variants need an active object.
        MenuSaveMetafile.Enabled = b
        MenuSaveMetafile_Objects.Enabled = bp
        MenuSaveBitmap.Enabled = b
        MenuSaveBitmap_Objects.Enabled = bp
        MenuSaveEPS.Enabled = b
        MenuSaveEPS_Objects.Enabled = bp


        MenuBkgPicture_Clear.Enabled = (imgBackground IsNot Nothing)
        MenuBkgPicture_Invisible.Enabled = (imgBackground IsNot Nothing)
        MenuBkgPicture_PosSize.Enabled = (imgBackground IsNot Nothing)

        ' Save depends only on bPreventOverwrite, while Save As and Print need an object on some
        ' page.
        bp = IsNeedSave()
        MenuSave.Enabled = Not (bPreventOverwrite)
        MenuSaveAs.Enabled = bp
        MenuPrint.Enabled = bp

    End Sub

    '----------------------------
    '　　保存の必要があれば、Trueを返す
    '----------------------------
    Private Function IsNeedSave() As Boolean
        ' Returns at the first page with an object, so an empty document returns False.
        Dim i As Integer
        Dim pagemax As Integer

        pagemax = MfPageMax
        For i = 0 To pagemax
            If MfCollection(i).Count() > 0 Then
                Return True
            End If
        Next
        Return False

    End Function

    Private Sub btnGridAlign_Paint(ByVal sender As Object,
                                   ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles btnGridAlign.Paint, btnStartEnd.Paint, btnBold.Paint, btnItalic.Paint

        Dim ts As ToolStripButton

        ' Only checked buttons get the extra drawing from ToolButtonCheck; this handler differs
        ' from btnPointer_Paint only in the last two arguments, 5 and 4 here against 4 and 4.
        ts = CType(sender, ToolStripButton)
        If ts.Checked Then
            ToolButtonCheck(sender, e.Graphics, e.ClipRectangle, 5, 4)
        End If

    End Sub

    Private Sub btnPointer_Paint(ByVal sender As Object,
                                 ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles btnPointer.Paint, btnCurve.Paint, btnLine.Paint, btnVertexAdd.Paint,
                btnVertexBind.Paint, btnVertexDivide.Paint, btnVertexRemove.Paint,
                btnFundamental.Paint, btnFunc1.Paint, btnFunc2.Paint,
                btnCtrlLock.Paint, btnPasteData.Paint
        Dim ts As ToolStripButton

        ts = CType(sender, ToolStripButton)
        If ts.Checked Then
            ToolButtonCheck(sender, e.Graphics, e.ClipRectangle, 4, 4)
        End If

    End Sub

    Private Sub btnArrow_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnArrow.Click
        SetArrow()
    End Sub

End Class
