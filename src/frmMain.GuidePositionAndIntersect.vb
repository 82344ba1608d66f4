' Implements the form's guide-line commands, plus a few related edits to objects on the current
' page. The guide's state is held in the shared values pubGuideX, pubGuideY and pubGuideShow. Each
' guide command works out a new position, updates those values and calls Redraw. The position can
' come from typed coordinates, from a coordinate axis through GetCoordinate, from the intersection
' of two selected lines, or from the next crossing of the active object along the guide's vertical
' or horizontal line. When geometry has to be converted or re-sampled, the work is done on a copy
' made with CopyObject. The remaining commands move the selected objects to typed coordinates,
' split multi-line text shapes into one shape per line, or open the page view; the two that change
' the document call SetUndo first and set bEditFlag afterwards.
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Guide colour submenu items; their check images are rebuilt from pubGuideColor each time the
    ''' submenu drops down.
    ''' </summary>
    Friend WithEvents PopupMenuGuideColor_Black As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideColor_Red As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideColor_Blue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideColor_Green As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideColor_Invisible As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Guide move submenu items. Active and Intersect are enabled only while an object is active;
    ''' OnAxis is enabled only while the page holds any object.
    ''' </summary>
    Friend WithEvents PopupMenuGuideMove_Active As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideMove_Intersect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuGuideMove_OnAxis As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Enabled in DoMenuPages once the page view dialog has closed.
    ''' </summary>
    Friend WithEvents timPageView As System.Windows.Forms.Timer

    ''' <summary>
    ''' Moves every selected object on the current page by one shared offset, chosen so that the
    ''' active object's top-left corner lands on the coordinates the user types. Input is "x, y"; a
    ''' part left empty keeps that coordinate, and each part is evaluated as an expression through
    ''' Eval.
    ''' </summary>
    Private Sub DoSetPos()
        'On Error Resume Next

        Dim vPos As String
        Dim vPosY As String
        Dim nPointer As Integer
        Dim MinX As Single
        Dim MinY As Single
        Dim NewX As Single
        Dim NewY As Single
        Dim Mf As MfMake

        ' Without an active object there is no reference corner to measure the offset from.
        If MfActive Is Nothing Then Exit Sub

        If MfActive.PosLocked Then
            GMsgBox("オブジェクトの位置はロックされています。")
            Exit Sub
        End If

        MinX = MfActive.MinX
        MinY = MfActive.MinY
        ' The box is pre-filled with the current corner as "MinX, MinY", and the reply goes
        ' through Narrow before parsing.
        vPos = Narrow(GInputBox(Nothing, "オブジェクトの左上座標をピクセル単位で入力してください。", , MinX & ", " & MinY))

        ' An empty reply leaves everything unchanged.
        If Len(vPos) = 0 Then Exit Sub

        ' Without a comma, the whole reply stays in vPos as X and vPosY is never assigned; Len of
        ' an unassigned string is 0, so Y falls back to MinY below. Example: "50" gives NewX = 50
        ' and NewY = MinY, while ", 80" leaves an empty X part, so NewX = MinX.
        nPointer = InStr(vPos, ",")
        If nPointer > 0 Then
            vPosY = Trim(Mid(vPos, nPointer + 1))
            vPos = Trim(Microsoft.VisualBasic.Left(vPos, nPointer - 1))
        End If
        If Len(vPos) > 0 Then NewX = Eval(vPos).Real Else NewX = MinX
        If Len(vPosY) > 0 Then NewY = Eval(vPosY).Real Else NewY = MinY

        ' When both coordinates are unchanged, nothing is moved and no undo step is recorded.
        If (NewX <> MinX) Or (NewY <> MinY) Then

            ' Undo state is saved, and ClearOperation runs, before any object is offset.
            SetUndo()

            ClearOperation()

            ' Every selected object gets the same delta, not just the active one, so a
            ' multi-selection keeps its layout. Example: with the corner at (10, 20), the input
            ' "40, 20" moves each selected object 30 to the right and 0 down.
            For Each Mf In MfCollection(MfPage)
                If Mf.Selected Then
                    Mf.OffsetData(NewX - MinX, NewY - MinY)
                End If
            Next Mf

            Redraw()

            ' ドキュメントは変更されました
            bEditFlag = True
        End If
    End Sub
    Private Sub pnlGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlGuide.Click

    End Sub
    ''' <summary>
    ''' Serves both the guide menu item and the axis item of the guide move submenu.
    ''' </summary>
    Private Sub PopupMenuGuide_Axis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuide_Axis.Click, PopupMenuGuideMove_OnAxis.Click
        DoGuideAxis()
    End Sub
    ''' <summary>
    ''' Lets the user read or set the guide position in the units of a coordinate axis object, with
    ''' GetCoordinate handling the conversion and the dialog. The axis used is the active object
    ''' when that is an axis group. Otherwise it is the top-level axis group nearest the active
    ''' object's centre, or nearest the guide itself when nothing is active.
    ''' </summary>
    Private Sub DoGuideAxis()
        Dim GdAxis As MfMake
        Dim CenterX As Single
        Dim CenterY As Single
        Dim Mf As MfMake
        Dim FigX As Single
        Dim FigY As Single

        If (MfActive IsNot Nothing) Then
            If (MfActive.FigType = FigTypeConstants.FIG_GROUP) And (MfActive.FundType = "axis") Then
                GdAxis = MfActive
            End If
        End If

        If (GdAxis Is Nothing) Then
            If MfActive IsNot Nothing Then
                CenterX = MfActive.CenterX
                CenterY = MfActive.CenterY
            Else
                CenterX = pubGuideX
                CenterY = pubGuideY
            End If
            For Each Mf In MfCollection(MfPage)
                If (Mf.NoParent) Then
                    If (Mf.FigType = FigTypeConstants.FIG_GROUP) And (Mf.FundType = "axis") Then
                        ' The distance comparison is strict, so when two axes are equally near,
                        ' the one met first in the page collection is kept.
                        If (GdAxis Is Nothing) Then GdAxis = Mf Else If (Mf.Distance(CenterX, CenterY) < GdAxis.Distance(CenterX, CenterY)) Then GdAxis = Mf
                    End If
                End If
            Next Mf
        End If

        ' With no axis on the page, the command only shows its explanation and stops.
        If (GdAxis Is Nothing) Then
            GMsgBox("このコマンドはアクティブな座標軸を使って、ガイド線の位置を取得または設定します。" _
                  & "<BR 2>アクティブオブジェクトが座標軸でないときは、アクティブオブジェクトに最も近い座標軸を使って、ガイド線の位置を取得または設定します。" _
                  & "<BR 2>キャンバスに座標軸オブジェクトを1つ以上配置してから実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' FigX and FigY start at the guide's canvas position. When GetCoordinate returns True, the
        ' values left in them become the new guide position; a False result leaves the guide
        ' untouched.
        FigX = pubGuideX
        FigY = pubGuideY
        If (GetCoordinate(GdAxis, FigX, FigY, "ガイド線の移動", _
                          "座標軸におけるガイド線の位置をテキストボックスに表示しています。" _
                        & "<BR>ガイド線の位置を設定するときは、X座標とY座標をカンマで区切って入力してください。" _
                        & "<BR 2>")) Then
            pubGuideX = FigX
            pubGuideY = FigY
            ' Setting a position also makes a hidden guide visible again.
            pubGuideShow = True
            Redraw()
        End If
    End Sub
    ''' <summary>
    ''' Any exception from DoGuideToIntersect is caught and discarded, so a failure ends the command
    ''' with no error dialog and no further changes.
    ''' </summary>
    Private Sub PopupMenuGuide_Intersect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuide_Intersect.Click, PopupMenuGuideMove_Intersect.Click
        Try

            DoGuideToIntersect()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Moves the guide to the intersection of exactly two selected line-like objects. Lines, curves
    ''' and both function types count, either as selected top-level objects or as children of a
    ''' plain group (FundType empty). Line1 and Line2 are the first two found in page order, but the
    ''' count keeps running, so a third candidate makes the selection invalid.
    ''' </summary>
    Private Sub DoGuideToIntersect()
        Dim Mf As MfMake
        Dim Mf0 As MfMake
        Dim Num As Long
        Dim Line1 As MfMake, Line2 As MfMake
        Dim LineTemp As MfMake
        Dim FigX As Single
        Dim FigY As Single

        For Each Mf In MfCollection(MfPage)
            If (Mf.NoParent And Mf.Selected) Then
                If (Mf.FigType = FigTypeConstants.FIG_LINE Or Mf.FigType = FigTypeConstants.FIG_CURVE Or _
                    Mf.FigType = FigTypeConstants.FIG_FUNC1 Or Mf.FigType = FigTypeConstants.FIG_FUNC2) Then
                    Num = Num + 1
                    If (Num = 1) Then Line1 = Mf
                    If (Num = 2) Then Line2 = Mf
                ElseIf (Mf.FigType = FigTypeConstants.FIG_GROUP) And (Mf.FundType = "") Then
                    ' Only groups with one or two children are opened; larger groups, and groups
                    ' that have a FundType such as an axis, add nothing. Example: a selected line
                    ' plus a plain group of two lines gives Num = 3, and the command is refused.
                    If Mf.ChildrenCount() = 1 Then
                        Mf0 = Mf.Children(1)
                        If (Mf0.FigType = FigTypeConstants.FIG_LINE Or Mf0.FigType = FigTypeConstants.FIG_CURVE Or _
                            Mf0.FigType = FigTypeConstants.FIG_FUNC1 Or Mf0.FigType = FigTypeConstants.FIG_FUNC2) Then
                            Num = Num + 1
                            If (Num = 1) Then Line1 = Mf0
                            If (Num = 2) Then Line2 = Mf0
                        End If
                    ElseIf Mf.ChildrenCount() = 2 Then
                        Mf0 = Mf.Children(1)
                        If (Mf0.FigType = FigTypeConstants.FIG_LINE Or Mf0.FigType = FigTypeConstants.FIG_CURVE Or _
                            Mf0.FigType = FigTypeConstants.FIG_FUNC1 Or Mf0.FigType = FigTypeConstants.FIG_FUNC2) Then
                            Num = Num + 1
                            If (Num = 1) Then Line1 = Mf0
                            If (Num = 2) Then Line2 = Mf0
                        End If
                        Mf0 = Mf.Children(2)
                        If (Mf0.FigType = FigTypeConstants.FIG_LINE Or Mf0.FigType = FigTypeConstants.FIG_CURVE Or _
                            Mf0.FigType = FigTypeConstants.FIG_FUNC1 Or Mf0.FigType = FigTypeConstants.FIG_FUNC2) Then
                            Num = Num + 1
                            If (Num = 1) Then Line1 = Mf0
                            If (Num = 2) Then Line2 = Mf0
                        End If
                    End If
                End If
            End If
        Next Mf

        ' Zero, one, or more than two candidates all end here with the usage message.
        If (Num <> 2) Then
            GMsgBox("このコマンドは選択された2直線の交点にガイド線を移動します。" _
                  & "<BR>交点が複数あるときは、元のガイド線の交点に近い側に移動します。" _
                  & "<BR 2>直線オブジェクトを2つ選択してから実行してください。" _
                  & "<BR 2>選択オブジェクトが曲線または関数の場合は、内部的に直線オブジェクトに変換してから交点を求めます。", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' A curve or function is converted on a copy, so the document object is not changed. The
        ' conversion must yield a single line, either directly or as a group with one child;
        ' otherwise the command stops with a message.
        If (Line1.FigType = FigTypeConstants.FIG_CURVE) Or (Line1.FigType = FigTypeConstants.FIG_FUNC1) Or (Line1.FigType = FigTypeConstants.FIG_FUNC2) Then
            LineTemp = New MfMake
            Line1.CopyObject(LineTemp)
            LineTemp.ConvertToLine(False)
            If (LineTemp.FigType = FigTypeConstants.FIG_LINE) Then
                Line1 = LineTemp
            ElseIf (LineTemp.ChildrenCount() = 1) Then
                Line1 = LineTemp.Children(1)
            Else
                GMsgBox("複数の線を描く関数ではこのコマンドは使えません。", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If
        ' Same conversion for the second object. If it fails after the first was converted, the
        ' document is still unchanged, because only copies were converted.
        If (Line2.FigType = FigTypeConstants.FIG_CURVE) Or (Line2.FigType = FigTypeConstants.FIG_FUNC1) Or (Line2.FigType = FigTypeConstants.FIG_FUNC2) Then
            LineTemp = New MfMake
            Line2.CopyObject(LineTemp)
            LineTemp.ConvertToLine(False)
            If (LineTemp.FigType = FigTypeConstants.FIG_LINE) Then
                Line2 = LineTemp
            ElseIf (LineTemp.ChildrenCount() = 1) Then
                Line2 = LineTemp.Children(1)
            Else
                GMsgBox("複数の線を描く関数ではこのコマンドは使えません。", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If

        ' The guide's current position is passed in as the starting values. On a True result, FigX
        ' and FigY hold the intersection, which becomes the new guide position, and the guide is
        ' shown.
        FigX = pubGuideX
        FigY = pubGuideY
        If Line1.Intersect(Line2, FigX, FigY) Then
            pubGuideX = FigX
            pubGuideY = FigY
            pubGuideShow = True
            Redraw()
        Else
            GMsgBox("2つの直線オブジェクトの交点が見つかりません。", MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Set once the user ticks the feedback check box in the grid-alignment notice; after that
    ''' MsgIntersect returns at once, and nothing in this code clears the flag.
    ''' </summary>
    Dim bMsgIntersect As Boolean
    ''' <summary>
    ''' Explains how grid alignment changes the crossing search. SetFeedback is called before the
    ''' message is shown and Checked is read after it returns, so the stored flag reflects the
    ''' choice made in that same dialog.
    ''' </summary>
    Private Sub MsgIntersect()
        If bMsgIntersect Then Exit Sub
        frmMsgBox.SetFeedback()
        GMsgBox("グリッドに合わせるがチェックされているときは、現在のガイド線の位置から最低でもグリッド間隔だけ離れた次の交点を探します。")
        bMsgIntersect = frmMsgBox.Checked()
    End Sub
    ''' <summary>
    ''' Moves the guide along its vertical line x = pubGuideX to the next crossing with the active
    ''' object. When Shift is 1 the scan runs backward from the last segment; for any other value it
    ''' runs forward from the first. QueryY is called repeatedly for the next crossing from segment
    ''' ChildNo in direction -1 or 1. The loop test on ChildNo changes only through QueryY, and a
    ''' result at or below -1E+32 means there are no further crossings.
    ''' </summary>
    Private Sub DoGuideToVertIntersect(ByVal Shift As Integer)
        Dim Mf As MfMake
        Dim Mf0 As MfMake
        Dim MfCopy As MfMake
        Dim FirstMf As MfMake
        Dim FirstCount As Integer
        Dim Sel As Integer
        Dim FirstSel As Integer
        Dim ChildNo As Integer
        Dim YCoord As Single
        Dim MinY As Single

        If (MfActive Is Nothing) Then Exit Sub

        ' With grid alignment on, the user is told that crossings closer than the grid size are
        ' skipped, unless that notice has been suppressed.
        If (bGridAlign) Then Call MsgIntersect()

        ' A group whose members are all connected is searched member by member from its first
        ' child; FirstSel = 2 forces the chain branch. Otherwise the selected objects in the
        ' active object's chain are counted. Exactly one means only the active object is searched;
        ' any other count walks the whole chain.
        If (MfActive.IsGroupAllConnected()) Then
            FirstMf = MfActive.Children(1)
            FirstSel = 2
        Else
            Mf0 = MfActive
            FirstMf = Mf0
            Sel = 0
            Mf = Mf0.MfHead
            Do
                If (Mf.Selected) Then
                    Sel = Sel + 1
                End If
                Mf = Mf.MfNext
            Loop While Not (Mf Is Nothing)
            FirstSel = Sel
        End If

        ' -1E+33 marks "no crossing found", and the final test against -1E+32 decides whether the
        ' guide moves.
        MinY = -1.0E+33
        ' The object is re-sampled on a copy, with PointMode set to interpolate by distance and
        ' DistanceStr set to "0.1" before CalcPoints, so the document object's own points are left
        ' alone.
        If (FirstSel = 1) Then
            MfCopy = New MfMake
            FirstMf.CopyObject(MfCopy)
            MfCopy.PointMode = InterpolateConstants.INTP_BYDISTANCE
            MfCopy.DistanceStr = "0.1"
            MfCopy.CalcPoints()
            ' FirstCount drives the search. 0 means nothing has been seen yet. 1 means the first
            ' crossing in scan order is held as a fallback. 2 means the crossing at the guide
            ' (within 0.001) has been passed, so the next crossing is the answer. Example with
            ' crossings at Y 10, 20, 30 in scan order: a guide at 20 gives 30; a guide at 30 keeps
            ' the fallback 10, wrapping round to the start; a guide that is the only crossing
            ' leaves MinY at -1E+33, and nothing moves.
            If (Shift = 1) Then
                ' The backward scan starts at the last segment index, GetZnCount() - 2.
                ChildNo = MfCopy.GetZnCount() - 2
                Do
                    YCoord = MfCopy.QueryY(pubGuideX, ChildNo, -1)
                    If (YCoord <= -1.0E+32) Then Exit Do
                    If Abs(YCoord - pubGuideY) < 0.001 Then
                        FirstCount = 2
                    Else
                        If (FirstCount = 2) Then
                            MinY = YCoord
                            ' With grid alignment on, a crossing within nGridSize of the guide
                            ' does not end the search; control jumps to the loop test and the scan
                            ' continues.
                            If (bGridAlign) Then
                                If (Not (Abs(MinY - pubGuideY) > nGridSize)) Then GoTo Continue_Line1_Down2
                            End If
                            Exit Do
                        ElseIf (FirstCount = 0) Then
                            MinY = YCoord
                            FirstCount = 1
                        End If
                    End If
Continue_Line1_Down2:
                Loop While (ChildNo >= 0)
            Else
                ' Forward scan; ChildNo is still 0 from its declaration, so it starts at the first
                ' segment.
                Do
                    YCoord = MfCopy.QueryY(pubGuideX, ChildNo, 1)
                    If (YCoord <= -1.0E+32) Then Exit Do
                    If Abs(YCoord - pubGuideY) < 0.001 Then
                        FirstCount = 2
                    Else
                        If (FirstCount = 2) Then
                            MinY = YCoord
                            If (bGridAlign) Then
                                If (Not (Abs(MinY - pubGuideY) > nGridSize)) Then GoTo Continue_Line1_Up2
                            End If
                            Exit Do
                        ElseIf (FirstCount = 0) Then
                            MinY = YCoord
                            FirstCount = 1
                        End If
                    End If
Continue_Line1_Up2:
                Loop While (ChildNo <= MfCopy.GetZnCount() - 1)
            End If
        Else
            ' Several objects: each member of the chain is re-sampled and scanned in turn, either
            ' from MfTail backward via MfPrev or from MfHead forward via MfNext. FirstCount is not
            ' reset between members, so the guide's crossing on one object can lead to the answer
            ' on the next. The fallback is the first crossing on the first object scanned.
            If (Shift = 1) Then
                Mf = FirstMf.MfTail
                Do
                    MfCopy = New MfMake
                    Mf.CopyObject(MfCopy)
                    MfCopy.PointMode = InterpolateConstants.INTP_BYDISTANCE
                    MfCopy.DistanceStr = "0.1"
                    MfCopy.CalcPoints()
                    ChildNo = MfCopy.GetZnCount() - 2
                    Do
                        YCoord = MfCopy.QueryY(pubGuideX, ChildNo, -1)
                        If (YCoord <= -1.0E+32) Then Exit Do
                        If Abs(YCoord - pubGuideY) < 0.001 Then
                            FirstCount = 2
                        Else
                            If (FirstCount = 2) Then
                                MinY = YCoord
                                If (bGridAlign) Then
                                    If (Not (Abs(MinY - pubGuideY) > nGridSize)) Then GoTo Continue_LineX_Down2
                                End If
                                ' FirstCount = 3 marks a final answer, so the outer loop over
                                ' objects stops as well.
                                FirstCount = 3
                                Exit Do
                            ElseIf (FirstCount = 0) Then
                                MinY = YCoord
                                FirstCount = 1
                            End If
                        End If
Continue_LineX_Down2:
                    Loop While (ChildNo >= 0)
                    If (FirstCount = 3) Then Exit Do
                    Mf = Mf.MfPrev
                Loop While Not (Mf Is Nothing)
            Else
                Mf = FirstMf.MfHead
                Do
                    MfCopy = New MfMake
                    Mf.CopyObject(MfCopy)
                    MfCopy.PointMode = InterpolateConstants.INTP_BYDISTANCE
                    MfCopy.DistanceStr = "0.1"
                    MfCopy.CalcPoints()
                    ChildNo = 0
                    Do
                        YCoord = MfCopy.QueryY(pubGuideX, ChildNo, 1)
                        If (YCoord <= -1.0E+32) Then Exit Do
                        If Abs(YCoord - pubGuideY) < 0.001 Then
                            FirstCount = 2
                        Else
                            If (FirstCount = 2) Then
                                MinY = YCoord
                                If (bGridAlign) Then
                                    If (Not (Abs(MinY - pubGuideY) > nGridSize)) Then GoTo Continue_LineX_Up2
                                End If
                                FirstCount = 3
                                Exit Do
                            ElseIf (FirstCount = 0) Then
                                MinY = YCoord
                                FirstCount = 1
                            End If
                        End If
Continue_LineX_Up2:
                    Loop While (ChildNo <= MfCopy.GetZnCount() - 1)
                    If (FirstCount = 3) Then Exit Do
                    Mf = Mf.MfNext
                Loop While Not (Mf Is Nothing)
            End If
        End If
        ' Only Y changes; the guide stays on its vertical line.
        If MinY > -1.0E+32 Then
            pubGuideY = MinY
            Redraw()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of DoGuideToVertIntersect that moves the guide along its horizontal line y =
    ''' pubGuideY, using QueryX and comparing against pubGuideX. The control logic differs in one
    ''' way: here any non-zero Shift selects the backward scan, while the vertical version scans
    ''' backward only when Shift is 1.
    ''' </summary>
    Private Sub DoGuideToHorzIntersect(ByVal Shift As Integer)
        Dim Mf As MfMake
        Dim Mf0 As MfMake
        Dim MfCopy As MfMake
        Dim FirstMf As MfMake
        Dim FirstCount As Integer
        Dim Sel As Integer
        Dim FirstSel As Integer
        Dim ChildNo As Integer
        Dim XCoord As Single
        Dim MinX As Single

        If (MfActive Is Nothing) Then Exit Sub

        If (bGridAlign) Then Call MsgIntersect()

        If (MfActive.IsGroupAllConnected()) Then
            FirstMf = MfActive.Children(1)
            FirstSel = 2
        Else
            Mf0 = MfActive
            FirstMf = Mf0
            Sel = 0
            Mf = Mf0.MfHead
            Do
                If (Mf.Selected) Then
                    Sel = Sel + 1
                End If
                Mf = Mf.MfNext
            Loop While Not (Mf Is Nothing)
            FirstSel = Sel
        End If

        MinX = -1.0E+33
        If (FirstSel = 1) Then
            MfCopy = New MfMake
            FirstMf.CopyObject(MfCopy)
            MfCopy.PointMode = InterpolateConstants.INTP_BYDISTANCE
            MfCopy.DistanceStr = "0.1"
            MfCopy.CalcPoints()
            ' A non-zero Shift scans backward from the last segment; Shift = 0 scans forward from
            ' segment 0.
            If (Shift <> 0) Then
                ChildNo = MfCopy.GetZnCount() - 2
                Do
                    XCoord = MfCopy.QueryX(pubGuideY, ChildNo, -1)
                    If (XCoord <= -1.0E+32) Then Exit Do
                    If Abs(XCoord - pubGuideX) < 0.001 Then
                        FirstCount = 2
                    Else
                        If (FirstCount = 2) Then
                            MinX = XCoord
                            If (bGridAlign) Then
                                If (Not (Abs(MinX - pubGuideX) > nGridSize)) Then GoTo Continue_Line1_Left2
                            End If
                            Exit Do
                        ElseIf (FirstCount = 0) Then
                            MinX = XCoord
                            FirstCount = 1
                        End If
                    End If
Continue_Line1_Left2:
                Loop While (ChildNo >= 0)
            Else
                Do
                    XCoord = MfCopy.QueryX(pubGuideY, ChildNo, 1)
                    If (XCoord <= -1.0E+32) Then Exit Do
                    If Abs(XCoord - pubGuideX) < 0.001 Then
                        FirstCount = 2
                    Else
                        If (FirstCount = 2) Then
                            MinX = XCoord
                            If (bGridAlign) Then
                                If (Not (Abs(MinX - pubGuideX) > nGridSize)) Then GoTo Continue_Line1_Right2
                            End If
                            Exit Do
                        ElseIf (FirstCount = 0) Then
                            MinX = XCoord
                            FirstCount = 1
                        End If
                    End If
Continue_Line1_Right2:
                Loop While (ChildNo <= MfCopy.GetZnCount() - 1)
            End If
        Else
            If (Shift <> 0) Then
                Mf = FirstMf.MfTail
                Do
                    MfCopy = New MfMake
                    Mf.CopyObject(MfCopy)
                    MfCopy.PointMode = InterpolateConstants.INTP_BYDISTANCE
                    MfCopy.DistanceStr = "0.1"
                    MfCopy.CalcPoints()
                    ChildNo = MfCopy.GetZnCount() - 2
                    Do
                        XCoord = MfCopy.QueryX(pubGuideY, ChildNo, -1)
                        If (XCoord <= -1.0E+32) Then Exit Do
                        If Abs(XCoord - pubGuideX) < 0.001 Then
                            FirstCount = 2
                        Else
                            If (FirstCount = 2) Then
                                MinX = XCoord
                                If (bGridAlign) Then
                                    If (Not (Abs(MinX - pubGuideX) > nGridSize)) Then GoTo Continue_LineX_Left2
                                End If
                                FirstCount = 3
                                Exit Do
                            ElseIf (FirstCount = 0) Then
                                MinX = XCoord
                                FirstCount = 1
                            End If
                        End If
Continue_LineX_Left2:
                    Loop While (ChildNo >= 0)
                    If (FirstCount = 3) Then Exit Do
                    Mf = Mf.MfPrev
                Loop While Not (Mf Is Nothing)
            Else
                Mf = FirstMf.MfHead
                Do
                    MfCopy = New MfMake
                    Mf.CopyObject(MfCopy)
                    MfCopy.PointMode = InterpolateConstants.INTP_BYDISTANCE
                    MfCopy.DistanceStr = "0.1"
                    MfCopy.CalcPoints()
                    ChildNo = 0
                    Do
                        XCoord = MfCopy.QueryX(pubGuideY, ChildNo, 1)
                        If (XCoord <= -1.0E+32) Then Exit Do
                        If Abs(XCoord - pubGuideX) < 0.001 Then
                            FirstCount = 2
                        Else
                            If (FirstCount = 2) Then
                                MinX = XCoord
                                If (bGridAlign) Then
                                    If (Not (Abs(MinX - pubGuideX) > nGridSize)) Then GoTo Continue_LineX_Right2
                                End If
                                FirstCount = 3
                                Exit Do
                            ElseIf (FirstCount = 0) Then
                                MinX = XCoord
                                FirstCount = 1
                            End If
                        End If
Continue_LineX_Right2:
                    Loop While (ChildNo <= MfCopy.GetZnCount() - 1)
                    If (FirstCount = 3) Then Exit Do
                    Mf = Mf.MfNext
                Loop While Not (Mf Is Nothing)
            End If
        End If
        ' Only X changes; the guide stays on its horizontal line.
        If MinX > -1.0E+32 Then
            pubGuideX = MinX
            Redraw()
        End If
    End Sub
    ''' <summary>
    ''' While the guide is shown, each colour item is checked when pubGuideColor equals the constant
    ''' tested for it, and a value matching none leaves all four unchecked. While the guide is
    ''' hidden, only Invisible is checked.
    ''' </summary>
    Private Sub PopupMenuGuideColor_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideColor.DropDownOpening
        If pubGuideShow Then
            PopupMenuGuideColor_Black.Image = CheckImage(pubGuideColor = 0)
            PopupMenuGuideColor_Red.Image = CheckImage(pubGuideColor = &HFF&)
            PopupMenuGuideColor_Blue.Image = CheckImage(pubGuideColor = &HFF0000)
            PopupMenuGuideColor_Green.Image = CheckImage(pubGuideColor = &HFF00&)
            PopupMenuGuideColor_Invisible.Image = Nothing
        Else
            PopupMenuGuideColor_Black.Image = Nothing
            PopupMenuGuideColor_Red.Image = Nothing
            PopupMenuGuideColor_Blue.Image = Nothing
            PopupMenuGuideColor_Green.Image = Nothing
            PopupMenuGuideColor_Invisible.Image = CheckImage(True)
        End If
    End Sub
    ''' <summary>
    ''' Active and Intersect need an active object. OnAxis needs only some object on the page,
    ''' because DoGuideAxis itself reports when no axis exists.
    ''' </summary>
    Private Sub PopupMenuGuideMove_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideMove.DropDownOpening
        Dim bEnable As Boolean

        bEnable = Not (MfActive Is Nothing)
        PopupMenuGuideMove_Active.Enabled = bEnable
        PopupMenuGuideMove_Intersect.Enabled = bEnable

        bEnable = MfCollection(MfPage).Count() > 0
        PopupMenuGuideMove_OnAxis.Enabled = bEnable
    End Sub
    ''' <summary>
    ''' pubDialogTitle is set only for the duration of the call and cleared afterwards, so dialogs
    ''' opened by later commands don't inherit this title; the three handlers below follow the same
    ''' pattern with their own codes.
    ''' </summary>
    Private Sub PopupMenuGuideActive_MoveX_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_MoveX_Next.Click
        pubDialogTitle = "X座標を次の交点に移動"
        MoveGuideOnActiveObject(18)
        pubDialogTitle = ""
    End Sub
    Private Sub PopupMenuGuideActive_MoveX_Prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_MoveX_Prev.Click
        pubDialogTitle = "X座標を前の交点に移動"
        MoveGuideOnActiveObject(19)
        pubDialogTitle = ""
    End Sub
    Private Sub PopupMenuGuideActive_MoveY_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_MoveY_Next.Click
        pubDialogTitle = "Y座標を次の交点に移動"
        MoveGuideOnActiveObject(20)
        pubDialogTitle = ""
    End Sub
    Private Sub PopupMenuGuideActive_MoveY_Prev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuideActive_MoveY_Prev.Click
        pubDialogTitle = "Y座標を前の交点に移動"
        MoveGuideOnActiveObject(21)
        pubDialogTitle = ""
    End Sub
    ''' <summary>
    ''' Opens the page view only when its DialogSetting returns True, centred on the primary screen
    ''' using integer division. Example: for a screen 1920 pixels wide and a form 800 pixels wide,
    ''' the left edge is (1920 - 800) \ 2 = 560.
    ''' </summary>
    Private Sub DoMenuPages()
        Dim cfrmPageView As frmPageView
        cfrmPageView = frmPageView
        If (cfrmPageView.DialogSetting()) Then
            cfrmPageView.Location = New Point((Screen.PrimaryScreen.Bounds.Width - cfrmPageView.Width) \ 2, (Screen.PrimaryScreen.Bounds.Height - cfrmPageView.Height) \ 2)
            ' The wait cursor covers only DrawPages and is turned off before the modal dialog
            ' opens.
            Application.UseWaitCursor = True
            cfrmPageView.DrawPages()
            Application.UseWaitCursor = False
            cfrmPageView.ShowDialog(Me)
            ' ShowDialog blocks until the dialog closes, so the timer starts only after that.
            timPageView.Enabled = True
            cfrmPageView = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reads a new guide position in canvas coordinates: "x,y" sets both, "x" sets only X, and ",y"
    ''' sets only Y. Each part is evaluated through Eval.
    ''' </summary>
    Private Sub PopupMenuGuide_Position_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGuide_Position.Click, PopupMenuGuideMove_Position.Click
        'On Error Resume Next

        Dim vPos As String
        Dim vPosX As String, vPosY As String
        Dim nPointer As Integer

        vPos = Narrow(GInputBox(Nothing, _
                                "キャンバスにおけるガイド線の位置をテキストボックスに表示しています。" _
                              & "<BR>ガイド線の位置を設定するときは、X座標とY座標をカンマで区切って入力してください。" _
                              & "<BR 2>＜例＞" _
                              & "<BR>" & "100,200" & "<TAB>X座標とY座標を指定" _
                              & "<BR>" & "100" & "<TAB>X座標のみ指定" _
                              & "<BR>" & ",200" & "<TAB>Y座標のみ指定", _
                              "ガイド線の移動", _
                              pubGuideX & ", " & pubGuideY))

        ' An empty reply leaves the guide as it was.
        If Len(vPos) = 0 Then Exit Sub

        ' vPosY stays unassigned when the reply has no comma; Len of an unassigned string is 0, so
        ' Y keeps its value.
        nPointer = InStr(vPos, ",")
        If nPointer > 0 Then
            vPosX = Trim(Microsoft.VisualBasic.Left(vPos, nPointer - 1))
            vPosY = Trim(Mid(vPos, nPointer + 1))
        Else
            vPosX = Trim(vPos)
        End If

        If Len(vPosX) > 0 Then pubGuideX = Eval(vPosX).Real
        If Len(vPosY) > 0 Then pubGuideY = Eval(vPosY).Real

        ' The guide is shown and redrawn even when neither coordinate changed, so this command
        ' also unhides a hidden guide.
        pubGuideShow = True
        Redraw()
    End Sub
    ''' <summary>
    ''' EndMenu sits after the Try block, so it runs even when DoMenuStringAlone throws and the
    ''' exception is swallowed; every StartMenuF2 is therefore paired with an EndMenu.
    ''' </summary>
    Private Sub MenuStringAlone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuStringAlone.Click
        StartMenuF2(sender)

        Try

            DoMenuStringAlone()

        Catch ex As Exception
        End Try

        EndMenu()
    End Sub
    ''' <summary>
    ''' Splits each selected multi-line text shape (a FIG_FUNDAMENTAL with a caption) into one shape
    ''' per caption line, each placed in its own slice of the original bounds. It runs only when the
    ''' active object is such a shape. All candidates are first gathered into a separate MfPageObj,
    ''' so the loop that inserts and removes page items is not walking the collection it edits.
    ''' </summary>
    Private Sub DoFundLines()
        Dim i As Integer
        Dim nLines As Integer
        Dim Mf As MfMake, MfTemp As MfMake
        Dim MfPageObj As MfPageObj
        Dim arrLine() As String
        Dim OrgAngle As Single
        Dim SizeX As Single
        Dim SizeY As Single
        Dim OldMinX As Single
        Dim OldMinY As Single
        Dim OldMaxX As Single
        Dim OldMaxY As Single
        Dim bRotated As Boolean
        Dim TextAngle As Single

        If Not (MfActive Is Nothing) Then

            If (MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL) Then
                If Len(MfActive.Caption) <> 0 Then
                    MfPageObj = New MfPageObj
                    OrgAngle = MfActive.FontEscapement
                    For Each Mf In MfCollection(MfPage)
                        If Mf.Selected And Mf.NoParent Then
                            If Mf.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                If Len(Mf.Caption) > 0 Then
                                    TextAngle = LimitAngle(Mf.FontEscapement)
                                    ' Angles are normalised with LimitAngle. Any selected text at
                                    ' another angle cancels the whole command before anything
                                    ' changes, even if other candidates are upright.
                                    If TextAngle = 0 Or TextAngle = 90 Or TextAngle = 180 Or TextAngle = 270 Then
                                        MfPageObj.Add(Mf)
                                    Else
                                        bRotated = True
                                    End If
                                End If
                            End If
                        End If
                    Next Mf
                    If bRotated Then
                        GMsgBox("文字の回転が0, 90, 180, 270度以外のときはこのコマンドは使えません。", MsgBoxStyle.Information)
                        Exit Sub
                    ElseIf MfPageObj.Count() = 0 Then
                        GMsgBox("このコマンドは選択された基本図形の文字列の行を分離して、1行ずつ別の基本図形とします。", MsgBoxStyle.Information)
                        Exit Sub
                    End If

                    ' Undo is saved once for the whole split.
                    SetUndo()

                    For Each Mf In MfPageObj
                        With Mf
                            OldMinX = .MinX
                            OldMinY = .MinY
                            OldMaxX = .MaxX
                            OldMaxY = .MaxY

                            SizeX = .SizeX
                            SizeY = .SizeY
                            OrgAngle = .FontEscapement

                            ' nLines counts blank lines too, so a blank line produces no shape but
                            ' still takes up its slice. Each slice is SizeY / nLines tall (or
                            ' SizeX / nLines wide).
                            arrLine = Split(.Caption, "<BR>")
                            nLines = UBound(arrLine) + 1
                            OrgAngle = LimitAngle(OrgAngle)
                            ' Angle 0: lines stack from top to bottom. Example: with MinY 100,
                            ' SizeY 60 and three lines, i = 0, 1, 2 get the slices 100–120,
                            ' 120–140 and 140–160.
                            If OrgAngle = 0 Then
                                For i = 0 To nLines - 1
                                    If Len(Trim(arrLine(i))) > 0 Then
                                        MfTemp = New MfMake
                                        Mf.CopyObject(MfTemp)
                                        With MfTemp
                                            .Caption = arrLine(i)

                                            .SetDiagonal(OldMinX, OldMinY + i * SizeY / nLines, _
                                                         OldMaxX, OldMinY + (i + 1) * SizeY / nLines)

                                            .CalcPoints()

                                            ' Each piece is inserted before the original and
                                            ' selected, so the pieces take the original's place in
                                            ' the page list.
                                            Call AddMfItemBefore(MfTemp, Mf)

                                            MfTemp.Selected = True
                                        End With
                                    End If
                                Next i
                            ElseIf OrgAngle = 90 Then
                                ' Angle 90: the slices run across X from OldMinX, with the first
                                ' line in the leftmost slice.
                                For i = 0 To nLines - 1
                                    If Len(Trim(arrLine(i))) > 0 Then
                                        MfTemp = New MfMake
                                        Mf.CopyObject(MfTemp)
                                        With MfTemp
                                            .Caption = arrLine(i)

                                            .SetDiagonal(OldMinX + i * SizeX / nLines, OldMinY, _
                                                         OldMinX + (i + 1) * SizeX / nLines, OldMaxY)

                                            .CalcPoints()

                                            Call AddMfItemBefore(MfTemp, Mf)

                                            MfTemp.Selected = True
                                        End With
                                    End If
                                Next i
                            ElseIf OrgAngle = 180 Then
                                For i = 0 To nLines - 1
                                    If Len(Trim(arrLine(i))) > 0 Then
                                        MfTemp = New MfMake
                                        Mf.CopyObject(MfTemp)
                                        With MfTemp
                                            .Caption = arrLine(i)

                                            .SetDiagonal(OldMinX, OldMinY + (nLines - i - 1) * SizeY / nLines, _
                                                         OldMaxX, OldMinY + (nLines - i) * SizeY / nLines)

                                            .CalcPoints()

                                            Call AddMfItemBefore(MfTemp, Mf)

                                            MfTemp.Selected = True
                                        End With
                                    End If
                                Next i
                            ElseIf OrgAngle = 270 Then
                                For i = 0 To nLines - 1
                                    If Len(Trim(arrLine(i))) > 0 Then
                                        MfTemp = New MfMake
                                        Mf.CopyObject(MfTemp)
                                        With MfTemp
                                            .Caption = arrLine(i)

                                            .SetDiagonal(OldMinX + (nLines - 1 - i) * SizeX / nLines, OldMinY, _
                                                         OldMinX + (nLines - i) * SizeX / nLines, OldMaxY)

                                            .CalcPoints()

                                            Call AddMfItemBefore(MfTemp, Mf)

                                            MfTemp.Selected = True
                                        End With
                                    End If
                                Next i
                            End If
                        End With

                        ' The original is removed only after all of its pieces have been inserted
                        ' before it.
                        Call RemoveMfItem(Mf)

                    Next Mf

                    ' The last piece created becomes the active object.
                    Call SetMfActive(MfTemp)

                    bEditFlag = True

                    Call Redraw()
                End If
            End If
        End If
    End Sub
End Class
