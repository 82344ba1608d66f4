' Splits line and curve objects into pieces, or keeps a run of their vertices, at vertex numbers
' the user types. Each menu handler wraps a DoMenu routine between StartMenuNotF2 and EndMenu.
' That routine collects the selected top-level objects (or qualifying children of selected
' groups), checks the typed numbers against vertex counts, asks once about spline end vectors,
' records one undo step and then trims vertices. Class-level fields keep the last typed input and
' remembered dialog answers, so repeating a menu reuses them. Dividing a grouped line clones its
' parent group for each new piece and can refit each group's rectangle to its line through
' ResizeLineGroup.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Last text typed into the divide-from-start and divide-from-end prompts; passed to GInputBox
    ''' as the default and reread for every object in the divide loop.
    ''' </summary>
    Dim sLastEditVertexDivideNum_Start As String
    Dim sLastEditVertexDivideNum_End As String
    ''' <summary>
    ''' Extra buffers handed to GInputBox alongside the last-input strings, one per divide prompt.
    ''' </summary>
    Dim sBufEditVertexDivideNum_Start As String
    Dim sBufEditVertexDivideNum_End As String
    ''' <summary>
    ''' Set from the message box check state once the spline question has been answered; after that
    ''' SplineCheck skips the question and bSplineDividedHasVector keeps its earlier answer.
    ''' </summary>
    Dim bNoConfirmSplineVector As Boolean
    Dim bSplineDividedHasVector As Boolean
    ''' <summary>
    ''' Remembered choice for the bounding-box question, passed to ChooseBoxEx2 each time a grouped
    ''' active object is divided.
    ''' </summary>
    Dim nUpdateBoundingBox As Integer
    ''' <summary>
    ''' Last text typed into the three extract prompts (from start, from end, middle range),
    ''' including any ",X" and ",C" options.
    ''' </summary>
    Dim sCutVertexNum_End As String
    Dim sCutVertexNum_Start As String
    Dim sCutVertexNum_Between As String
    ''' <summary>
    ''' Counterparts of the divide spline flags for the extract commands, used by SplineCheck2 so
    ''' the two commands remember their answers separately.
    ''' </summary>
    Dim bNoConfirmSplineVector2 As Boolean
    Dim bSplineCutHasVector As Boolean
    ''' <summary>
    ''' GInputBox buffers for the three extract prompts.
    ''' </summary>
    Dim sBufCutVertexNum_Start As String
    Dim sBufCutVertexNum_End As String
    Dim sBufCutVertexNum_Between As String
    ''' <summary>
    ''' Calculates m's points, inserts it in the page list before mg and makes it a child of mg.
    ''' When ma has children, a copy of ma's first child is made into a visible line marker,
    ''' inserted before m and attached as m's child. m is passed ByRef and set to Nothing at the
    ''' end, so the caller's variable no longer refers to the object.
    ''' </summary>
    Private Sub AddGroupSegment(ByRef m As MfMake, ByRef ma As MfMake, ByRef mg As MfMake)
        m.CalcPoints(False)
        AddMfItemBefore(m, mg)
        mg.Children.Add(m, Nothing, Nothing, Nothing)
        m.MfParent = mg
        If ma.ChildrenCount() > 0 Then
            Dim mc As New MfMake
            ma.Children.Item(1).CopyGroup(mc)
            mc.GroupApply("IsLineMarker", True)
            mc.GroupApply("Invisible", False)
            AddGroupBefore(mc, m)
            m.Children.Add(mc, Nothing, Nothing, Nothing)
            mc.MfParent = m
        End If
        m = Nothing
    End Sub
    ''' <summary>
    ''' Same steps as AddGroupSegment but without a parent group: m is selected and inserted before
    ''' ma in the page list, and gets the marker copy of ma's first child when ma has children. The
    ''' caller's reference is cleared on return.
    ''' </summary>
    Private Sub AddSegment(ByRef m As MfMake, ByRef ma As MfMake)
        m.CalcPoints(False)
        m.Selected = True
        AddMfItemBefore(m, ma)
        If ma.ChildrenCount() > 0 Then
            Dim mc As New MfMake
            ma.Children.Item(1).CopyGroup(mc)
            mc.GroupApply("IsLineMarker", True)
            mc.GroupApply("Invisible", False)
            AddGroupBefore(mc, m)
            m.Children.Add(mc, Nothing, Nothing, Nothing)
            mc.MfParent = m
        End If
        m = Nothing
    End Sub
    ''' <summary>
    ''' The Try block swallows any exception so that EndMenu always follows StartMenuNotF2; Index 0
    ''' counts split positions from the start point.
    ''' </summary>
    Private Sub MenuVertexDivideByNum_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexDivideByNum_Start.Click
        StartMenuNotF2(sender, "数を指定して頂点の分離")
        Try
            DoMenuVertexDivNum(0)
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Index 1 counts split positions from the end point.
    ''' </summary>
    Private Sub MenuVertexDivideByNum_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexDivideByNum_End.Click
        StartMenuNotF2(sender, "数を指定して頂点の分離")
        Try
            DoMenuVertexDivNum(1)
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Rewrites the parent group of m as a four-vertex rectangle. nResize follows the bounding-box
    ''' dialog's choices: 1 takes all of m's bounds, 2 only its X range and 3 only its Y range, with
    ''' the parent's current bounds kept on the other axis. 0, any other value, or a parentless m
    ''' leaves the parent untouched. Example: with a parent spanning 0..100 by 0..50 and m spanning
    ''' X 20..60, nResize 2 gives a rectangle with X 20..60 and Y 0..50.
    ''' </summary>
    Private Sub ResizeLineGroup(ByVal m As MfMake, ByVal nResize As Integer)
        If m.NoParent = False Then
            Dim mp As MfMake
            Dim x1 As Single, y1 As Single, x2 As Single, y2 As Single
            mp = m.MfParent
            x1 = mp.MinX()
            x2 = mp.MaxX()
            y1 = mp.MinY()
            y2 = mp.MaxY()
            Select Case nResize
                Case 1
                    x1 = m.MinX()
                    x2 = m.MaxX()
                    y1 = m.MinY()
                    y2 = m.MaxY()
                Case 2
                    x1 = m.MinX()
                    x2 = m.MaxX()
                Case 3
                    y1 = m.MinY()
                    y2 = m.MaxY()
            End Select
            If 1 <= nResize And nResize <= 3 Then
                mp.ClearData()
                ' Corners are added as (minX,maxY), (maxX,maxY), (maxX,minY), (minX,minY), and
                ' CalcPoints then refreshes the parent's derived points.
                mp.AddData(x1, y2)
                mp.AddData(x2, y2)
                mp.AddData(x2, y1)
                mp.AddData(x1, y1)
                mp.CalcPoints(False)
            End If
            mp = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Splits each selected dividable object at the comma-separated vertex positions the user
    ''' types, and the split vertex is kept on both pieces. Index 0 counts positions from the start
    ''' point and Index 1 from the end. The range shown in the prompt uses the active object's
    ''' vertex count, but each object is checked against its own remaining count.
    ''' </summary>
    Private Sub DoMenuVertexDivNum(ByVal Index As Short)
        Dim bUndo As Boolean
        Dim nUpdate As Integer
        If MfActive Is Nothing Then
            Exit Sub
        End If
        If MfActive.CanDivide() = False Then
            Exit Sub
        End If
        Dim cSplit As New MfPageObj
        ' Only top-level selected objects are collected; for a group, only its first child is
        ' split, not the group itself.
        For Each m As MfMake In MfCollection(MfPage)
            If m.Selected And m.NoParent Then
                If m.CanDivide() Then
                    If m.FigType = FigTypeConstants.FIG_GROUP Then
                        cSplit.Add(m.Children.Item(1), Nothing, Nothing, Nothing)
                    Else
                        cSplit.Add(m, Nothing, Nothing, Nothing)
                    End If
                End If
            End If
        Next
        If cSplit.Count() = 0 Then
            Exit Sub
        End If
        Dim nvmax As Integer
        If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
            nvmax = MfActive.Children.Item(1).VertexCount()
        Else
            nvmax = MfActive.VertexCount()
        End If
        Dim s As String
        Dim vert1 As Integer, vert2 As Integer, vert3 As Integer
        Dim ss As String
        Dim mx As MfMake
        Dim mg As MfMake
        ss = "）で指定してください。<BR>カンマで区切って複数の分離点を指定することもできます。<BR>分離した頂点は重複します。"
        Select Case Index
            Case 0
                frmInput.SetHtmlHelp("vertexdivnum")
                ' An empty result means the prompt was cancelled.
                s = Narrow(GInputBox(Nothing, "アクティブオブジェクトの頂点数は" & nvmax & "です。<BR>分離したい頂点の位置を始点からの数（2～" & nvmax - 1 & ss, "", sLastEditVertexDivideNum_Start, "", sBufEditVertexDivideNum_Start, True))
                If Len(s) = 0 Then
                    Exit Sub
                End If
                sLastEditVertexDivideNum_Start = s
                ' A True result from SplineCheck means the user cancelled the spline question.
                If SplineCheck(bNoConfirmSplineVector, cSplit, bSplineDividedHasVector) Then
                    Exit Sub
                End If
                If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
                    ' The choices map to 0 = no update, 1 = both axes, 2 = X only and 3 = Y only.
                    ' Cancel or a closed dialog gives a value outside 0..3 and aborts. When the
                    ' active object is not a group, nUpdate stays 0 and ResizeLineGroup does
                    ' nothing.
                    nUpdate = ChooseBoxEx2(nUpdateBoundingBox, "", "分離した直線オブジェクトに合わせてグループの境界長方形を更新しますか。", New Object() {"更新しない(&N)", "更新する(&U)", "横方向のみ更新(&X)", "縦方向のみ更新(&Y)", "キャンセル#"})
                    If (nUpdate < 0) Or (nUpdate > 3) Then
                        Exit Sub
                    End If
                End If
                For Each m As MfMake In cSplit
                    s = sLastEditVertexDivideNum_Start
                    vert2 = 0
                    ' vert2 holds how many leading vertices have already been removed from m, so
                    ' each typed position, counted on the original object, is converted to a
                    ' position on the shrinking m. Example on 7 vertices with "3,5": the first
                    ' split at 3 leaves m as original 3..7 with vert2 = 2, and the second position
                    ' becomes 5 - 2 = 3 on m, which is original vertex 5. Positions must therefore
                    ' increase.
                    Do
                        vert1 = InStr(s, ",")
                        If vert1 = 0 Then
                            vert3 = CInt2(Eval(s).Real)
                            s = ""
                        Else
                            vert3 = CInt2(Eval(Strings.Left(s, vert1 - 1)).Real)
                            s = Mid(s, vert1 + 1)
                        End If
                        vert1 = vert3 - vert2
                        vert2 = vert2 + (vert1 - 1)
                        ' A position at or before the first vertex, or at or past the last
                        ' remaining one, stops the remaining positions for this object; earlier
                        ' splits stay.
                        If vert1 <= 1 Or m.VertexCount() <= vert1 Then
                            Exit Do
                        End If
                        ' Undo is recorded once, just before the first actual change, so a run
                        ' that makes no split records no undo.
                        If bUndo = False Then
                            SetUndo(Nothing)
                            bUndo = True
                        End If
                        ' mx is a copy inserted after m that keeps vertices 1..vert1 (TrimFromEnd
                        ' by count - vert1), while m drops vert1 - 1 leading vertices, so vertex
                        ' vert1 ends up on both. With 7 vertices and vert1 = 3, mx gets 3 vertices
                        ' and m keeps 5.
                        mx = New MfMake
                        m.CopyGroup(mx)
                        AddGroupAfter(mx, m)
                        mx.TrimFromEnd(m.VertexCount() - vert1, bSplineDividedHasVector, False)
                        m.TrimFromStart(vert1 - 1, bSplineDividedHasVector, False)
                        m.Selected = False
                        ' Active status moves to the piece holding the start side.
                        If m Is MfActive Then MfActive = mx
                        ' A grouped m has its parent cloned for the new piece, so each piece keeps
                        ' its own group. The clone is inserted after mx and takes over active
                        ' status if the original group had it.
                        If m.HasParent() Then
                            mg = New MfMake
                            m.MfParent.CopyObject(mg, False, False)
                            m.MfParent.Selected = False
                            If m.MfParent Is MfActive Then MfActive = mg
                            mg.Children.Add(mx, Nothing, Nothing, Nothing)
                            mx.MfParent = mg
                            AddMfItemAfter(mg, mx)
                            ResizeLineGroup(mx, nUpdate)
                        End If
                    Loop While Len(s) > 0
                    ' After all splits, m is the last piece, so its own parent group is refitted
                    ' here.
                    If m.HasParent() Then
                        ResizeLineGroup(m, nUpdate)
                    End If
                Next
            Case 1
                frmInput.SetHtmlHelp("vertexdivnum")
                s = Narrow(GInputBox(Nothing, "アクティブオブジェクトの頂点数は" & nvmax & "です。<BR>分離したい頂点の位置を終点からの数（2～" & nvmax - 1 & ss, "", sLastEditVertexDivideNum_End, "", sBufEditVertexDivideNum_End, True))
                If Len(s) = 0 Then
                    Exit Sub
                End If
                sLastEditVertexDivideNum_End = s
                If SplineCheck(bNoConfirmSplineVector, cSplit, bSplineDividedHasVector) Then
                    Exit Sub
                End If
                If MfActive.FigType = FigTypeConstants.FIG_GROUP Then
                    nUpdate = ChooseBoxEx2(nUpdateBoundingBox, "", "分離した直線オブジェクトに合わせてグループの境界長方形を更新しますか。", New Object() {"更新しない(&N)", "更新する(&U)", "横方向のみ更新(&X)", "縦方向のみ更新(&Y)", "キャンセル#"})
                    If (nUpdate < 0) Or (nUpdate > 3) Then
                        Exit Sub
                    End If
                End If
                For Each m As MfMake In cSplit
                    s = sLastEditVertexDivideNum_End
                    vert2 = 0
                    ' Mirrors the start case: vert2 counts vertices already removed from m's end,
                    ' and positions are counted back from the end point. Example on 7 vertices
                    ' with "3": mx keeps the last 3 vertices (TrimFromStart by 7 - 3 = 4) and m
                    ' drops 2 from its end, keeping original 1..5, so vertex 5 is shared.
                    Do
                        vert1 = InStr(s, ",")
                        If vert1 = 0 Then
                            vert3 = CInt2(Eval(s).Real)
                            s = ""
                        Else
                            vert3 = CInt2(Eval(Strings.Left(s, vert1 - 1)).Real)
                            s = Mid(s, vert1 + 1)
                        End If
                        vert1 = vert3 - vert2
                        vert2 = vert2 + (vert1 - 1)
                        If vert1 <= 1 Or m.VertexCount() <= vert1 Then
                            Exit Do
                        End If
                        If bUndo = False Then
                            SetUndo(Nothing)
                            bUndo = True
                        End If
                        mx = New MfMake
                        m.CopyGroup(mx)
                        AddGroupAfter(mx, m)
                        mx.TrimFromStart(mx.VertexCount() - vert1, bSplineDividedHasVector, False)
                        m.TrimFromEnd(vert1 - 1, bSplineDividedHasVector, False)
                        m.Selected = False
                        If m Is MfActive Then MfActive = mx
                        If m.HasParent() Then
                            mg = New MfMake
                            m.MfParent.CopyObject(mg, False, False)
                            m.MfParent.Selected = False
                            If m.MfParent Is MfActive Then MfActive = mg
                            mg.Children.Add(mx, Nothing, Nothing, Nothing)
                            mx.MfParent = mg
                            AddMfItemAfter(mg, mx)
                            ResizeLineGroup(mx, nUpdate)
                        End If
                    Loop While Len(s) > 0
                    ' ResizeLineGroup checks for a parent itself, so this call needs no HasParent
                    ' guard.
                    ResizeLineGroup(m, nUpdate)
                Next
        End Select
        ' Set even when every position was rejected and nothing was split.
        bEditFlag = True
        Redraw(False)
    End Sub
    ''' <summary>
    ''' Asks at most once per call whether split splines should get start or end vectors, using the
    ''' first spline in cShouldProcess; collections without splines pass silently. Returns True only
    ''' when the user cancels. When bNoConfirm is already set, nothing is asked and bNeedSetVector
    ''' keeps its previous value. After Yes or No, the message box check state is copied into
    ''' bNoConfirm.
    ''' </summary>
    Private Function SplineCheck(ByRef bNoConfirm As Boolean, ByRef cShouldProcess As MfPageObj, ByRef bNeedSetVector As Boolean) As Boolean
        If bNoConfirm Then
            Exit Function
        End If
        For Each m As MfMake In cShouldProcess
            If m.IsSpline() Then
                frmMsgBox.SetFeedback()
                Select Case GMsgBox("分離したスプライン曲線の形状が変わらないように始点または終点ベクトルを設定しますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                    Case vbYes
                        bNeedSetVector = True
                    Case vbNo
                        bNeedSetVector = False
                    Case vbCancel
                        SplineCheck = True
                        Exit Function
                End Select
                bNoConfirm = frmMsgBox.Checked()
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Index 0 keeps a run of vertices counted from the start point; the handlers below pass 1 for
    ''' the end point and 2 for a run starting at a given vertex.
    ''' </summary>
    Private Sub MenuVertexExtractByNum_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexExtractByNum_Start.Click
        StartMenuNotF2(sender, "頂点の切り出し")
        Try
            DoMenuVertexCutNum(0)
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub
    Private Sub MenuVertexExtractByNum_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexExtractByNum_End.Click
        StartMenuNotF2(sender, "頂点の切り出し")
        Try
            DoMenuVertexCutNum(1)
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub
    Private Sub MenuVertexExtractByNum_Middle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexExtractByNum_Middle.Click
        StartMenuNotF2(sender, "頂点の切り出し")
        Try
            DoMenuVertexCutNum(2)
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Builds the HTML head of the prompt; the minimum and maximum appear only when the collected
    ''' objects differ in vertex count.
    ''' </summary>
    Private Function MsgVertexCount(ByVal nn As Integer, ByVal nn_min As Integer, ByVal nn_max As Integer) As String
        Dim ss As String
        ss = "アクティブオブジェクトの頂点数は" & nn
        If nn_min = nn_max Then
            MsgVertexCount = ss & "です。"
        Else
            MsgVertexCount = ss & "<BR>最小頂点数は" & nn_min & "<BR>最大頂点数は" & nn_max & "です。"
        End If
    End Function
    ''' <summary>
    ''' Finds sOption in an upper-cased copy of tx, removes two characters at that position from tx
    ''' and returns True. Only the first occurrence is removed, and sOption must be upper case and
    ''' two characters long. Example: "5,x,c" with ",X" becomes "5,c". The caller strips spaces
    ''' first, so ", X" also matches.
    ''' </summary>
    Private Function GetOption(ByRef tx As String, ByVal sOption As String) As Boolean
        Dim n As Integer
        n = InStr(UCase(tx), sOption)
        If n > 0 Then
            tx = Strings.Left(tx, n - 1) & Mid(tx, n + 2)
            GetOption = True
        End If
    End Function
    ''' <summary>
    ''' The active object sets nvmax for the prompt and the range checks; for a group with empty
    ''' FundType, its first unlinked line or curve with more than two vertices is used instead. The
    ''' other selected objects are clipped as far as their own counts allow.
    ''' </summary>
    Private Sub DoMenuVertexCutNum(ByVal Index As Short)
        If MfActive Is Nothing Then
            Exit Sub
        End If
        If MfActive.CanCut() = False Then
            Exit Sub
        End If
        Dim mp As New MfPageObj
        Dim m As MfMake
        m = MfActive
        ' A group with empty FundType that has no such child aborts the command; a group with
        ' non-empty FundType stays as m and its own vertex count is used.
        If m.FigType = FigTypeConstants.FIG_GROUP Then
            If m.FundType = "" Then
                Dim mc As MfMake
                Dim f As Boolean
                f = False
                For Each mc In m.Children
                    If mc.FigType = FigTypeConstants.FIG_LINE OrElse mc.FigType = FigTypeConstants.FIG_CURVE Then
                        If (mc.NoPrev And mc.NoNext) = True Then
                            If mc.VertexCount() > 2 Then
                                m = mc
                                f = True
                                Exit For
                            End If
                        End If
                    End If
                Next
                If f = False Then
                    Exit Sub
                End If
            End If
        End If
        ' Unlike the divide command, every qualifying child of a selected group is collected. Only
        ' objects with both NoPrev and NoNext set and more than two vertices qualify.
        For Each mo As MfMake In MfCollection(MfPage)
            If mo.Selected And mo.NoParent Then
                If mo.FigType = FigTypeConstants.FIG_LINE OrElse mo.FigType = FigTypeConstants.FIG_CURVE Then
                    If (mo.NoPrev And mo.NoNext) = True Then
                        If mo.VertexCount() > 2 Then
                            mp.Add(mo, Nothing, Nothing, Nothing)
                        End If
                    End If
                ElseIf mo.FigType = FigTypeConstants.FIG_GROUP Then
                    If mo.FundType = "" Then
                        Dim mc As MfMake
                        For Each mc In mo.Children
                            If mc.FigType = FigTypeConstants.FIG_LINE OrElse mc.FigType = FigTypeConstants.FIG_CURVE Then
                                If (mc.NoPrev And mc.NoNext) = True Then
                                    If mc.VertexCount() > 2 Then
                                        mp.Add(mc, Nothing, Nothing, Nothing)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
        If mp.Count() = 0 Then
            Exit Sub
        End If
        Dim nvmax As Integer
        nvmax = m.VertexCount()
        Dim nvmin As Integer, nvmax2 As Integer
        nvmax2 = nvmax
        ' nvmin and nvmax2 start from the active object's count and widen across mp; they drive
        ' the -1 option and the upper limit when counts differ.
        nvmin = nvmax
        For Each m In mp
            If m.VertexCount() < nvmin Then
                nvmin = m.VertexCount()
            End If
            If m.VertexCount() > nvmax2 Then
                nvmax2 = m.VertexCount()
            End If
        Next
        Dim ss1 As String
        ss1 = "<BR 2>「, X」<LTEXT 6>切り出し後に元の横幅に合わせてX座標を伸縮します。"
        ' The ",C" hint appears only for a single object, and AddCopyBefore copies only the first
        ' collected object even when more are processed.
        If mp.Count() = 1 Then
            ss1 = ss1 & "<BR 2>「, C」<LTEXT 6>元のオブジェクトを残します。"
        End If
        Dim s As String
        Dim vert1 As Integer, vert2 As Integer, vert3 As Integer
        Dim bNormalize As Boolean, bKeepOriginal As Boolean
        Select Case Index
            Case 0
                If nvmin <> nvmax2 Then
                    ss1 = "<BR>-1を指定すると最小頂点数に合わせます。" & ss1
                End If
                frmInput.SetHtmlHelp("vertexextractnum")
                s = Narrow(GInputBox(Nothing, MsgVertexCount(nvmax, nvmin, nvmax2) & "<BR>始点側から切り出す頂点の数を（2～" & nvmax2 - 1 & "）で指定してください。" & ss1, "", sCutVertexNum_Start, "", sBufCutVertexNum_Start, True))
                If Len(s) = 0 Then
                    Exit Sub
                End If
                sCutVertexNum_Start = s
                s = Replace(s, " ", "")
                bNormalize = GetOption(s, ",X")
                bKeepOriginal = GetOption(s, ",C")
                vert1 = CInt2(Eval(s).Real)
                ' -1 clips every object to the smallest count; 0, 1 and other negatives abort. The
                ' upper limit is below the active count when all counts match, and below the
                ' largest count otherwise.
                Select Case vert1
                    Case -1
                        vert1 = nvmin
                    Case Is <= 1
                        Exit Sub
                    Case Else
                        If nvmin = nvmax2 Then
                            If nvmax <= vert1 Then
                                Exit Sub
                            End If
                        ElseIf nvmax2 <= vert1 Then
                            Exit Sub
                        End If
                End Select
                If SplineCheck2(bNoConfirmSplineVector2, mp, bSplineCutHasVector) Then
                    Exit Sub
                End If
                SetUndo(Nothing)
                If bKeepOriginal Then
                    AddCopyBefore(mp.Item(1))
                End If
                ' Objects with vert1 or fewer vertices are left as they are. Example: vert1 = 4
                ' trims a 10-vertex object by 6 from the end, leaving vertices 1..4, and skips a
                ' 3-vertex one.
                For Each m In mp
                    If vert1 < m.VertexCount() Then
                        m.TrimFromEnd(m.VertexCount() - vert1, bSplineCutHasVector, bNormalize)
                    End If
                Next
            Case 1
                frmInput.SetHtmlHelp("vertexextractnum")
                s = Narrow(GInputBox(Nothing, MsgVertexCount(nvmax, nvmin, nvmax2) & "<BR>終点側から切り出す頂点の数（2～" & nvmax2 - 1 & "）で指定してください。" & ss1, "", sCutVertexNum_End, "", sBufCutVertexNum_End, True))
                If Len(s) = 0 Then
                    Exit Sub
                End If
                sCutVertexNum_End = s
                s = Replace(s, " ", "")
                bNormalize = GetOption(s, ",X")
                bKeepOriginal = GetOption(s, ",C")
                vert1 = CInt2(Eval(s).Real)
                ' This case has no -1 option; -1 falls under the at-most-1 abort.
                If vert1 <= 1 Then
                    Exit Sub
                End If
                If nvmin = nvmax2 Then
                    If nvmax <= vert1 Then
                        Exit Sub
                    End If
                ElseIf nvmax2 <= vert1 Then
                    Exit Sub
                End If
                If SplineCheck2(bNoConfirmSplineVector2, mp, bSplineCutHasVector) Then
                    Exit Sub
                End If
                SetUndo(Nothing)
                If bKeepOriginal Then
                    AddCopyBefore(mp.Item(1))
                End If
                ' Keeps the last vert1 vertices by removing count - vert1 from the start.
                For Each m In mp
                    If vert1 < m.VertexCount() Then
                        m.TrimFromStart(m.VertexCount() - vert1, bSplineCutHasVector, bNormalize)
                    End If
                Next
            Case 2
                frmInput.SetHtmlHelp("vertexextractnum")
                s = Narrow(GInputBox(Nothing, MsgVertexCount(nvmax, nvmin, nvmax2) & "<BR>切り出し開始の頂点番号（始点が1）と切り出す頂点の数（2～" & nvmax2 - 1 & "）をカンマで区切って入力してください。<BR>切り出し開始の頂点番号だけを指定すると、指定した頂点から終点までを切り出します。" & ss1, "", sCutVertexNum_Between, "", sBufCutVertexNum_Between, True))
                If Len(s) = 0 Then
                    Exit Sub
                End If
                sCutVertexNum_Between = s
                s = Replace(s, " ", "")
                bNormalize = GetOption(s, ",X")
                bKeepOriginal = GetOption(s, ",C")
                ' vert1 is the first vertex kept (1-based) and vert3 is the number kept; a missing
                ' or zero count means "through the active object's last vertex".
                vert2 = InStr(s, ",")
                If vert2 > 0 Then
                    vert1 = CInt2(Eval(Strings.Left(s, vert2 - 1)).Real)
                    vert3 = CInt2(Eval(Mid(s, vert2 + 1)).Real)
                    If vert3 = 0 Then
                        vert3 = nvmax - (vert1 - 1)
                    End If
                Else
                    vert1 = CInt2(Eval(s).Real)
                    vert3 = nvmax - (vert1 - 1)
                End If
                ' Rejects ranges whose last vertex, vert1 + vert3 - 1, lies past the active
                ' object's count. Example with 10 vertices: "3,4" keeps 3..6 and passes because 3
                ' - 2 + 4 = 5 < 10; "3" alone gives vert3 = 8, which keeps vertices 3..10.
                If vert1 < 1 Or vert3 <= 1 Or nvmax <= vert1 - 2 + vert3 Then
                    Exit Sub
                End If
                If SplineCheck2(bNoConfirmSplineVector2, mp, bSplineCutHasVector) Then
                    Exit Sub
                End If
                SetUndo(Nothing)
                If bKeepOriginal Then
                    AddCopyBefore(mp.Item(1))
                End If
                For Each m In mp
                    ' The end is trimmed first so that both counts refer to the original
                    ' numbering: for "3,4" on 10 vertices, TrimFromEnd(4) leaves 1..6 and
                    ' TrimFromStart(2) leaves 3..6. Objects too short to hold the whole range are
                    ' skipped.
                    If vert1 - 2 + vert3 < m.VertexCount() Then
                        m.TrimFromEnd(m.VertexCount() - (vert1 - 1 + vert3), bSplineCutHasVector, bNormalize)
                        m.TrimFromStart(vert1 - 1, bSplineCutHasVector, bNormalize)
                    End If
                Next
        End Select
        bEditFlag = True
        Redraw(False)
    End Sub
    ''' <summary>
    ''' Same flow as SplineCheck, but with its own flags and a question about both start and end
    ''' vectors for the extract commands.
    ''' </summary>
    Private Function SplineCheck2(ByRef bNoConfirm As Boolean, ByRef cShouldProcess As MfPageObj, ByRef bNeedSetVector As Boolean) As Boolean
        If bNoConfirm Then
            Exit Function
        End If
        For Each m As MfMake In cShouldProcess
            If m.IsSpline() Then
                frmMsgBox.SetFeedback()
                Select Case GMsgBox("切り出したスプライン曲線の形状が変わらないように始点ベクトルと終点ベクトルを設定しますか。", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                    Case vbYes
                        bNeedSetVector = True
                    Case vbNo
                        bNeedSetVector = False
                    Case vbCancel
                        SplineCheck2 = True 'cancel
                        Exit Function
                End Select
                bNoConfirm = frmMsgBox.Checked()
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Sets pubDialogTitle directly rather than calling StartMenuNotF2 before
    ''' DoMenuVertexDelOne(0); EndMenu still runs after any exception.
    ''' </summary>
    Private Sub MenuVertexStart_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexStart_Delete.Click
        pubDialogTitle = "始点の削除"
        Try
            DoMenuVertexDelOne(0)
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Same pattern as the handler above, with Index 1 and the end-point deletion title.
    ''' </summary>
    Private Sub MenuVertexEnd_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexEnd_Delete.Click
        pubDialogTitle = "終点の削除"
        Try
            DoMenuVertexDelOne(1)
        Catch ex As Exception

        End Try
        EndMenu()
    End Sub
End Class
