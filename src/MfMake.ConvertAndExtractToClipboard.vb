' Turns curve, function and fundamental figures into plain line figures or groups of lines, remaps
' a line's stored vertices from one axis mapping to another (linear or logarithmic), and copies
' vertex data to the clipboard as tab-separated text. ConvertToLine dispatches on FigType.
' Fundamentals go to FundamentalToLineObject. Curves and functions go through
' FunctionToLineObject, which cuts the computed points zpx/zpy into separate lines wherever a
' point repeats. MapData2 and ExtractToCB read the stored vertices dx/dy (dn of them) and walk
' Children when the figure is a group. Two predicates at the end report which FigType values can
' be converted or saved.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Friend Class MfMake
    '↓FundamentalとGroupで使う
    '↓Lineのときに使用する頂点リスト(Single型)
    '↓Curve,Functionのときに使用する頂点リスト(Single型)

    '*********************************************************************
    '＊機能　　：曲線・関数オブジェクトの頂点から直線オブジェクトを作り、
    '＊　　　　：1つなら自分を直線オブジェクトに、複数ならグループにする
    '*********************************************************************
    Private Function FunctionToLineObject() As Boolean
        ' cnt is the number of computed points taken from zn; tmpx/tmpy keep a private copy of
        ' them while Me is reshaped below.
        Dim LineObjs As MfPageObj
        Dim NewObj As MfMake
        Dim i As Integer
        Dim cnt As Integer
        Dim tmpx() As Single
        Dim tmpy() As Single
        ' A data-source figure is left untouched and the function returns its default False; every
        ' other type is converted and returns True. The points are copied at 4 bytes per Single
        ' element, cnt elements per array.
        If FigType <> FigTypeConstants.FIG_DATASOURCE Then
            LineObjs = New MfPageObj
            cnt = zn
            ReDim tmpx(cnt - 1)
            ReDim tmpy(cnt - 1)
            RtlMoveMemorySS(tmpx(0), zpx(0), 4 * cnt)
            RtlMoveMemorySS(tmpy(0), zpy(0), 4 * cnt)
            ' Me is the template that CopyObject copies into every new line below, so its vector,
            ' formula and range settings are reset first and PointStr is set to "200".
            UseVector = VectorStyleConstants.VECTOR_NONE
            StartVector = 0
            StartVecLength = 0
            EndVector = 0
            EndVecLength = 0
            FundType = vbNullString
            MinStr = vbNullString
            MaxStr = vbNullString
            XFuncStr = vbNullString
            YFuncStr = vbNullString
            PointStr = "200"
            LimX1Str = vbNullString
            LimX2Str = vbNullString
            LimY1Str = vbNullString
            LimY2Str = vbNullString
            AutoRange = False
            IsLooped = False
            i = 0
            ' Each pass of the outer loop builds one line. A point equal to its successor marks a
            ' break: the point is kept, the duplicate is skipped (i advances by 2), and the next
            ' line starts after it. Example: A,B,B,C,D gives lines A-B and C-D.
            Do
                NewObj = New MfMake
                CopyObject(NewObj, False, False)
                NewObj.FigType = FigTypeConstants.FIG_LINE
                NewObj.FundType = vbNullString
                NewObj.ClearData()
                Do While i < cnt
                    NewObj.AddData(tmpx(i), tmpy(i))
                    ' The i < cnt - 1 test keeps the look-ahead at index i + 1 inside the arrays
                    ' on the last point.
                    If i < cnt - 1 AndAlso (tmpx(i) = tmpx(i + 1) And tmpy(i) = tmpy(i + 1)) Then
                        i = i + 2
                        Exit Do
                    End If
                    i = i + 1
                Loop
                ' A run of only one point makes no line and is dropped. For a closed figure, the
                ' first vertex (NewObj(0) paired with DataY(0)) is appended again so each line
                ' ends where it began. Drawing points are then computed for the new line.
                If NewObj.DataCount() > 1 Then
                    If Closed Then
                        NewObj.AddData(NewObj(0), NewObj.DataY(0))
                    End If
                    NewObj.CalcPoints(False)
                    LineObjs.Add(NewObj, Nothing, Nothing, Nothing)
                End If
            Loop While i < cnt
            ' With exactly one line, that line is copied back over Me, so Me itself becomes the
            ' line. With any other count, Me turns into a group. Its old children are cleared, and
            ' each new line is inserted in the item list just before Me, added to Children and
            ' given Me as parent.
            If LineObjs.Count() = 1 Then
                LineObjs(1).CopyObject(Me, False, False)
            Else
                FigType = FigTypeConstants.FIG_GROUP
                FundType = ""
                Children.Clear()
                For Each NewObj In LineObjs
                    AddMfItemBefore(NewObj, Me)
                    Children.Add(NewObj, Nothing, Nothing, Nothing)
                    NewObj.MfParent = Me
                Next
            End If
            FunctionToLineObject = True
        End If
    End Function

    '*********************************************************************
    '＊機能　　：集合オブジェクトを表すFIG_FUNDAMENTAL、FIG_CURVE、FIG_FUNC1、FIG_FUNC2
    '＊　　　　：で表されたオブジェクトを、(GDIの場合)FIG_LINE か FIG_GROUP で
    '＊　　　　：できているオブジェクト（FIG_FUNDAMENTALの場合は、直線オブジェクトの
    '＊　　　　：集合かもしれない）にする
    '*****************************************************************************
    Public Function ConvertToLine(ByVal bConvertChars As Boolean) As Boolean
        ' pubInConvertToLine stays True for the whole conversion and is reset at the single exit
        ' at the end. Types not listed in the Select leave ConvertToLine False.
        pubInConvertToLine = True
        Dim AddMySelf As New MfMake
        Dim FontStringObj As New MfMake
        Select Case FigType
            ' A fundamental without a caption is converted directly. A "string" fundamental with a
            ' caption is first given a solid outline and solid fill in the text color, so its
            ' outlines come out in that color.
            Case FigTypeConstants.FIG_FUNDAMENTAL
                If Len(Caption) Then
                    If FundType = "string" Then
                        LineStyle = LineStyleConstants.Solid
                        LineWidth = 0
                        LineColor = TextColor
                        FillStyle = FillStyleConstants.FSSolid
                        ConvertToLine = FundamentalToLineObject()
                    Else
                        If LineStyle <> LineStyleConstants.Invisible Or FillStyle <> FillStyleConstants.FSTransparent Then
                            ' The shape part is built only when it has a visible outline or fill.
                            ' It is inserted before Me, filled with Me's properties and Me's
                            ' selection state, and has its caption cleared, so that only the shape
                            ' is converted.
                            AddMfItemBefore(AddMySelf, Me)
                            CopyObject(AddMySelf, False, False)
                            AddMySelf.Caption = vbNullString
                            AddMySelf.Selected = Me.Selected
                            ConvertToLine = AddMySelf.FundamentalToLineObject()
                            AddMySelf.MfParent = Me
                            Children.Add(AddMySelf, Nothing, Nothing, Nothing)
                        End If
                        ' The caption part is always added as a "string" child. It is converted to
                        ' lines only when bConvertChars is True; otherwise it stays a text
                        ' fundamental inside the group.
                        AddMfItemBefore(FontStringObj, Me)
                        CopyObject(FontStringObj, False, False)
                        FontStringObj.FundType = "string"
                        If bConvertChars Then
                            FontStringObj.LineStyle = LineStyleConstants.Solid
                            FontStringObj.LineWidth = 0
                            FontStringObj.LineColor = TextColor
                            FontStringObj.FillStyle = FillStyleConstants.FSSolid
                            ConvertToLine = FontStringObj.FundamentalToLineObject()
                        End If
                        FontStringObj.MfParent = Me
                        Children.Add(FontStringObj, Nothing, Nothing, Nothing)
                        FigType = FigTypeConstants.FIG_GROUP
                        FundType = ""
                    End If
                Else
                    ConvertToLine = FundamentalToLineObject()
                End If
            Case FigTypeConstants.FIG_CURVE, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                ' Existing children are discarded first, because FunctionToLineObject may refill
                ' Children with new lines.
                If ChildrenCount() Then
                    DeleteChildren(False)
                End If
                ' Solid and invisible styles convert at once. For any other style, the style is
                ' set to Solid and the points are recalculated before conversion. Afterwards the
                ' saved style is restored and CalcPoints is run again on Me, which by then may be
                ' a copied-in line or a group.
                If LineStyle = LineStyleConstants.Solid Or LineStyle = LineStyleConstants.Invisible Then
                    ConvertToLine = FunctionToLineObject()
                Else
                    Dim tmpstyle As LineStyleConstants
                    '曲線の頂点を点線・矢印座標補正部分を経由せず求めるため一時的に線種設定を変更
                    tmpstyle = LineStyle
                    LineStyle = LineStyleConstants.Solid
                    CalcPoints(False)
                    ConvertToLine = FunctionToLineObject()
                    LineStyle = tmpstyle
                    CalcPoints(False)
                End If
        End Select
        pubInConvertToLine = False
    End Function

    '*********************************************************************************
    '＊機能　：自分の頂点を、別の座標変換パラメータで求められる頂点に変換する
    '＊戻り値：対数目盛りに変換できない頂点がある場合、１を返す
    '*********************************************************************************
    Public Function MapData2( _
        ByVal p1 As Double, _
        ByVal q1 As Double, _
        ByVal p2 As Double, _
        ByVal q2 As Double, _
        ByVal u1 As Double, _
        ByVal v1 As Double, _
        ByVal u2 As Double, _
        ByVal v2 As Double, _
        ByVal bLogX1 As Boolean, _
        ByVal bLogY1 As Boolean, _
        ByVal X1 As Double, _
        ByVal Y1 As Double, _
        ByVal X2 As Double, _
        ByVal Y2 As Double, _
        ByVal bLogX2 As Boolean, _
        ByVal bLogY2 As Boolean, _
        Optional ByVal bAxis As Boolean = False) As Integer
        Dim i As Integer
        Dim ResPi() As Single
        Dim ResQi() As Single
        Dim mifm As MfMake
        ' The result is 0 unless a vertex cannot be placed on a log scale. In that case a message
        ' is shown and 1 is returned, with no vertex changed. Data sources, and types other than
        ' line and group, are left alone and return 0.
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Function
        Select Case FigType
            Case FigTypeConstants.FIG_LINE
                Dim bChangedX As Boolean, bChangedY As Boolean
                Dim TmpDouble As Double
                Dim bErr As Boolean
                ' The ends of each logarithmic range are moved to log10 space, so the
                ' interpolations below are straight-line interpolations in that space. u1/u2 and
                ' v1/v2 are the old value ranges; X1/X2 and Y1/Y2 are the new ones.
                If bLogX1 Then
                    u1 = Math.Log10(u1)
                    u2 = Math.Log10(u2)
                End If
                If bLogX2 Then
                    X1 = Math.Log10(X1)
                    X2 = Math.Log10(X2)
                End If
                If bLogY1 Then
                    v1 = Math.Log10(v1)
                    v2 = Math.Log10(v2)
                End If
                If bLogY2 Then
                    Y1 = Math.Log10(Y1)
                    Y2 = Math.Log10(Y2)
                End If
                ' The result buffers are sized to the dn stored vertices. They are copied into
                ' dx/dy only for an axis whose mapping actually changes.
                ReDim ResPi(dn - 1)
                ReDim ResQi(dn - 1)
                ' A page position dx(i) in p1..p2 is turned into an old-axis value in u1..u2, then
                ' back into a position in p1..p2 using the new range X1..X2. Example: p 0..100, u
                ' 0..10, X 0..20: dx=50 gives value 5 and new position 25. If the log modes match
                ' and both ends are equal, X is skipped.
                If bLogX1 = bLogX2 Then
                    If u1 <> X1 Or u2 <> X2 Then
                        bChangedX = True
                        For i = 0 To dn - 1
                            TmpDouble = u1 + (dx(i) - p1) * (u2 - u1) / (p2 - p1)
                            ResPi(i) = p1 + (TmpDouble - X1) * (p2 - p1) / (X2 - X1)
                        Next i
                    End If
                Else
                    bChangedX = True
                    ' Old axis log, new axis linear: TmpDouble is the log10 of the value, so 10 ^
                    ' TmpDouble recovers the value. Example: p 0..100, u 1..100 (log 0..2): dx=50
                    ' gives TmpDouble 1, which is value 10. With X 0..100 the new position is 10.
                    If bLogX1 Then
                        For i = 0 To dn - 1
                            TmpDouble = u1 + (dx(i) - p1) * (u2 - u1) / (p2 - p1)
                            ResPi(i) = p1 + (10 ^ TmpDouble - X1) * (p2 - p1) / (X2 - X1)
                        Next i
                    Else
                        ' Old axis linear, new axis log: a value at or below zero has no
                        ' logarithm. The loop stops at the first such value, shows a message and
                        ' sets bErr. The Y pass below still runs.
                        For i = 0 To dn - 1
                            TmpDouble = u1 + (dx(i) - p1) * (u2 - u1) / (p2 - p1)
                            If TmpDouble <= 0 Then
                                GMsgBox("元の直線オブジェクトにX座標が0以下の頂点が含まれているので、対数目盛りに変換できません。", vbExclamation, "", Nothing, 0)
                                bErr = True
                                Exit For
                            Else
                                ResPi(i) = p1 + (Math.Log10(TmpDouble) - X1) * (p2 - p1) / (X2 - X1)
                            End If
                        Next i
                    End If
                End If
                ' Y follows the X pattern, but q2 is the page position of v1 and q1 that of v2,
                ' which is the reverse of the X pairing of p1 with u1.
                If bLogY1 = bLogY2 Then
                    If v1 <> Y1 Or v2 <> Y2 Then
                        bChangedY = True
                        For i = 0 To dn - 1
                            TmpDouble = v1 + (dy(i) - q2) * (v2 - v1) / (q1 - q2)
                            ResQi(i) = q2 + (TmpDouble - Y1) * (q1 - q2) / (Y2 - Y1)
                        Next i
                    End If
                Else
                    bChangedY = True
                    If bLogY1 Then
                        For i = 0 To dn - 1
                            TmpDouble = v1 + (dy(i) - q2) * (v2 - v1) / (q1 - q2)
                            ResQi(i) = q2 + (10 ^ TmpDouble - Y1) * (q1 - q2) / (Y2 - Y1)
                        Next i
                    Else
                        For i = 0 To dn - 1
                            TmpDouble = v1 + (dy(i) - q2) * (v2 - v1) / (q1 - q2)
                            If TmpDouble <= 0 Then
                                GMsgBox("元の直線オブジェクトにY座標が0以下の頂点が含まれているので、対数目盛りに変換できません。", vbExclamation, "", Nothing, 0)
                                bErr = True
                                Exit For
                            Else
                                ResQi(i) = q2 + (Math.Log10(TmpDouble) - Y1) * (q1 - q2) / (Y2 - Y1)
                            End If
                        Next i
                    End If
                End If
                ' On error nothing is written back. Otherwise only the changed axes are copied
                ' over dx/dy, at 4 bytes per element, and CalcPoints recomputes the drawing points
                ' once.
                If bErr Then
                    MapData2 = 1
                Else
                    If bChangedX And bChangedY Then
                        RtlMoveMemorySS(dx(0), ResPi(0), 4 * dn)
                        RtlMoveMemorySS(dy(0), ResQi(0), 4 * dn)
                        CalcPoints(False)
                    ElseIf bChangedX Then
                        RtlMoveMemorySS(dx(0), ResPi(0), 4 * dn)
                        CalcPoints(False)
                    ElseIf bChangedY Then
                        RtlMoveMemorySS(dy(0), ResQi(0), 4 * dn)
                        CalcPoints(False)
                    End If
                End If
            Case FigTypeConstants.FIG_GROUP
                ' A group of kind "" or "linksd" passes the same arguments to each child in turn.
                ' It stops at the first child that returns a nonzero value, so later children stay
                ' unmapped, and the group returns the last child's result. Unless bAxis is set, a
                ' group that was bounded beforehand is refitted with GroupComplete afterwards.
                If FundType = "" Or FundType = "linksd" Then
                    Dim bGroupBounded As Boolean
                    If Not bAxis Then
                        bGroupBounded = IsGroupBounded()
                    End If
                    For Each mifm In Children
                        MapData2 = mifm.MapData2(p1, q1, p2, q2, u1, v1, u2, v2, bLogX1, bLogY1, X1, Y1, X2, Y2, bLogX2, bLogY2, bAxis)
                        If MapData2 Then Exit For
                    Next
                    If bGroupBounded Then
                        GroupComplete(0, 0, 0, 0)
                    End If
                End If
        End Select
    End Function

    '*****************************************************************
    '＊機能　：クリップボードにテキスト形式で図データを渡す
    '*****************************************************************
    Public Sub ExtractToCB(Optional ByRef sRange As String = "", Optional ByRef bLogX As Boolean = False, Optional ByRef bLogY As Boolean = False)
        Dim i As Integer
        Dim j As Integer
        Dim children_count As Integer
        Dim bMultiple As Boolean
        Dim FirstData() As Single
        Dim MltData(,) As Single
        Dim k As Integer
        Dim sblDown As StringBuilder
        Dim sblAcross As StringBuilder
        Dim xmin As Double
        Dim dxdDivisor As Double
        Dim ymin As Double
        Dim dydDivisor As Double
        Dim X1 As Double
        Dim dXDivisor As Double
        Dim Y1 As Double
        Dim dYDivisor As Double
        Dim bUsePointData As Boolean
        Dim mifm As MfMake
        Dim mfi As MfMake
        ' Any runtime error jumps to Err_ExtractToCB, which restores the cursor and shows the
        ' error text.
        On Error GoTo Err_ExtractToCB

        ' A plain group with one child hands the export to that child. With more children, every
        ' child must be a line and all must have the same vertex count; j counts the children.
        ' FirstData keeps the first child's X values, and bMultiple turns True once any later
        ' child differs from them at any vertex.
        If FigType = FigTypeConstants.FIG_GROUP And FundType = "" Then
            If ChildrenCount() = 1 Then
                'もし子が1つである場合、子を呼び出して終わる
                Children.Item(1).ExtractToCB(sRange, bLogX, bLogY)
                Exit Sub

            Else
                For Each mifm In Children
                    If mifm.FigType <> FigTypeConstants.FIG_LINE Then
                        GMsgBox("集合オブジェクトであってもすべてのオブジェクトが、直線オブジェクトでなければ、リスト出力はできません", , "")
                        Exit Sub

                    Else
                        If children_count = 0 Then
                            children_count = mifm.DataCount()
                            ReDim FirstData(children_count - 1)
                            For i = 0 To children_count - 1
                                FirstData(i) = mifm(i)
                            Next

                        Else
                            If children_count <> mifm.DataCount Then
                                GMsgBox("集合オブジェクトであってもすべてのオブジェクトが、複数の点座標を含む場合、頂点数が等しくなければ、リスト出力できません", , "")
                                Exit Sub

                            ElseIf Not bMultiple Then
                                For i = 0 To children_count - 1
                                    If FirstData(i) <> mifm(i) Then
                                        bMultiple = True
                                        Exit For
                                    End If
                                Next
                            End If

                        End If

                    End If
                    j = j + 1
                Next
                i = 0

                ' MltData has one row per vertex. When X values differ, each child gets its own
                ' X,Y column pair, giving 2*j columns. Otherwise column 0 holds the shared X and
                ' columns 1..j hold each child's Y. Example: three children of four vertices
                ' sharing X give a 4 by 4 table, or 4 by 6 if their X values differ.
                If bMultiple Then
                    'X座標が異なる場合はX,Yの組を横に並べていく
                    ReDim MltData(children_count - 1, 2 * j - 1)
                    For Each mfi In Children
                        For k = 0 To children_count - 1
                            MltData(k, i) = mfi(k)
                            MltData(k, i + 1) = mfi.DataY(k)
                        Next
                        i = i + 2
                    Next

                Else
                    ReDim MltData(children_count - 1, j)
                    For Each mfi In Children
                        If i = 0 Then
                            For k = 0 To children_count - 1
                                MltData(k, i) = mfi(k)
                            Next
                            i = 1
                        End If

                        For k = 0 To children_count - 1
                            MltData(k, i) = mfi.DataY(k)
                        Next
                        i = i + 1
                    Next

                End If

            End If

        ElseIf FigType <> FigTypeConstants.FIG_LINE Then
            ' Outside a plain group, only line, curve and function figures can be exported. A
            ' group whose FundType is not "" also ends here with the message.
            If FigType <> FigTypeConstants.FIG_CURVE Then
                If FigType <> FigTypeConstants.FIG_FUNC1 Then
                    If Not (FigType = FigTypeConstants.FIG_FUNC2) Then
                        GMsgBox("直線オブジェクト、曲線オブジェクト、関数オブジェクト以外の頂点データはクリップボードに出力できません。", vbOKOnly, "", Nothing, 0)
                        Exit Sub
                    End If
                End If
            End If
        End If
        sblDown = New StringBuilder
        sblAcross = New StringBuilder
        ' Lines and groups export stored vertices (dx/dy or MltData). For a curve the user
        ' chooses: No exports the stored vertices, Cancel aborts, and any other answer exports the
        ' computed points zpx/zpy. Functions always export their computed points.
        If FigType = FigTypeConstants.FIG_LINE Or j > 0 Then
            bUsePointData = True
        ElseIf FigType = FigTypeConstants.FIG_CURVE Then
            Select Case CurveOutputMsgBox()
                Case vbNo
                    bUsePointData = True
                Case vbCancel
                    Exit Sub
            End Select
        End If
        ' The clipboard must be clearable before any work starts; otherwise nothing is exported
        ' and the cursor is never changed.
        If ClearClipboard(ClipboardConstants.Text) = False Then Exit Sub
        frmMain.WaitCursor(True)
        ' A nonblank sRange holds eight "|"-separated numbers, read in order: source xmin, xmax,
        ' ymin, ymax, then target X1, X2, Y1, Y2. Each coordinate maps as X1 + (X2 - X1) * (x -
        ' xmin) / (xmax - xmin). The Divisor variables first hold the far ends and become spans by
        ' subtraction. Example: source 0..200, target 0..10: x=50 gives 2.5.
        If Len(Trim(sRange)) Then
            xmin = GetParamLine(sRange, "|")
            dxdDivisor = GetParamLine(sRange, "|") - xmin
            ymin = GetParamLine(sRange, "|")
            dydDivisor = GetParamLine(sRange, "|") - ymin
            X1 = GetParamLine(sRange, "|")
            dXDivisor = GetParamLine(sRange, "|")
            Y1 = GetParamLine(sRange, "|")
            dYDivisor = GetParamLine(sRange, "|")
            ' The four branches below differ only in which axes are logarithmic. For a log axis,
            ' the target ends are converted to log10 before the span is formed, and the
            ' interpolated result is raised with 10 ^. Every value is narrowed to Single before it
            ' is written.
            If bUsePointData Then
                If (bLogX = False) And (bLogY = False) Then
                    dXDivisor = dXDivisor - X1
                    dYDivisor = dYDivisor - Y1
                    ' j = 0 means a single figure, so each stored vertex gives one row of X tab Y.
                    ' The two group layouts follow, and the same three-way split repeats in each
                    ' log branch.
                    If j = 0 Then
                        For i = 0 To dn - 1
                            sblDown.AppendLine(CStr(CSng(X1 + dXDivisor * (dx(i) - xmin) / dxdDivisor)) & ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (dy(i) - ymin) / dydDivisor)))
                        Next
                    ElseIf bMultiple Then
                        For i = 0 To children_count - 1
                            With sblAcross
                                .Clear()
                                .Append(CStr(CSng(X1 + dXDivisor * (MltData(i, 0) - xmin) / dxdDivisor)) & ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (MltData(i, 1) - ymin) / dydDivisor)))
                                For k = 2 To 2 * j - 1 Step 2
                                    .Append(ControlChars.Tab & CStr(CSng(X1 + dXDivisor * (MltData(i, k) - xmin) / dxdDivisor)) & ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (MltData(i, k + 1) - ymin) / dydDivisor)))
                                Next
                            End With
                            sblDown.AppendLine(sblAcross.ToString)
                        Next
                    Else
                        For i = 0 To children_count - 1
                            With sblAcross
                                .Clear()
                                .Append(CSng(X1 + dXDivisor * (MltData(i, 0) - xmin) / dxdDivisor))
                                For k = 1 To j
                                    .Append(ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (MltData(i, k) - ymin) / dydDivisor)))
                                Next
                            End With
                            sblDown.AppendLine(sblAcross.ToString)
                        Next
                    End If
                ElseIf (bLogX = True) And (bLogY = False) Then
                    ' Log X only. Example: target X 1..1000 becomes 0..3, so x=100 in source
                    ' 0..200 interpolates to 1.5 and is written as about 31.62. Y stays linear.
                    X1 = Math.Log10(X1)
                    dXDivisor = Math.Log10(dXDivisor)
                    dXDivisor = dXDivisor - X1
                    dYDivisor = dYDivisor - Y1
                    If j = 0 Then
                        For i = 0 To dn - 1
                            sblDown.AppendLine(CStr(CSng(10 ^ (X1 + dXDivisor * (dx(i) - xmin) / dxdDivisor))) & ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (dy(i) - ymin) / dydDivisor)))
                        Next
                    ElseIf bMultiple Then
                        For i = 0 To children_count - 1
                            With sblAcross
                                .Clear()
                                .Append(CStr(CSng(10 ^ (X1 + dXDivisor * (MltData(i, 0) - xmin) / dxdDivisor))) & ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (MltData(i, 1) - ymin) / dydDivisor)))
                                For k = 2 To 2 * j - 1 Step 2
                                    .Append(ControlChars.Tab & CStr(CSng(10 ^ (X1 + dXDivisor * (MltData(i, k) - xmin) / dxdDivisor))) & ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (MltData(i, k + 1) - ymin) / dydDivisor)))
                                Next
                            End With
                            sblDown.AppendLine(sblAcross.ToString)
                        Next
                    Else
                        For i = 0 To children_count - 1
                            With sblAcross
                                .Clear()
                                .Append(CSng(10 ^ (X1 + dXDivisor * (MltData(i, 0) - xmin) / dxdDivisor)))
                                For k = 1 To j
                                    .Append(ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (MltData(i, k) - ymin) / dydDivisor)))
                                Next
                            End With
                            sblDown.AppendLine(sblAcross.ToString)
                        Next
                    End If
                ElseIf (bLogX = False) And (bLogY = True) Then
                    ' Log Y only: the same steps as log X, applied to Y1/Y2, while X stays linear.
                    Y1 = Math.Log10(Y1)
                    dYDivisor = Math.Log10(dYDivisor)
                    dXDivisor = dXDivisor - X1
                    dYDivisor = dYDivisor - Y1
                    If j = 0 Then
                        For i = 0 To dn - 1
                            sblDown.AppendLine(CStr(CSng(X1 + dXDivisor * (dx(i) - xmin) / dxdDivisor)) & ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (dy(i) - ymin) / dydDivisor))))
                        Next
                    ElseIf bMultiple Then
                        For i = 0 To children_count - 1
                            With sblAcross
                                .Clear()
                                .Append(CStr(CSng(X1 + dXDivisor * (MltData(i, 0) - xmin) / dxdDivisor)) & ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (MltData(i, 1) - ymin) / dydDivisor))))
                                For k = 2 To 2 * j - 1 Step 2
                                    .Append(ControlChars.Tab & CStr(CSng(X1 + dXDivisor * (MltData(i, k) - xmin) / dxdDivisor)) & ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (MltData(i, k + 1) - ymin) / dydDivisor))))
                                Next
                            End With
                            sblDown.AppendLine(sblAcross.ToString)
                        Next
                    Else
                        For i = 0 To children_count - 1
                            With sblAcross
                                .Clear()
                                .Append(CSng(X1 + dXDivisor * (MltData(i, 0) - xmin) / dxdDivisor))
                                For k = 1 To j
                                    .Append(ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (MltData(i, k) - ymin) / dydDivisor))))
                                Next
                            End With
                            sblDown.AppendLine(sblAcross.ToString)
                        Next
                    End If
                Else
                    ' Both axes log: the target ends of X and Y are both converted to log10, and
                    ' both outputs are raised with 10 ^.
                    X1 = Math.Log10(X1)
                    dXDivisor = Math.Log10(dXDivisor)
                    Y1 = Math.Log10(Y1)
                    dYDivisor = Math.Log10(dYDivisor)
                    dXDivisor = dXDivisor - X1
                    dYDivisor = dYDivisor - Y1
                    If j = 0 Then
                        For i = 0 To dn - 1
                            sblDown.AppendLine(CStr(CSng(10 ^ (X1 + dXDivisor * (dx(i) - xmin) / dxdDivisor))) & ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (dy(i) - ymin) / dydDivisor))))
                        Next
                    ElseIf bMultiple Then
                        For i = 0 To children_count - 1
                            With sblAcross
                                .Clear()
                                .Append(CStr(CSng(10 ^ (X1 + dXDivisor * (MltData(i, 0) - xmin) / dxdDivisor))) & ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (MltData(i, 1) - ymin) / dydDivisor))))
                                For k = 2 To 2 * j - 1 Step 2
                                    .Append(ControlChars.Tab & CStr(CSng(10 ^ (X1 + dXDivisor * (MltData(i, k) - xmin) / dxdDivisor))) & ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (MltData(i, k + 1) - ymin) / dydDivisor))))
                                Next
                            End With
                            sblDown.AppendLine(sblAcross.ToString)
                        Next
                    Else
                        For i = 0 To children_count - 1
                            With sblAcross
                                .Clear()
                                .Append(CSng(10 ^ (X1 + dXDivisor * (MltData(i, 0) - xmin) / dxdDivisor)))
                                For k = 1 To j
                                    .Append(ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (MltData(i, k) - ymin) / dydDivisor))))
                                Next
                            End With
                            sblDown.AppendLine(sblAcross.ToString)
                        Next
                    End If
                End If
            Else
                ' For computed points, AdjustZn reports whether the final point repeats the one
                ' before it. tmpzn is the last index exported: zn - 2 in that case, otherwise zn -
                ' 1.
                Dim tmpzn As Integer
                If AdjustZn() Then
                    tmpzn = zn - 2
                Else
                    tmpzn = zn - 1
                End If

                If (bLogX = False) And (bLogY = False) Then
                    dXDivisor = dXDivisor - X1
                    dYDivisor = dYDivisor - Y1
                    For i = 0 To tmpzn
                        sblDown.AppendLine(CStr(CSng(X1 + dXDivisor * (zpx(i) - xmin) / dxdDivisor)) & ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (zpy(i) - ymin) / dydDivisor)))
                    Next
                ElseIf (bLogX = True) And (bLogY = False) Then
                    X1 = Math.Log10(X1)
                    dXDivisor = Math.Log10(dXDivisor)
                    dXDivisor = dXDivisor - X1
                    dYDivisor = dYDivisor - Y1
                    For i = 0 To tmpzn
                        sblDown.AppendLine(CStr(CSng(10 ^ (X1 + dXDivisor * (zpx(i) - xmin) / dxdDivisor))) & ControlChars.Tab & CStr(CSng(Y1 + dYDivisor * (zpy(i) - ymin) / dydDivisor)))
                    Next
                ElseIf (bLogX = False) And (bLogY = True) Then
                    Y1 = Math.Log10(Y1)
                    dYDivisor = Math.Log10(dYDivisor)
                    dXDivisor = dXDivisor - X1
                    dYDivisor = dYDivisor - Y1
                    For i = 0 To tmpzn
                        sblDown.AppendLine(CStr(CSng(X1 + dXDivisor * (zpx(i) - xmin) / dxdDivisor)) & ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (zpy(i) - ymin) / dydDivisor))))
                    Next
                Else
                    X1 = Math.Log10(X1)
                    dXDivisor = Math.Log10(dXDivisor)
                    Y1 = Math.Log10(Y1)
                    dYDivisor = Math.Log10(dYDivisor)
                    dXDivisor = dXDivisor - X1
                    dYDivisor = dYDivisor - Y1
                    For i = 0 To tmpzn
                        sblDown.AppendLine(CStr(CSng(10 ^ (X1 + dXDivisor * (zpx(i) - xmin) / dxdDivisor))) & ControlChars.Tab & CStr(CSng(10 ^ (Y1 + dYDivisor * (zpy(i) - ymin) / dydDivisor))))
                    Next
                End If
            End If
        Else
            ' Without sRange, values are written exactly as stored, using the same row layouts as
            ' the scaled path.
            If bUsePointData Then
                If j = 0 Then
                    For i = 0 To dn - 1
                        sblDown.AppendLine(CStr(dx(i)) & ControlChars.Tab & CStr(dy(i)))
                    Next
                ElseIf bMultiple Then
                    For i = 0 To children_count - 1
                        With sblAcross
                            .Clear()
                            .Append(CStr(MltData(i, 0)) & ControlChars.Tab & CStr(MltData(i, 1)))
                            For k = 2 To 2 * j - 1 Step 2
                                .Append(ControlChars.Tab & CStr(MltData(i, k)) & ControlChars.Tab & CStr(MltData(i, k + 1)))
                            Next
                        End With
                        sblDown.AppendLine(sblAcross.ToString)
                    Next
                Else
                    For i = 0 To children_count - 1
                        With sblAcross
                            .Clear()
                            .Append(CStr(MltData(i, 0)))
                            For k = 1 To j
                                .Append(ControlChars.Tab & CStr(MltData(i, k)))
                            Next
                        End With
                        sblDown.AppendLine(sblAcross.ToString)
                    Next
                End If
            ElseIf AdjustZn() Then
                Dim tmpzn As Integer
                tmpzn = zn - 2
                For i = 0 To tmpzn
                    sblDown.AppendLine(CStr(zpx(i)) & ControlChars.Tab & CStr(zpy(i)))
                Next
            Else
                For i = 0 To zn - 1
                    sblDown.AppendLine(CStr(zpx(i)) & ControlChars.Tab & CStr(zpy(i)))
                Next
            End If
        End If
        ' The clipboard is cleared a second time just before the text is placed, and the text is
        ' set only if that clearing succeeds.
        If ClearClipboard(ClipboardConstants.Text) = True Then
            Clipboard.SetText(sblDown.ToString)
        End If
        frmMain.WaitCursor(False)
        Exit Sub
Err_ExtractToCB:
        frmMain.WaitCursor(False)
        GMsgBox(Err.Description, vbExclamation, "", Nothing, 0)
    End Sub
    '****************************************************************************************
    '＊機能　：関数オブジェクトで、zpx()とzpy()の最後の2つの要素が等しいかどうかを調べる
    '＊戻り値：等しい場合、Trueが返る
    '＊備考　：この関数はExtractToCB()で使用し、zpx()をそのままの場合とは除いた場合(変数tmpzn)
    '　　　　：とを扱い分けるのを省略する
    '****************************************************************************************
    Private Function AdjustZn() As Boolean
        ' Only function figures with at least two computed points are checked; curves and all
        ' other types give False. Example: final points (3,4),(3,4) give True, so the exporter
        ' stops one point early.
        If FigType = FigTypeConstants.FIG_FUNC1 Or FigType = FigTypeConstants.FIG_FUNC2 Then
            If zn > 1 Then
                If zpx(zn - 1) = zpx(zn - 2) And zpy(zn - 1) = zpy(zn - 2) Then
                    AdjustZn = True
                End If
            End If
        End If
    End Function
    '*****************************************************************************
    '＊機能　：直線オブジェクトに変換できるオブジェクトかどうかを調べる
    '*****************************************************************************
    Public Function CanConvertToLine() As Boolean
        ' These are the same four types that ConvertToLine's Select handles; any other FigType
        ' gives False.
        CanConvertToLine = FigType = FigTypeConstants.FIG_FUNDAMENTAL Or _
                                FigType = FigTypeConstants.FIG_CURVE Or _
                                FigType = FigTypeConstants.FIG_FUNC1 Or _
                                FigType = FigTypeConstants.FIG_FUNC2
    End Function
    '****************************************************************************
    '＊機能　：ファイルの一部としてセーブできるオブジェクトかどうかを調べる
    '****************************************************************************
    Public Function CanSave() As Boolean
        ' Lines, curves and functions can always be saved. A group depends on IsGroupLineOrCurve,
        ' and every other type falls through with False.
        Select Case FigType
            Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE, _
                    FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                CanSave = True
            Case FigTypeConstants.FIG_GROUP
                CanSave = IsGroupLineOrCurve()
        End Select
    End Function
End Class
