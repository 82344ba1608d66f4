' Keeps the objects on a page consistent when a graph axis's limits or log flags change, and adds
' a few drawing, statistics and menu helpers to the main form. GraphAxisMapping compares the old
' and new limits and returns at once if nothing differs. Otherwise it reads the axis box and its
' data corners, then runs seven passes over MfCollection(MfPage), one for each kind of object that
' sits on the axis. Each pass collects candidates, asks the user through a ByRef answer that
' callers can reuse across calls, optionally sets an undo point, updates the objects and redraws.
' DrawAxisArea outlines axis groups on picCanvas through GDI, and SingleMeanSD turns point
' coordinates into a mean-and-spread "draw" plot.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Holds the menu item bound to the F2 key; F2KeyCommand casts it to ToolStripMenuItem, and
	''' Nothing means no command is assigned.
	''' </summary>
	Dim mF2Menu As Object

	''' <summary>
	''' Win32 LineDDA calls lpFunc for each point from (X1,Y1) up to, but not including, (X2,Y2),
	''' passing lpData; DrawAxisArea passes the device context as lpData.
	''' </summary>
	Private Declare Function LineDDA Lib "gdi32" (ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal lpFunc As LineDDADelegate, ByVal lpData As Integer) As Integer

	''' <summary>
	''' Returns the F2 command's caption without its accelerator suffix, for example "Copy(&amp;C)"
	''' becomes "Copy"; with no item bound it returns "なし".
	''' </summary>
	Public Function F2KeyCommand() As String
		' A failed cast or any other error is skipped, so the caller always gets a string back
		' rather than an exception.
		On Error Resume Next

		If mF2Menu Is Nothing Then
			F2KeyCommand = "なし"
		Else
			Dim nPos As Short
            Dim sMes As String
            sMes = DirectCast(mF2Menu, ToolStripMenuItem).Text
            ' InStr is 1-based and returns 0 when "(&" is absent; for "Copy(&C)" it returns 5, and
            ' Left keeps the first 4 characters.
            nPos = InStr(sMes, "(&", CompareMethod.Binary)
            If nPos > 0 Then
                sMes = VB.Left(sMes, nPos - 1)
            End If
            F2KeyCommand = sMes
        End If
	End Function

    '*** グラフ座標軸の変更に合わせて位置と大きさを修正 ***
    Private Sub GraphAxisMapping(ByVal mAxis As MfMake, ByRef ans1 As MsgBoxResult, ByRef ans2 As MsgBoxResult, ByRef ans3 As MsgBoxResult, ByRef ans4 As MsgBoxResult, ByRef ans5 As MsgBoxResult, ByRef ans6 As MsgBoxResult, ByVal limX1 As String, ByVal limY1 As String, ByVal limX2 As String, ByVal limY2 As String, ByVal bLogX As Boolean, ByVal bLogY As Boolean, ByVal limX1New As String, ByVal limY1New As String, ByVal limX2New As String, ByVal limY2New As String, ByVal bLogXNew As Boolean, ByVal bLogYNew As Boolean, Optional ByVal bSkipUndo As Boolean = False, Optional ByVal nDirection As Integer = 0)
        ' ans1..ans6 are ByRef: 0 means "not asked yet", so this method prompts and stores the
        ' answer, and a caller looping over several axes gets one prompt per kind. ans1 covers
        ' grouped lines, ans2 both functions and command plots, ans3 bar graphs, ans6 distribution
        ' graphs, ans4 basic figures and ans5 other axes.
        Dim mf As MfMake
        Dim bChgLimits As Boolean
        Dim mRef As MfMake
        Dim xmin, xmax, ymin, ymax As Single
        Dim py0min, py0max As Single
        Dim pymin, pymax As Single
        Dim nCount As Integer
        Dim nEscapement As Single
        Dim bSingle As Boolean
        Dim bPartial As Boolean
        Dim mc As MfMake
        Dim mList As MfPageObj
        Dim ddx As Single

        ' Limits are compared as strings, so "1" and "1.0" count as a change even though they
        ' evaluate equal.
        If limX1 <> limX1New Then
            bChgLimits = True
        End If
        If limY1 <> limY1New Then
            bChgLimits = True
        End If
        If limX2 <> limX2New Then
            bChgLimits = True
        End If
        If limY2 <> limY2New Then
            bChgLimits = True
        End If
        If bLogX <> bLogXNew Then
            bChgLimits = True
        End If
        If bLogY <> bLogYNew Then
            bChgLimits = True
        End If

        ' With no change there are no prompts, no undo point and no redraw.
        If Not bChgLimits Then
            GoTo EndSub
        End If

        ' The axis box in canvas units defines "on the axis" for every pass below.
        mRef = mAxis
        xmin = mRef.MinX
        xmax = mRef.MaxX
        ymin = mRef.MinY
        ymax = mRef.MaxY

        ' LimitAngle normalises the escapement. For 90 and 270 the axis is drawn rotated, so data
        ' corners 0 and 2 are carried into the unrotated frame. Example at 90 with xmin=10,
        ' ymin=20, ymax=50, DataY(0)=50, DataX(0)=10: ddx=10, py0min=10+50-50=10 and
        ' pymin=10+10=20.
        nEscapement = LimitAngle(mRef.FontEscapement)
        If nEscapement = 90 Then
            ddx = ymin - xmin
            py0min = xmin + ymax - mRef.DataY(0)
            pymin = ddx + mRef.DataX(0)
            py0max = xmin + ymax - mRef.DataY(2)
            pymax = ddx + mRef.DataX(2)

        ElseIf nEscapement = 270 Then
            ddx = xmin - ymin
            py0min = ddx + mRef.DataY(0)
            pymin = ymin + xmax - mRef.DataX(0)
            py0max = ddx + mRef.DataY(2)
            pymax = ymin + xmax - mRef.DataX(2)
        Else
            py0min = mRef.DataX(0)
            pymin = mRef.DataY(0)
            py0max = mRef.DataX(2)
            pymax = mRef.DataY(2)
        End If

        ' Only the reference copy is released; mAxis itself is still used by the later passes.
        mRef = Nothing

        ' First pass: top-level, mappable objects other than the axis whose box matches the axis
        ' box.
        mList = New MfPageObj
        For Each mf In MfCollection(MfPage)
            If Not (mf Is mAxis) Then
                If mf.NoParent Then
                    If mf.CanMap Then
                        If mf.PosSizeMatch(xmin, ymin, xmax, ymax, False) Then
                            mList.Add(mf, Nothing, Nothing, Nothing)
                        End If
                    End If
                End If
            End If
        Next

        '*** 座標軸上のグループ化された直線オブジェクトの頂点を再マッピング ***
        bSingle = False
        If mList.Count > 0 Then
            ' bSingle records that this call asked the question itself; only then is an undo point
            ' set here, so a pre-answered call relies on its caller for undo.
            If ans1 = 0 Then
                bSingle = True
                frmMsgBox.SetHtmlHelp("mapping")
                ans1 = GMsgBox("座標軸の変更に合わせて、座標軸上のグループ化された直線オブジェクトの頂点を再マッピングしますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxHelp, "", Nothing, 0)
            End If
            If ans1 = MsgBoxResult.Yes Then
                If bSingle And Not bSkipUndo Then SetUndo(Nothing)
                For Each mf In mList
                    If mf.CanMap Then
                        ' On a rotated axis the object is first turned into the axis's unrotated
                        ' frame. After MapData2 it is turned back using the swapped extent, such
                        ' as xmin + (ymax - ymin) for 90. ClearOperation runs before each
                        ' rotation.
                        If nEscapement = 90 Then
                            ClearOperation()
                            mf.RotateRight(xmin, ymin, ymax)
                        ElseIf nEscapement = 270 Then
                            ClearOperation()
                            mf.RotateLeft(xmin, ymin, xmax)
                        End If
                        ' Old and new limit strings are evaluated to numbers here. A nonzero count
                        ' from MapData2 ends the loop, leaving the remaining objects unmapped.
                        nCount = mf.MapData2(py0min, pymin, py0max, pymax, Eval(limX1).Real, Eval(limY1).Real, Eval(limX2).Real, Eval(limY2).Real, bLogX, bLogY, Eval(limX1New).Real, Eval(limY1New).Real, Eval(limX2New).Real, Eval(limY2New).Real, bLogXNew, bLogYNew, True)
                        If nEscapement = 90 Then
                            ClearOperation()
                            mf.RotateLeft(xmin, ymin, xmin + ymax - ymin)
                        ElseIf nEscapement = 270 Then
                            ClearOperation()
                            mf.RotateRight(xmin, ymin, ymin + xmax - xmin)
                        End If
                    End If
                    If nCount <> 0 Then
                        Exit For
                    End If
                Next
                ' Redraw runs once after all objects are mapped, not once per object.
                Redraw(False)
            End If
        End If

        '*** 座標軸上の関数オブジェクトの座標軸も変更 ***
        mList = New MfPageObj
        ' Second pass: top-level function objects with the same box and limits. For ungrouped
        ' containers (FundType "") at the same box, each matching child is collected instead of
        ' the group.
        For Each mf In MfCollection(MfPage)
            If Not (mf Is mAxis) Then
                If mf.NoParent Then
                    If mf.FigType = FigTypeConstants.FIG_FUNC1 Or mf.FigType = FigTypeConstants.FIG_FUNC2 Then
                        If mf.PosSizeMatch(xmin, ymin, xmax, ymax, False) Then
                            If mf.LimitMatch(limX1, limY1, limX2, limY2, bLogX, bLogY) Then
                                mList.Add(mf, Nothing, Nothing, Nothing)
                            End If
                        End If
                    ElseIf mf.FigType = FigTypeConstants.FIG_GROUP And mf.FundType = "" Then
                        If mf.PosSizeMatch(xmin, ymin, xmax, ymax, False) Then
                            For Each mc In mf.Children
                                If mc.PosSizeMatch(xmin, ymin, xmax, ymax, False) Then
                                    If mc.LimitMatch(limX1, limY1, limX2, limY2, bLogX, bLogY) Then
                                        mList.Add(mc, Nothing, Nothing, Nothing)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next

        bSingle = False
        If mList.Count > 0 Then
            ' ans2 is also the answer for the command-plot pass below, so a Yes or No given here
            ' is reused there without a second prompt.
            If ans2 = 0 Then
                bSingle = True
                ans2 = GMsgBox("座標軸の変更に合わせて、座標軸上の関数オブジェクトの座標軸も変更しますか。", MsgBoxStyle.YesNo, "", Nothing, 0)
            End If
            If ans2 = MsgBoxResult.Yes Then
                If bSingle And Not bSkipUndo Then SetUndo(Nothing)
                For Each mf In mList
                    With mf
                        ' ExchangeXY means the object's own X limits show the axis's Y range, so
                        ' the new Y limits go into its X fields and vice versa.
                        If .ExchangeXY Then
                            .LimX1Str = limY1New
                            .LimX2Str = limY2New
                            .LogX = bLogYNew
                            .LimY1Str = limX1New
                            .LimY2Str = limX2New
                            .LogY = bLogXNew
                        Else
                            .LimX1Str = limX1New
                            .LimX2Str = limX2New
                            .LogX = bLogXNew
                            .LimY1Str = limY1New
                            .LimY2Str = limY2New
                            .LogY = bLogYNew
                        End If
                        ' FuncRange and CalcPoints are called after all six fields are set, so the
                        ' curve is rebuilt once against the new limits.
                        .FuncRange()
                        .CalcPoints(False)
                    End With
                Next
                Redraw(False)
            End If
        End If

        '*** 座標軸上の棒グラフの座標軸も変更 ***
        mList = ScaleTargets("bargraph", mAxis, xmin, ymin, xmax, ymax, limX1, limY1, limX2, limY2, bPartial)
        ' bPartial is read after the pass to warn about bar graphs that only partly overlap the
        ' axis.
        bSingle = False
        If mList.Count > 0 Then
            If ans3 = 0 Then
                bSingle = True
                ans3 = GMsgBox("座標軸の変更に合わせて、座標軸上の棒グラフの座標軸も変更しますか。", MsgBoxStyle.YesNo, "", Nothing, 0)
            End If
            If ans3 = MsgBoxResult.Yes Then
                If bSingle And Not bSkipUndo Then SetUndo(Nothing)
                For Each mf In mList
                    With mf
                        If .ExchangeXY Then
                            ' Bit 128 of BGStyle is flipped when the new range runs the other way.
                            ' Example: BGMin "0", BGMax "100" gives Sign(-100) = -1, while new
                            ' limits "100","0" give +1, so the bit toggles.
                            If System.Math.Sign(Eval(.BGMin).Real - Eval(.BGMax).Real) <> System.Math.Sign(Eval(limX1New).Real - Eval(limX2New).Real) Then
                                .BGStyle = .BGStyle Xor 128
                            End If
                            .BGMin = limX1New
                            .BGMax = limX2New
                        Else
                            If System.Math.Sign(Eval(.BGMin).Real - Eval(.BGMax).Real) <> System.Math.Sign(Eval(limY1New).Real - Eval(limY2New).Real) Then
                                .BGStyle = .BGStyle Xor 128
                            End If
                            .BGMin = limY1New
                            .BGMax = limY2New
                        End If
                    End With
                    ' Each bar graph is rebuilt right after its limits change, before the next one
                    ' is touched.
                    UpdateBarGraph(mf)
                Next
                Redraw(False)
            End If
        End If
        ' The partial-overlap notice is shown only when this call prompted, so a batch of
        ' pre-answered calls does not repeat it.
        If bSingle Then
            If bPartial Then GMsgBox("棒グラフの一部だけが座標軸上に重なって配置されています。<BR>これらの棒グラフの座標軸は変更されていません。", MsgBoxStyle.Information, "", Nothing, 0)
        End If

        '*** 座標軸上の分布グラフの座標軸も変更 ***
        mList = ScaleTargets("bunpu", mAxis, xmin, ymin, xmax, ymax, limX1, limY1, limX2, limY2, bPartial)
        bSingle = False
        If mList.Count > 0 Then
            ' Distribution graphs use ans6 and repeat the bar-graph range and direction logic.
            If ans6 = 0 Then
                bSingle = True
                ans6 = GMsgBox("座標軸の変更に合わせて、座標軸上の分布グラフの座標軸も変更しますか。", MsgBoxStyle.YesNo, "", Nothing, 0)
            End If
            If ans6 = MsgBoxResult.Yes Then
                If bSingle And Not bSkipUndo Then SetUndo(Nothing)
                For Each mf In mList
                    With mf
                        If .ExchangeXY Then
                            If System.Math.Sign(Eval(.BGMin).Real - Eval(.BGMax).Real) <> System.Math.Sign(Eval(limX1New).Real - Eval(limX2New).Real) Then
                                .BGStyle = .BGStyle Xor 128
                            End If
                            .BGMin = limX1New
                            .BGMax = limX2New
                        Else
                            If System.Math.Sign(Eval(.BGMin).Real - Eval(.BGMax).Real) <> System.Math.Sign(Eval(limY1New).Real - Eval(limY2New).Real) Then
                                .BGStyle = .BGStyle Xor 128
                            End If
                            .BGMin = limY1New
                            .BGMax = limY2New
                        End If
                    End With
                    ' The limits are set first and then UpdateBunpuGraph rebuilds the graph from
                    ' them.
                    UpdateBunpuGraph(mf, False, 0, 0)
                Next
                Redraw(False)
            End If
        End If
        If bSingle Then
            If bPartial Then GMsgBox("分布グラフの一部だけが座標軸上に重なって配置されています。<BR>これらの分布グラフの座標軸は変更されていません。", MsgBoxStyle.Information, "", Nothing, 0)
        End If


        '*** 座標軸上のコマンドプロットの座標軸も変更 ***
        mList = New MfPageObj
        ' Fifth pass: top-level "draw" groups (command plots). The low 7 bits of GAStyle select
        ' which axis dimension must match.
        For Each mf In MfCollection(MfPage)
            If Not (mf Is mAxis) Then
                If mf.NoParent And mf.FigType = FigTypeConstants.FIG_GROUP And mf.FundType = "draw" Then
                    Select Case (mAxis.GAStyle And &H7F)
                        Case GraphStyleXYConstants.TripleGraph, GraphStyleXYConstants.LinearConstGraph
                            ' Triple and linear-const styles match only in X: the plot must lie
                            ' within the axis's vertical span, its left and right edges must be
                            ' within 0.0001 of the axis, and its X limits (its Y limits if
                            ' exchanged) must equal the old ones.
                            If ymin <= mf.MinY And mf.MaxY <= ymax Then
                                If Math.Abs(xmin - mf.MinX) <= 0.0001 Then
                                    If Math.Abs(xmax - mf.MaxX) <= 0.0001 Then
                                        If IIf(mf.ExchangeXY, mf.LimY1Str, mf.LimX1Str) = limX1 Then
                                            If IIf(mf.ExchangeXY, mf.LimY2Str, mf.LimX2Str) = limX2 Then
                                                If IIf(mf.ExchangeXY, mf.LogY, mf.LogX) = bLogX Then
                                                    mList.Add(mf, Nothing, Nothing, Nothing)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        ' Bar-type styles mirror the X case for Y: the plot must lie within the
                        ' horizontal span, its top and bottom must match, and its Y-side limits
                        ' must equal the old ones.
                        Case GraphStyleXYConstants.BarGraph, GraphStyleXYConstants.LinearBGraph, GraphStyleXYConstants.LogareBGraph, GraphStyleXYConstants.Log2BGraph

                            If xmin <= mf.MinX And mf.MaxX <= xmax Then
                                If Math.Abs(ymin - mf.MinY) <= 0.0001 Then
                                    If Math.Abs(ymax - mf.MaxY) <= 0.0001 Then
                                        If IIf(mf.ExchangeXY, mf.LimX1Str, mf.LimY1Str) = limY1 Then
                                            If IIf(mf.ExchangeXY, mf.LimX2Str, mf.LimY2Str) = limY2 Then
                                                If IIf(mf.ExchangeXY, mf.LogX, mf.LogY) = bLogY Then
                                                    mList.Add(mf, Nothing, Nothing, Nothing)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        ' All other styles require the full box and all limits to match.
                        Case Else
                            If mf.PosSizeMatch(xmin, ymin, xmax, ymax, False) Then
                                If mf.LimitMatch(limX1, limY1, limX2, limY2, bLogX, bLogY) Then
                                    mList.Add(mf, Nothing, Nothing, Nothing)
                                End If
                            End If
                    End Select
                End If
            End If
        Next

        bSingle = False
        If mList.Count > 0 Then
            If ans2 = 0 Then
                bSingle = True
                ans2 = GMsgBox("座標軸の変更に合わせて、座標軸上のコマンドプロットの座標軸も変更しますか。", MsgBoxStyle.YesNo, "", Nothing, 0)
            End If
            If ans2 = MsgBoxResult.Yes Then
                If bSingle And Not bSkipUndo Then SetUndo(Nothing)
                For Each mf In mList
                    With mf
                        ' Only the dimension that was matched is rewritten, so a plot keeps its
                        ' own range on the other axis.
                        Select Case (mAxis.GAStyle And &H7F)
                            Case GraphStyleXYConstants.TripleGraph, GraphStyleXYConstants.LinearConstGraph
                                If .ExchangeXY Then
                                    .LimY1Str = limX1New
                                    .LimY2Str = limX2New
                                    .LogY = bLogXNew
                                Else
                                    .LimX1Str = limX1New
                                    .LimX2Str = limX2New
                                    .LogX = bLogXNew
                                End If

                            Case GraphStyleXYConstants.BarGraph, GraphStyleXYConstants.LinearBGraph, GraphStyleXYConstants.LogareBGraph, GraphStyleXYConstants.Log2BGraph
                                If .ExchangeXY Then
                                    .LimX1Str = limY1New
                                    .LimX2Str = limY2New
                                    .LogX = bLogYNew
                                Else
                                    .LimY1Str = limY1New
                                    .LimY2Str = limY2New
                                    .LogY = bLogYNew
                                End If

                            Case Else
                                If .ExchangeXY Then
                                    .LimX1Str = limY1New
                                    .LimX2Str = limY2New
                                    .LogX = bLogYNew

                                    .LimY1Str = limX1New
                                    .LimY2Str = limX2New
                                    .LogY = bLogXNew
                                Else
                                    .LimX1Str = limX1New
                                    .LimX2Str = limX2New
                                    .LogX = bLogXNew

                                    .LimY1Str = limY1New
                                    .LimY2Str = limY2New
                                    .LogY = bLogYNew
                                End If
                        End Select
                    End With
                    ' UpdateDrawPlot re-renders the plot's command script against the new limits.
                    UpdateDrawPlot(mf, True)
                Next
                Redraw(False)
            End If
        End If

        '*** 座標軸上の基本図形の位置は再マッピング ***
        mList = New MfPageObj
        ' Sixth pass: basic figures and fundamental groups strictly inside the axis box; one
        ' touching an edge is excluded.
        For Each mf In MfCollection(MfPage)
            If Not (mf Is mAxis) Then
                If mf.NoParent And (mf.FigType = FigTypeConstants.FIG_FUNDAMENTAL Or mf.IsGroupFundamental()) Then
                    If xmin < mf.MinX And mf.MaxX < xmax Then
                        If ymin < mf.MinY And mf.MaxY < ymax Then
                            mList.Add(mf, Nothing, Nothing, Nothing)
                        End If
                    End If
                End If
            End If
        Next

        bSingle = False
        If mList.Count > 0 Then
            If ans4 = 0 Then
                bSingle = True
                ans4 = GMsgBox("座標軸の変更に合わせて、座標軸上の基本図形の位置を再マッピングしますか。", MsgBoxStyle.YesNo, "", Nothing, 0)
            End If
            If ans4 = MsgBoxResult.Yes Then
                If bSingle And Not bSkipUndo Then SetUndo(Nothing)
                ' ClearOperation is called once, and each figure's position is rescaled from the
                ' old limits to the new ones, using the same corners as MapData2.
                ClearOperation()
                For Each mf In mList
                    mf.ScalePosition(py0min, pymin, py0max, pymax, Eval(limX1).Real, Eval(limY1).Real, Eval(limX2).Real, Eval(limY2).Real, bLogX, bLogY, Eval(limX1New).Real, Eval(limY1New).Real, Eval(limX2New).Real, Eval(limY2New).Real, bLogXNew, bLogYNew)
                Next
                Redraw(False)
            End If
        End If

        '*** 座標軸上の座標軸の目盛りの最小値と最大値を変更 ***
        mList = New MfPageObj
        ' Last pass: other axis groups that occupy exactly the same box.
        For Each mf In MfCollection(MfPage)
            If Not (mf Is mAxis) Then
                If mf.NoParent And mf.FigType = FigTypeConstants.FIG_GROUP And mf.FundType = "axis" Then
                    If mf.PosSizeMatch(xmin, ymin, xmax, ymax, False) Then
                        mList.Add(mf, Nothing, Nothing, Nothing)
                    End If
                End If
            End If
        Next

        bSingle = False
        If mList.Count > 0 Then
            If ans5 = 0 Then
                bSingle = True
                ans5 = GMsgBox("座標軸の変更に合わせて、同じ位置にある座標軸の目盛りの最小値と最大値を変更しますか。", MsgBoxStyle.YesNo, "", Nothing, 0)
            End If
            If ans5 = MsgBoxResult.Yes Then
                If bSingle And Not bSkipUndo Then SetUndo(Nothing)
                For Each mf In mList
                    With mf
                        ' nDirection bit 2 leaves X unchanged and bit 1 leaves Y unchanged. The
                        ' default 0 updates both; for example, nDirection=2 updates only Y.
                        If (nDirection And 2) = 0 Then
                            .LimX1Str = limX1New
                            .LimX2Str = limX2New
                            .LogX = bLogXNew
                        End If
                        If (nDirection And 1) = 0 Then
                            .LimY1Str = limY1New
                            .LimY2Str = limY2New
                            .LogY = bLogYNew
                        End If
                    End With
                    ' UpdateGraphAxis rebuilds each axis after its limits change, and Redraw
                    ' follows once the loop is done.
                    UpdateGraphAxis(mf, False)
                Next
                Redraw(False)
            End If
        End If

' Target of the early exit when no limit or log flag changed.
EndSub:

    End Sub

#Region "Data"
    ''' <summary>
    ''' Draws a one-pixel outline of every axis group on the page, scaled by ZoomCanvas. Each edge
    ''' is traced point by point through LineDDA with LineDDAProcSafe as the callback.
    ''' </summary>
    Private Sub DrawAxisArea()
        ' Errors are skipped so that ReleaseHdc and Dispose at the end still run.
        On Error Resume Next

        Dim mf As MfMake
        Dim DC1 As Integer
        Dim ghdc As IntPtr
        Dim PenL, OldPenL As Integer
        Dim nLineColor As Integer
        Dim xBegin, yBegin As Integer
        Dim xEndO, yEndO As Integer
        Dim g As System.Drawing.Graphics
        g = picCanvas.CreateGraphics()
        ghdc = g.GetHdc()
        ' The raw handle is passed to GDI as an Integer; GetHdc must be matched by ReleaseHdc
        ' before the Graphics is disposed.
        DC1 = ghdc.ToInt32()

        For Each mf In MfCollection(MfPage)
            If mf.FigType = FigTypeConstants.FIG_GROUP Then
                If mf.FundType = "axis" Then
                    With mf
                        xBegin = CInt2(ZoomCanvas * .MinX)
                        yBegin = CInt2(ZoomCanvas * .MinY)
                        xEndO = CInt2(ZoomCanvas * .MaxX)
                        yEndO = CInt2(ZoomCanvas * .MaxY)
                        nLineColor = .LineColor
                    End With
                    ' A solid pen in the axis's line color is selected into the DC, and the
                    ' previous pen is kept for restoring.
                    PenL = CreatePen(PENSTYLE.PS_SOLID, 1, nLineColor)
                    OldPenL = SelectObject(DC1, PenL)
                    ' InitDDA resets the callback's state before each rectangle.
                    InitDDA()
                    ' The four edges run top, right, bottom, left. Each call stops one point short
                    ' of its end, which is the next edge's start point.
                    Call LineDDA(xBegin, yBegin, xEndO, yBegin, AddressOf LineDDAProcSafe, DC1)
                    Call LineDDA(xEndO, yBegin, xEndO, yEndO, AddressOf LineDDAProcSafe, DC1)
                    Call LineDDA(xEndO, yEndO, xBegin, yEndO, AddressOf LineDDAProcSafe, DC1)
                    Call LineDDA(xBegin, yEndO, xBegin, yBegin, AddressOf LineDDAProcSafe, DC1)
                    ' Selecting the old pen back returns the created pen, which is then deleted,
                    ' so each rectangle's pen is freed.
                    Call DeleteObject(SelectObject(DC1, OldPenL))
                End If
            End If
        Next

        g.ReleaseHdc()
        g.Dispose()
        g = Nothing

    End Sub

    ''' <summary>
    ''' Averages n points and adds a marker with optional error bars as a new "draw" plot. nMode 1
    ''' gives the sample SD (n-1), 2 the population SD, 3 the standard error, and 4 sqrt(var/n)
    ''' times inv_t(0.025, n-1); 0 draws no bars. Example: xr={1,3} has mean 2 and squared sum 2,
    ''' giving 1.414 for mode 1, 1 for mode 2 and 1 for mode 3.
    ''' </summary>
    Private Sub SingleMeanSD(ByVal nMode As Integer, ByVal nErrStyleX As Integer, ByVal nErrStyleY As Integer, ByVal vErrLen As Single, ByVal vMarkerSize As Single, ByVal xr() As Single, ByVal yr() As Single, ByVal n As Integer)
        Dim mRef As MfMake
        Dim vMean, vStdDev, ssum, vStdDevY As Double
        Dim i As Integer
        Dim xMin, xLim1, xRate, yMax, yLim1, yRate As Double
        Dim mf As MfMake
        Dim strLog As String

        For i = 0 To n - 1
            vMean = vMean + xr(i)
            ssum = ssum + yr(i)
        Next
        ' Division is floating point, so n=0 yields NaN rather than an error, and n=1 does the
        ' same for modes 1, 3 and 4.
        vMean = vMean / n
        ssum = ssum / n

        For i = 0 To n - 1
            vStdDev = vStdDev + (xr(i) - vMean) * (xr(i) - vMean)
            vStdDevY = vStdDevY + (yr(i) - ssum) * (yr(i) - ssum)
        Next

        Select Case nMode
            Case 1
                vStdDev = System.Math.Sqrt(vStdDev / (n - 1))
                vStdDevY = System.Math.Sqrt(vStdDevY / (n - 1))
            Case 2
                vStdDev = System.Math.Sqrt(vStdDev / (n))
                vStdDevY = System.Math.Sqrt(vStdDevY / (n))
            Case 3
                vStdDev = System.Math.Sqrt(vStdDev / (n - 1)) / System.Math.Sqrt(n)
                vStdDevY = System.Math.Sqrt(vStdDevY / (n - 1)) / System.Math.Sqrt(n)
            Case 4
                vStdDev = System.Math.Sqrt(vStdDev / n) * Eval("inv_t(0.025," & (n - 1) & ")").Real
                vStdDevY = System.Math.Sqrt(vStdDevY / n) * Eval("inv_t(0.025," & (n - 1) & ")").Real
        End Select

        ' With an axis found for the active object, the canvas-unit results are converted to axis
        ' units. Example: MinX 100, MaxX 300, LimX1 0, LimX2 10 give xRate 0.05, so a mean at 200
        ' becomes 5.
        If Not MfActive Is Nothing Then
            mRef = FindAxis(MfActive)
            If Not mRef Is Nothing Then
                xMin = mRef.MinX
                xLim1 = Eval(mRef.LimX1Str).Real
                xRate = (Eval(mRef.LimX2Str).Real - xLim1) / (mRef.MaxX - xMin)

                yMax = mRef.MaxY
                yLim1 = Eval(mRef.LimY1Str).Real
                ' Y is measured from MaxY because canvas y grows downward. yRate is negative when
                ' LimY2 > LimY1, so the scaled y spread can be negative, which flips where styles
                ' 0 and 1 point.
                yRate = (Eval(mRef.LimY2Str).Real - yLim1) / (mRef.MinY - yMax)

                vMean = xLim1 + (vMean - xMin) * xRate
                vStdDev = vStdDev * xRate
                ssum = yLim1 + (ssum - yMax) * yRate
                vStdDevY = vStdDevY * yRate
            End If
        End If

        ' The plot's content is a command script of "<BR>"-separated lines; it is stored in
        ' CommentStr and drawn by UpdateDrawPlot.
        strLog = ""

        If nMode <> 0 Then
            strLog = strLog & "GEOMETRICPEN 2" & "<BR>" 'ペン太さ
            strLog = strLog & "LINESTYLE 0" & "<BR>" '実線
            strLog = strLog & "ARROWSIZE " & vErrLen & "<BR>"

            ' Y style 0 draws toward ssum - spread, 1 toward ssum + spread, and 2 spans both with
            ' arrowheads at each end.
            Select Case nErrStyleY
                Case 0
                    strLog = strLog & "ARROWSTYLE 0|6" & "<BR>"
                    strLog = strLog & "VLINE " & CSng(vMean) & "|" & CSng(ssum) & "|" & CSng(ssum - vStdDevY) & "<BR>" '標準誤差バー
                Case 1
                    strLog = strLog & "ARROWSTYLE 0|6" & "<BR>"
                    strLog = strLog & "VLINE " & CSng(vMean) & "|" & CSng(ssum) & "|" & CSng(ssum + vStdDevY) & "<BR>" '標準誤差バー
                Case 2
                    strLog = strLog & "ARROWSTYLE 6|6" & "<BR>"
                    strLog = strLog & "VLINE " & CSng(vMean) & "|" & CSng(ssum - vStdDevY) & "|" & CSng(ssum + vStdDevY) & "<BR>" '標準誤差バー
            End Select

            ' For X the order is reversed: style 0 draws toward mean + spread and 1 toward mean -
            ' spread.
            Select Case nErrStyleX
                Case 0
                    strLog = strLog & "ARROWSTYLE 0|6" & "<BR>"
                    strLog = strLog & "HLINE " & CSng(vMean) & "|" & CSng(vMean + vStdDev) & "|" & CSng(ssum) & "<BR>" '標準誤差バー
                Case 1
                    strLog = strLog & "ARROWSTYLE 0|6" & "<BR>"
                    strLog = strLog & "HLINE " & CSng(vMean) & "|" & CSng(vMean - vStdDev) & "|" & CSng(ssum) & "<BR>" '標準誤差バー
                Case 2
                    strLog = strLog & "ARROWSTYLE 6|6" & "<BR>"
                    strLog = strLog & "HLINE " & CSng(vMean - vStdDev) & "|" & CSng(vMean + vStdDev) & "|" & CSng(ssum) & "<BR>" '標準誤差バー
            End Select

        End If

        ' A marker size of 0 falls back to 5 canvas units.
        If vMarkerSize = 0 Then vMarkerSize = 5
        strLog = strLog & "CIRCLE " & CSng(vMean) & "|" & CSng(ssum) & "|" & vMarkerSize & "<BR>" 'マーカー

        ' The new group takes its style from MfTemplate and its box from the active object, so
        ' callers must have an active object.
        mf = New MfMake
        CopyStyle(mf, MfTemplate)

        With mf
            .FigType = FigTypeConstants.FIG_GROUP
            .FundType = "draw"

            .SetDiagonal(MfActive.MinX, MfActive.MinY, MfActive.MaxX, MfActive.MaxY, False)
            .CalcPoints(False)

            ' Without an axis, the limits are set to the object's own box, with Y running from
            ' MaxY to MinY, so script values map one to one onto the canvas.
            If mRef Is Nothing Then
                .LimX1Str = CStr(MfActive.MinX)
                .LimY1Str = CStr(MfActive.MaxY)
                .LimX2Str = CStr(MfActive.MaxX)
                .LimY2Str = CStr(MfActive.MinY)
            Else
                .LimX1Str = mRef.LimX1Str
                .LimY1Str = mRef.LimY1Str
                .LimX2Str = mRef.LimX2Str
                .LimY2Str = mRef.LimY2Str
            End If
            .CommentStr = strLog

        End With

        ' The plot is added to the page before UpdateDrawPlot builds its contents, and is then
        ' made the active object.
        AddMfItem(mf)
        UpdateDrawPlot(mf, True)

        SetMfActive(mf, True)

    End Sub
#End Region

    ''' <summary>
    ''' Each popup fill handler passes one fill-style value to LetFillStyle.
    ''' </summary>
    Private Sub PopupMenuFillGradationRect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuFillGradationRect.Click
        LetFillStyle(FillStyleConstants.FSGradationRect)
    End Sub

    Private Sub PopupMenuFillGradationEllipse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuFillGradationEllipse.Click
        LetFillStyle(FillStyleConstants.FSGradationEllipse)
    End Sub

    Private Sub PopupMenuFillAlpha_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuFillAlpha.Click
        LetFillStyle(FillStyleConstants.FSAlphaBlend)
    End Sub

    Private Sub MenuData_SwapXY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuData_SwapXY.Click
        ' The menu caption becomes the dialog title. Errors from DoSwapDataXY are skipped, so
        ' EndMenu still runs.
        pubDialogTitle = GetMenuName(sender)

        On Error Resume Next
        DoSwapDataXY()

        EndMenu()
    End Sub

End Class
