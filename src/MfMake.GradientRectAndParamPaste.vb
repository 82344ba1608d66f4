' Drawing and editing helpers for MfMake objects, in four groups. Two routines draw colour
' gradients through GradientFill, and only when both pubUseGradientFillApi and pubOutEMF are set.
' The paste routines clean up clipboard-style text split by tabs and CRLFs, and check it against
' the "name=value" entries inside the leading braces of LoopStr or through Eval. They then write
' LoopStr, BGValue or BGStd and recalculate the points. FillAlpha and LineAlphaInverse store their
' values in MfHead. CopyComment and GetCommentValue read "name=value" lines from CommentStr.
Imports System.Math

Partial Friend Class MfMake

    ''' <summary>
    ''' Colours are packed as Integers with red in the low byte, green next and blue next. For
    ''' example, &amp;H80FF gives red 255, green 128 and blue 0. nMode 0 and 1 pass 0 and 1 as
    ''' GradientFill's mode, the Win32 horizontal and vertical rectangle fills. Modes 2 and 3 mirror
    ''' the gradient around the centre. Any other nMode, or the early exit, returns 0.
    ''' </summary>
    Private Function DrawGradientRect(ByVal hdc As Integer, _
                              ByVal X1 As Integer, ByVal Y1 As Integer, _
                              ByVal X2 As Integer, ByVal Y2 As Integer, _
                              ByVal C1 As Integer, ByVal C2 As Integer, _
                              ByVal nMode As Integer) As Integer

        ' Or evaluates both sides, which is harmless here because both operands are plain flags.
        If pubUseGradientFillApi = False Or pubOutEMF = False Then Exit Function

        ' If an error is raised, execution goes on and the function returns whatever was last
        ' assigned to it, which is 0 if GradientFill was never reached.
        On Error Resume Next

        Dim GV(2) As GRADIENTVERTEX
        Dim GR(1) As GRADIENT_RECT

        Select Case nMode
            Case 0
                GV(0).X = X1
                GV(0).Y = Y1
                GV(0).RedH = C1 And 255
                GV(0).GreenH = (C1 And 65280) \ 256
                GV(0).BlueH = (C1 And 16711680) \ 65536
                GV(1).X = X2
                GV(1).Y = Y2
                GV(1).RedH = C2 And 255
                GV(1).GreenH = (C2 And 65280) \ 256
                GV(1).BlueH = (C2 And 16711680) \ 65536
                GR(0).UpperLeft = 0
                GR(0).LowerRight = 1
                DrawGradientRect = GradientFill(hdc, GV(0), 2, GR(0), 1, 0)
            Case 1
                GV(0).X = X1
                GV(0).Y = Y1
                GV(0).RedH = C1 And 255
                GV(0).GreenH = (C1 And 65280) \ 256
                GV(0).BlueH = (C1 And 16711680) \ 65536
                GV(1).X = X2
                GV(1).Y = Y2
                GV(1).RedH = C2 And 255
                GV(1).GreenH = (C2 And 65280) \ 256
                GV(1).BlueH = (C2 And 16711680) \ 65536
                GR(0).UpperLeft = 0
                GR(0).LowerRight = 1
                DrawGradientRect = GradientFill(hdc, GV(0), 2, GR(0), 1, 1)
            Case 2
                GV(0).X = X1
                GV(0).Y = Y1
                GV(0).RedH = C1 And 255
                GV(0).GreenH = (C1 And 65280) \ 256
                GV(0).BlueH = (C1 And 16711680) \ 65536
                ' With X1=0 and X2=100 the middle vertex is at X=50. Two rectangles then shade
                ' C1→C2 over the left half and C2→C1 over the right half.
                GV(1).X = (X1 + X2) \ 2
                GV(1).Y = Y2
                GV(1).RedH = C2 And 255
                GV(1).GreenH = (C2 And 65280) \ 256
                GV(1).BlueH = (C2 And 16711680) \ 65536
                GV(2).X = X2
                GV(2).Y = Y1
                GV(2).RedH = C1 And 255
                GV(2).GreenH = (C1 And 65280) \ 256
                GV(2).BlueH = (C1 And 16711680) \ 65536
                GR(0).UpperLeft = 0
                GR(0).LowerRight = 1
                GR(1).UpperLeft = 1
                GR(1).LowerRight = 2
                ' Three vertices are passed as two rectangles, 0–1 and 1–2, using horizontal mode
                ' 0.
                DrawGradientRect = GradientFill(hdc, GV(0), 3, GR(0), 2, 0)
            Case 3
                GV(0).X = X1
                GV(0).Y = Y1
                GV(0).RedH = C1 And 255
                GV(0).GreenH = (C1 And 65280) \ 256
                GV(0).BlueH = (C1 And 16711680) \ 65536
                GV(1).X = X2
                ' This is the vertical version of mode 2: C1 at the top and bottom edges, and C2
                ' on the horizontal centre line at (Y1+Y2)\2.
                GV(1).Y = (Y1 + Y2) \ 2
                GV(1).RedH = C2 And 255
                GV(1).GreenH = (C2 And 65280) \ 256
                GV(1).BlueH = (C2 And 16711680) \ 65536
                GV(2).X = X1
                GV(2).Y = Y2
                GV(2).RedH = C1 And 255
                GV(2).GreenH = (C1 And 65280) \ 256
                GV(2).BlueH = (C1 And 16711680) \ 65536
                GR(0).UpperLeft = 0
                GR(0).LowerRight = 1
                GR(1).UpperLeft = 1
                GR(1).LowerRight = 2
                DrawGradientRect = GradientFill(hdc, GV(0), 3, GR(0), 2, 1)
        End Select

    End Function


    ''' <summary>
    ''' Draws a diagonal gradient as two triangles in GradientFill mode 2, the Win32 triangle fill.
    ''' Colour c1 sits in one corner, c2 in the opposite corner, and the average colour lies along
    ''' two 45° lines. nMode 0 puts c1 at bottom-left and c2 at top-right; any other value puts c1
    ''' at top-left and c2 at bottom-right. The band between the two triangles is left unpainted by
    ''' this call.
    ''' </summary>
    Private Function DrawGradientRect2(ByVal hdc As Integer, _
                               ByVal X1 As Integer, ByVal Y1 As Integer, _
                               ByVal X2 As Integer, ByVal Y2 As Integer, _
                               ByVal c1 As Integer, ByVal c2 As Integer, _
                               ByVal nMode As Integer) As Integer

        If pubUseGradientFillApi = False Or pubOutEMF = False Then Exit Function

        On Error Resume Next

        Dim GV(5) As GRADIENTVERTEX
        Dim GT(1) As GRADIENT_TRIANGLE
        Dim dm As Integer

        If nMode = 0 Then
            ' dm is half of (width − height), so each triangle's long edge has slope 1. Example:
            ' (0,0)-(100,60) gives dm=20, and triangle 0 runs from (0,−20) to (80,60), reaching
            ' outside the rectangle. The / division rounds to Integer on assignment, so 20.5
            ' becomes 20.
            dm = (X2 - X1 - (Y2 - Y1)) / 2
            GV(0).X = X1
            GV(0).Y = Y1 - dm
            ' The average of the two channels is also rounded on assignment: red 255 and 0 gives
            ' 127.5, stored as 128.
            GV(0).RedH = ((c1 And 255) + (c2 And 255)) / 2
            GV(0).GreenH = (((c1 And 65280) \ 256) + ((c2 And 65280) \ 256)) / 2
            GV(0).BlueH = (((c1 And 16711680) \ 65536) + ((c2 And 16711680) \ 65536)) / 2
            GV(1).X = X1
            GV(1).Y = Y2
            GV(1).RedH = c1 And 255
            GV(1).GreenH = (c1 And 65280) \ 256
            GV(1).BlueH = (c1 And 16711680) \ 65536
            GV(2).X = X2 - dm
            GV(2).Y = Y2
            GV(2).RedH = GV(0).RedH
            GV(2).GreenH = GV(0).GreenH
            GV(2).BlueH = GV(0).BlueH
            GV(3).X = X1 + dm
            GV(3).Y = Y1
            GV(3).RedH = GV(0).RedH
            GV(3).GreenH = GV(0).GreenH
            GV(3).BlueH = GV(0).BlueH
            GV(4).X = X2
            GV(4).Y = Y2 + dm
            GV(4).RedH = GV(0).RedH
            GV(4).GreenH = GV(0).GreenH
            GV(4).BlueH = GV(0).BlueH
            GV(5).X = X2
            GV(5).Y = Y1
            GV(5).RedH = c2 And 255
            GV(5).GreenH = (c2 And 65280) \ 256
            GV(5).BlueH = (c2 And 16711680) \ 65536
        Else
            dm = (X2 - X1 - (Y2 - Y1)) / 2
            GV(0).X = X1
            GV(0).Y = Y2 + dm
            GV(0).RedH = ((c1 And 255) + (c2 And 255)) / 2
            GV(0).GreenH = (((c1 And 65280) \ 256) + ((c2 And 65280) \ 256)) / 2
            GV(0).BlueH = (((c1 And 16711680) \ 65536) + ((c2 And 16711680) \ 65536)) / 2
            GV(1).X = X1
            GV(1).Y = Y1
            GV(1).RedH = c1 And 255
            GV(1).GreenH = (c1 And 65280) \ 256
            GV(1).BlueH = (c1 And 16711680) \ 65536
            GV(2).X = X2 - dm
            GV(2).Y = Y1
            GV(2).RedH = GV(0).RedH
            GV(2).GreenH = GV(0).GreenH
            GV(2).BlueH = GV(0).BlueH
            GV(3).X = X1 + dm
            GV(3).Y = Y2
            GV(3).RedH = GV(0).RedH
            GV(3).GreenH = GV(0).GreenH
            GV(3).BlueH = GV(0).BlueH
            GV(4).X = X2
            GV(4).Y = Y1 - dm
            GV(4).RedH = GV(0).RedH
            GV(4).GreenH = GV(0).GreenH
            GV(4).BlueH = GV(0).BlueH
            GV(5).X = X2
            GV(5).Y = Y2
            GV(5).RedH = c2 And 255
            GV(5).GreenH = (c2 And 65280) \ 256
            GV(5).BlueH = (c2 And 16711680) \ 65536
        End If

        ' Triangle 0 uses vertices 0–2, around the c1 corner. Triangle 1 uses vertices 3–5, around
        ' the c2 corner.
        GT(0).Vertex1 = 0
        GT(0).Vertex2 = 1
        GT(0).Vertex3 = 2
        GT(1).Vertex1 = 3
        GT(1).Vertex2 = 4
        GT(1).Vertex3 = 5
        DrawGradientRect2 = GradientFill(hdc, GV(0), 6, GT(0), 2, 2)

    End Function



    ''' <summary>
    ''' Returns True when pasting t with PasteParam would be accepted. The number of values must
    ''' match the count of "=" entries in the braces of LoopStr. For a multi-line grid, which is
    ''' allowed only with bSingleObject, the column count can match instead. Example: LoopStr
    ''' "{a=1:b=2}" and t "3&lt;tab&gt;4" gives 2 = 2, so True. The result is False for empty t or
    ''' when LoopStr does not start with "{" or lacks "}".
    ''' </summary>
    Public Function CanPasteParam(ByVal t As String, _
                    Optional ByVal bSingleObject As Boolean = False) _
                    As Boolean

        Dim iC As Integer
        Dim nParam As Integer

        t = Trim(t)

        If Len(t) = 0 Then Exit Function
        ' Strips any number of trailing CRLFs, so a final line break copied from a spreadsheet
        ' does not count as an extra row.
        While t Like "*" & vbCrLf
            t = RTrim(Left(t, Len(t) - 2))
        End While

        'パラメータ数とクリップボードの個数が一致するか
        Dim l As String = Trim(LoopStr)
        If Left(l, 1) = "{" Then
            iC = InStr(l, "}")
            If iC Then
                ' Keeps only the text between "{" and the first "}".
                l = Mid(l, 2, iC - 2)
                Dim v() As String
                If InStr(t, vbCrLf) Then
                    v = Split(t, vbCrLf)
                    ' A grid of several rows with tabs is accepted only for bSingleObject. Then
                    ' nParam holds the first row's column count, and v holds the rows.
                    If InStr(v(0), vbTab) Then
                        If bSingleObject Then
                            nParam = UBound(Split(v(0), vbTab)) + 1
                        Else
                            Exit Function
                        End If
                    End If
                ElseIf InStr(t, vbTab) Then
                    v = Split(t, vbTab)
                Else
                    ' The single element of v is left unset because only the count is needed here.
                    ReDim v(0)
                End If
                Dim nClipboard As Integer = UBound(v) + 1

                ' Each ":"-separated item counts as a parameter only if it contains "=".
                Dim p() As String = Split(l, ":")
                Dim iP As Integer
                For iC = 0 To UBound(p)
                    If InStr(p(iC), "=") Then
                        iP += 1
                    End If
                Next iC

                Return (iP = nClipboard Or iP = nParam)
            End If
        End If

    End Function

    ''' <summary>
    ''' Stores tab-separated or, failing that, line-separated numbers in BGValue as a comma-joined
    ''' list. The raw text of each cell is kept, not the evaluated result. Example:
    ''' "1&lt;tab&gt;2&lt;tab&gt;3" becomes "1,2,3". If any tab is present, line breaks are not
    ''' split and stay inside the cells.
    ''' </summary>
    Public Sub PasteBunpuData(ByVal t As String)

        t = Trim(t)
        While t Like "*" & vbCrLf
            t = Trim(Left(t, Len(t) - 2))
        End While

        Dim c() As String
        Dim bError As Boolean
        If Len(t) Then
            If InStr(t, vbTab) > 0 Then
                c = Split(t, vbTab)
            Else
                c = Split(t, vbCrLf)
            End If

            ' Eval is used only as a numeric check. Error display is turned off so the first bad
            ' cell just sets bError, and the default mode is restored before any message box is
            ' shown.
            SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
            For i As Integer = 0 To UBound(c)
                Eval(c(i))
                If EvalError() Then
                    bError = True : Exit For
                End If
            Next i
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)

            If bError Then
                GMsgBox("数値に変換できないデータが含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Else
                BGValue = Join(c, ",")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same checks as PasteBunpuData, but exactly two cells are required, the mean and the error,
    ''' which go to BGValue and BGStd. Any other count shows the message and leaves both unchanged.
    ''' </summary>
    Public Sub PasteBarGraphData(ByVal t As String)

        t = Trim(t)
        While t Like "*" & vbCrLf
            t = Trim(Left(t, Len(t) - 2))
        End While

        Dim c() As String
        Dim bError As Boolean
        If Len(t) Then
            If InStr(t, vbTab) > 0 Then
                c = Split(t, vbTab)
            Else
                c = Split(t, vbCrLf)
            End If
            If UBound(c) <> 1 Then
                GMsgBox("タブまたは改行区切りで平均値と誤差を指定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If

            SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
            For i As Integer = 0 To UBound(c)
                Eval(c(i))
                If EvalError() Then
                    bError = True : Exit For
                End If
            Next i
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)

            If bError Then
                GMsgBox("数値に変換できないデータが含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Else
                BGValue = c(0)
                BGStd = c(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes pasted values into the "name=value" entries of LoopStr's braces, keeping the names
    ''' and the text after "}". If the text is one row or one column of values, only this object
    ''' changes. If it is a grid, which needs bSingleObject, this object takes the first set of
    ''' values and a copy is made for each further set. Every changed object has CommentStr cleared
    ''' and CalcPoints(False) called.
    ''' </summary>
    Public Sub PasteParam(ByVal t As String, _
                          Optional ByVal bSingleObject As Boolean = False)

        Dim iC As Integer, iV As Integer
        Dim nParam As Integer

        t = Trim(t)

        If Len(t) = 0 Then Exit Sub
        While t Like "*" & vbCrLf
            t = RTrim(Left(t, Len(t) - 2))
        End While

        'パラメータ数とクリップボードの個数が一致するか
        Dim l As String = Trim(LoopStr)
        If Left(l, 1) = "{" Then
            iC = InStr(l, "}")
            If iC Then
                Dim iP, iCd As Integer
                ' c keeps everything after the closing brace so it can be added back unchanged
                ' when LoopStr is rebuilt.
                Dim c As String = Mid(l, iC + 1)
                l = Mid(l, 2, iC - 2)

                Dim v() As String
                If InStr(t, vbCrLf) Then
                    v = Split(t, vbCrLf)
                    If InStr(v(0), vbTab) Then
                        If bSingleObject Then
                            Dim v2() As String
                            v2 = Split(v(0), vbTab)
                            nParam = UBound(v2) + 1
                        Else
                            Exit Sub
                        End If
                    End If
                ElseIf InStr(t, vbTab) Then
                    v = Split(t, vbTab)
                Else
                    ReDim v(0)
                    v(0) = t
                End If
                Dim nClipboard As Integer = UBound(v) + 1

                Dim p() As String = Split(l, ":")
                For iC = 0 To UBound(p)
                    If InStr(p(iC), "=") Then
                        iP += 1
                    End If
                Next iC

                ' Applies the same acceptance rule as CanPasteParam; otherwise nothing changes.
                If iP = nClipboard Or iP = nParam Then

                    'クリップボードのデータ数が1のとき、パラメータの値に設定
                    If nParam = 0 Then
                        iP = 0
                        For iC = 0 To UBound(p)
                            iV = InStr(p(iC), "=")
                            If iV > 0 Then
                                p(iC) = Left(p(iC), iV) & v(iP)
                                iP += 1
                            End If
                        Next iC

                        LoopStr = "{" & Join(p, ":") & "}" & c
                        CommentStr = ""

                        CalcPoints(False)

                        Exit Sub
                    End If

                    'ラジオボタンを出して、方向を選択

                    Dim nh As Integer

                    ' nh 0 means each row holds one parameter and each column is one object. nh 1
                    ' means each row is one object. A square grid is ambiguous, so the user
                    ' chooses, and any choice other than 0 or 1 cancels. Otherwise the dimension
                    ' that matched the parameter count decides.
                    If nClipboard = nParam Then
                        nh = ChooseBoxEx(Nothing, _
                                         "クリップボードの行数と列数が同じです。", _
                                         {"パラメータが1列に並ぶ(&C)*", "パラメータが1行に並ぶ(&R)", "キャンセル#"})
                        If nh < 0 Or nh > 1 Then
                            Exit Sub
                        End If
                    ElseIf iP = nClipboard Then
                        nh = 0
                    Else
                        nh = 1
                    End If

                    Dim mt1 As MfMake, mt2 As MfMake
                    If nh = 0 Then
                        ' Every row must have at least nParam cells, because column iCd is read
                        ' from each row.
                        For iCd = 0 To nParam - 1
                            If iCd > 0 Then
                                mt1 = New MfMake
                                Me.CopyObject(mt1, False, False)

                                ' For a child object, the copy gets its own copy of the parent.
                                ' The copy is added to that parent's Children and MfParent is set
                                ' on it, so each pasted set forms a separate group.
                                If HasParent() Then
                                    AddMfItemAfter(mt1, MfParent)
                                    mt2 = New MfMake
                                    MfParent.CopyObject(mt2, False, False)
                                    AddMfItemAfter(mt2, mt1)
                                    mt1.MfParent = mt2
                                    mt2.Children.Add(mt1, Nothing, Nothing, Nothing)
                                Else
                                    AddMfItemAfter(mt1, Me)
                                End If
                            Else
                                ' The first set of values always goes to this object itself, not
                                ' to a copy.
                                mt1 = Me
                            End If

                            Dim vv() As String
                            iP = 0
                            For iC = 0 To UBound(p)
                                iV = InStr(p(iC), "=")
                                If iV > 0 Then
                                    ' iP counts the "=" entries seen so far, so parameter number
                                    ' iP takes row iP, read at column iCd. p is reused between
                                    ' objects, and each pass overwrites only the text after "=".
                                    vv = Split(v(iP), vbTab)
                                    p(iC) = Left(p(iC), iV) & vv(iCd)
                                    iP += 1
                                End If
                            Next iC

                            mt1.LoopStr = "{" & Join(p, ":") & "}" & c
                            mt1.CommentStr = ""
                            mt1.CalcPoints(False)
                        Next iCd
                    Else
                        For iCd = 0 To nClipboard - 1
                            If iCd > 0 Then
                                mt1 = New MfMake
                                Me.CopyObject(mt1, False, False)

                                If HasParent() Then
                                    AddMfItemAfter(mt1, MfParent)
                                    mt2 = New MfMake
                                    MfParent.CopyObject(mt2, False, False)
                                    AddMfItemAfter(mt2, mt1)
                                    mt1.MfParent = mt2
                                    mt2.Children.Add(mt1, Nothing, Nothing, Nothing)
                                Else
                                    AddMfItemAfter(mt1, Me)
                                End If
                            Else
                                mt1 = Me
                            End If

                            Dim vv() As String
                            ' Row iCd supplies this object's values from left to right, one cell
                            ' per "=" entry, so each row needs at least iP cells.
                            vv = Split(v(iCd), vbTab)
                            iP = 0
                            For iC = 0 To UBound(p)
                                iV = InStr(p(iC), "=")
                                If iV > 0 Then
                                    p(iC) = Left(p(iC), iV) & vv(iP)
                                    iP += 1
                                End If
                            Next iC

                            mt1.LoopStr = "{" & Join(p, ":") & "}" & c
                            mt1.CommentStr = ""
                            mt1.CalcPoints(False)
                        Next iCd
                    End If

                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' For a group, the value is read from a child. With FundType "" it comes from the first child
    ''' (index 1). With "bargraph" it comes from the first closed child whose first three points
    ''' make a right-angled corner, comparing the default indexer on one side and DataY on the
    ''' other. In every other case it comes from MfHead.
    ''' </summary>
    Public Property FillAlpha() As Integer
        Get
            If FigType = FigTypeConstants.FIG_GROUP Then
                If ChildrenCount() > 0 Then
                    Select Case FundType
                        Case ""
                            Return Children(1).FillAlpha
                        Case "bargraph"
                            For Each mf As MfMake In Children
                                If mf.Closed Then
                                    If mf(0) = mf(1) AndAlso mf.DataY(1) = mf.DataY(2) Then
                                        Return mf.FillAlpha
                                    ElseIf mf.DataY(0) = mf.DataY(1) AndAlso mf(1) = mf(2) Then
                                        Return mf.FillAlpha
                                    End If
                                End If
                            Next mf
                    End Select
                End If
            End If
            ' The setter writes only MfHead. For a group the getter may report a child's value
            ' instead, so a value just set may not be what is read back.
            Return MfHead.m_FillAlpha
        End Get
        Set(ByVal value As Integer)
            ' Negative values become 0. No upper limit is applied, unlike LineAlphaInverse.
            If value < 0 Then value = 0
            MfHead.m_FillAlpha = value
        End Set
    End Property

    Public Property LineAlphaInverse() As Integer
        Get
            Return MfHead.m_LineAlphaInverse
        End Get
        Set(ByVal value As Integer)
            ' Clamps to 0–255; for example, 300 is stored as 255 and −5 as 0.
            If value < 0 Then value = 0
            If value > 255 Then value = 255
            MfHead.m_LineAlphaInverse = value
        End Set
    End Property

    ''' <summary>
    ''' For each comma-separated name in t, stores the value of the first CommentStr line
    ''' "name=value" with the same name, ignoring case and outer spaces. Values go into s in the
    ''' order of the names. A name with no match leaves Nothing in its slot. Example: CommentStr
    ''' "A=1" CRLF "B= 2" and t "a, c, b" give {"1", Nothing, "2"} and return False. The result is
    ''' True only when every name matched.
    ''' </summary>
    Public Function CopyComment(ByVal t As String, _
                                ByRef s() As String) As Boolean

        Dim p As Integer, c As String
        Dim v() As String
        Dim i As Integer, iV As Integer
        Dim nComment As Integer, nMatch As Integer

        ' An empty CommentStr returns False and leaves s untouched.
        If Len(CommentStr) = 0 Then Exit Function

        ' Room for 101 names. Each non-empty name takes a slot, so t may hold at most that many.
        ReDim s(100)
        v = Split(CommentStr, vbCrLf)
        Do
            p = InStr(t, ",")
            If p > 0 Then
                c = UCase(Trim(Microsoft.VisualBasic.Left(t, p - 1)))
                t = Mid(t, p + 1)
            Else
                c = UCase(Trim(t))
                t = ""
            End If
            ' Empty entries such as ",," are skipped and take no slot. If t holds no names at all,
            ' s ends up empty and the result is True.
            If Len(c) > 0 Then
                For i = 0 To UBound(v)
                    iV = InStr(v(i), "=")
                    If iV > 0 Then
                        If UCase(Trim(Left(v(i), iV - 1))) = c Then
                            s(nComment) = LTrim(Mid(v(i), iV + 1))
                            nMatch += 1
                            Exit For
                        End If
                    End If
                Next i
                nComment += 1
            End If
        Loop While Len(t) > 0

        ' Shrinks s to the number of names actually read.
        ReDim Preserve s(nComment - 1)
        CopyComment = (nComment = nMatch)
    End Function

    ''' <summary>
    ''' Finds the first CommentStr line whose name matches s, ignoring case and spaces. It evaluates
    ''' the text after "=" and returns its Real part in v with True. If nothing matches, it returns
    ''' False and leaves v unchanged.
    ''' </summary>
    Public Function GetCommentValue(ByVal s As String, _
                                    ByRef v As Single) As Boolean

        Dim t() As String
        Dim i As Integer, iV As Integer

        If Len(CommentStr) = 0 Then Exit Function

        t = Split(CommentStr, vbCrLf)
        For i = 0 To UBound(t)
            iV = InStr(t(i), "=")
            If iV > 0 Then
                If UCase(Trim(Left(t(i), iV - 1))) = UCase(Trim(s)) Then
                    v = Eval(Mid(t(i), iV + 1)).Real
                    Return True
                End If
            End If
        Next i

    End Function


End Class
