' Menu commands of the main form that reshape selected figures: extending line ends to a guide
' line or to a closed figure's boundary, trimming lines by a closed figure, rotating, slanting and
' trapezoid deformation. The typed-value commands act at once, after SetUndo records an undo
' point, then call Redraw and set bEditFlag. The mouse commands only pick a pivot in MoveX/MoveY
' (and TrpzX/TrpzY for trapezoids), draw a guide pole, move the cursor and store a mode code in
' nRotateFlag. Rotate, slant and trapezoid commands first pass through DisagreeWithConvert2Line,
' which may convert shapes to line objects and records whether an undo point was already set. Each
' menu click handler calls StartMenuF2 or sets pubDialogTitle before the work, and calls EndMenu
' or clears the title after it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Alignment chosen for mouse trapezoid deformation: 1 for left, 2 for center, 4 for right, set
    ''' from the ChooseBox answer in DoMenuTrapezoidUDPole.
    ''' </summary>
    Private nTrapezoidFlag As Integer
    ''' <summary>
    ''' Receives the bUndoSet result of DisagreeWithConvert2Line for slant commands; True once
    ''' conversion to lines has already called SetUndo.
    ''' </summary>
    Private bUndoSetPlz As Boolean
    ''' <summary>
    ''' Same as bUndoSetPlz, but for the trapezoid commands.
    ''' </summary>
    Private bUndoSetTrapezoid As Boolean

    ''' <summary>
    ''' Rotate, horizontal slant and vertical slant cursors, each array indexed by nCursorMode when
    ''' a mouse deformation starts.
    ''' </summary>
    Private curRotate() As System.Windows.Forms.Cursor
    Private curPlgHorz() As System.Windows.Forms.Cursor
    Private curPlgVert() As System.Windows.Forms.Cursor

    ''' <summary>
    ''' Index 0 extends selected objects to the horizontal guide (pubGuideY); any other value uses
    ''' the vertical guide (pubGuideX). Without a visible guide it only shows the NeedGuide notice.
    ''' </summary>
    Private Sub DoMenuMoveToGuide(ByVal Index As Short)
        Dim MM As MfMake
        Dim ExtendObj As New MfPageObj

        If Not pubGuideShow Then
            NeedGuide()
            Exit Sub
        End If

        ' Resets the Operated marks so that the check below starts fresh for this command.
        ClearOperation()

        ' ガイド線に向かって延長する要素を選択する
        For Each MM In MfCollection(MfPage)
            ' SetConnectionOperated marks the object and the objects it is connected to, so a
            ' connected group is collected once instead of once per member.
            If MM.Selected And MM.NoParent And Not MM.Operated Then
                If Index = 0 Then
                    If MM.CanExtendToGuideY(pubGuideY) Then
                        ExtendObj.Add(MM)
                        MM.SetConnectionOperated()
                    End If
                Else
                    If MM.CanExtendToGuideX(pubGuideX) Then
                        ExtendObj.Add(MM)
                        MM.SetConnectionOperated()
                    End If
                End If
            End If
        Next
        ' Candidates are gathered before anything changes, so no undo point is recorded when
        ' nothing can be extended. Choose picks the wording: Index 0 gives the horizontal word, 1
        ' the vertical.
        If ExtendObj.Count() = 0 Then
            GMsgBox("選択されたオブジェクトの始点または終点を移動して" & Choose(Index + 1, "水平", "垂直") & "ガイド線まで延長することはできません。", MsgBoxStyle.OkOnly, , My.Resources.MSG_FAIL)
            Exit Sub
        End If
        ' Undo is recorded once, after the check has passed and before the first object is
        ' changed.
        SetUndo(Nothing)

        For Each MM In ExtendObj
            If Index = 0 Then
                MM.ExtendToGuideY(pubGuideY)
            Else
                MM.ExtendToGuideX(pubGuideX)
            End If
        Next MM

        Redraw()
        bEditFlag = True
    End Sub

    ''' <summary>
    ''' With On Error Resume Next, a run-time error in the command is skipped so EndMenu still runs.
    ''' </summary>
    Private Sub MenuVertexExtend_Figure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexExtend_Figure.Click
        pubDialogTitle = GetMenuName(sender)

        On Error Resume Next
        DoMenuExtendByFund()
        EndMenu()
    End Sub

    ''' <summary>
    ''' Needs exactly one closed figure and at least one open line among the selected top-level
    ''' objects. It builds a GDI region from the figure and extends each selected line end found
    ''' inside it out to the boundary.
    ''' </summary>
    Private Sub DoMenuExtendByFund()
        ' Static, so it keeps its value for the rest of the session: once the user ticks the
        ' feedback box, the explanation is not shown again.
        Static bChkExtByFund As Boolean
        Dim res As Integer
        Dim MM As MfMake
        Dim MF As MfMake ' multi を保持する変数.
        Dim NumFund As Integer
        Dim NumNotFund As Integer
        Dim hDC As Int32
        Dim RgnScaling As Single
        Dim Caption As String
        Dim lineStyle As LineStyleConstants
        Dim lineWidth As Single
        Dim FillStyle As FillStyleConstants
        Dim MsgBuf As String

        Dim ExtendFlag As Boolean

        ' Selection is expanded first, so the counting below sees the whole set of selected
        ' objects.
        FullSelection()

        ' 閉鎖図形が1つ選択されていることを確認する。
        ' hDCを使用するのは HDC Leak を起こさないようにするため。
        Using _bmp As Graphics = picWork.CreateGraphics
            hDC = CType(_bmp.GetHdc.ToInt32, Int32)
            For Each MM In MfCollection(MfPage)
                With MM
                    ' An open FIG_LINE counts as a line to extend. Any other object counts as the
                    ' closed figure only if it yields a non-zero region handle. The test handle is
                    ' deleted at once, because only the count matters here.
                    If .SelectedHeadOrTail And .NoParent Then
                        If .FigType = FigTypeConstants.FIG_LINE And Not .Closed Then
                            NumNotFund += 1
                        Else
                            res = .MakeRegionNoClose(hDC)
                            If res <> 0 Then
                                DeleteObject(res)
                                MF = MM
                                NumFund += 1
                                ' The scan stops at the second closed figure, since more than one
                                ' already fails the check below.
                                If NumFund > 1 Then
                                    GoTo DoneCheckForm
                                End If
                            End If
                        End If
                    End If
                End With
            Next MM
DoneCheckForm:
            ' The device context from GetHdc must be released before the Graphics is disposed. The
            ' jump from the loop lands here, so the release still happens.
            _bmp.ReleaseHdc()
        End Using
        MsgBuf = "このコマンドは閉鎖図形内にある直線の終点<push><red>●</col><pop>○を閉鎖図形の境界線まで延長します。"
        ' Or is used rather than OrElse, so all three counts are evaluated; any one failing
        ' condition shows the usage message and stops.
        If NumFund = 0 Or NumFund > 1 Or NumNotFund = 0 Then
            GMsgBox(MsgBuf & "<BR>1つの閉鎖図形と1つ以上の直線オブジェクトを選択してから実行してください。", MsgBoxStyle.Information, , My.Resources.MSG_EXTBYFUND)
            Exit Sub
        End If

        If Not bChkExtByFund Then
            frmMsgBox.SetFeedback()
            GMsgBox(MsgBuf, MsgBoxStyle.Information)
            bChkExtByFund = frmMsgBox.Checked
        End If

        With MF

            ' 閉鎖図形の領域を求める
            RgnScaling = 32000! / .SizeX
            If RgnScaling > 32000! / .SizeY Then RgnScaling = 32000! / .SizeY
            If RgnScaling > 10 Then RgnScaling = 10!
            ' The scale goes into pubRenderScaling before MakeRegionNoClose runs, and RgnScaling
            ' is passed later with the region, so both use the same factor.
            pubRenderScaling = RgnScaling
            pubRenderMetafile = False

            ' キャプションを消去する
            Caption = .Caption
            ' Caption, line style, width and fill are saved, overridden to an empty caption, solid
            ' 1-width outline and transparent fill for the region pass, and restored right after.
            .Caption = ""

            ' 極細かつ透明にしてテスト図を書く
            lineStyle = .LineStyle
            .LineStyle = LineStyleConstants.Solid

            lineWidth = .LineWidth
            .LineWidth = 1

            FillStyle = .FillStyle
            .FillStyle = FillStyleConstants.FSTransparent

            Using _bmp As Graphics = picWork.CreateGraphics
                hDC = _bmp.GetHdc.ToInt32
                ' This handle, unlike the test handles above, is kept until every line has been
                ' processed, and is deleted after the loop.
                res = .MakeRegionNoClose(hDC)
                _bmp.ReleaseHdc()
            End Using

            ' 図形の状態を復元する
            .Caption = Caption
            .LineStyle = lineStyle
            .LineWidth = lineWidth
            .FillStyle = FillStyle
        End With

        With MF
            ' Undo is recorded before any line changes, even though no line may end up being
            ' extended.
            SetUndo()
            For Each MM In MfCollection(MfPage)
                ' Only selected lines other than the closed figure itself qualify, and only those
                ' whose MfNext is Nothing. ExtendFlag turns True if at least one ExtendByRegion
                ' call reports a change.
                If MM.SelectedHeadOrTail AndAlso _
                   (MM.FigType = FigTypeConstants.FIG_LINE And Not MM Is MF) AndAlso _
                     MM.MfNext Is Nothing AndAlso _
                     MM.ExtendByRegion(res, RgnScaling) Then ExtendFlag = True
            Next MM
            DeleteObject(res)

            If ExtendFlag Then
                Redraw()
                bEditFlag = True
            Else
                GMsgBox("閉鎖図形内に終点を持つ直線が選択されていません。", MsgBoxStyle.OkOnly)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, no On Error guard is set, and the dialog title is the fixed text
    ''' given here.
    ''' </summary>
    Private Sub MenuVertexTrimByFigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVertexTrimByFigure.Click
        pubDialogTitle = "直線を閉鎖図形でトリミング"
        DoMenuTrimByFund()
        pubDialogTitle = ""
    End Sub

    ''' <summary>
    ''' Same selection and region steps as DoMenuExtendByFund, but each qualifying line is trimmed
    ''' by the region instead of extended.
    ''' </summary>
    Private Sub DoMenuTrimByFund()
        Static bChkTrimByFund As Boolean
        Dim res As Integer
        Dim MM As MfMake
        Dim MF As MfMake ' multi を保持する変数.
        Dim NumFund As Integer
        Dim NumNotFund As Integer
        Dim hDC As Int32
        Dim RgnScaling As Single
        Dim Caption As String
        Dim lineStyle As LineStyleConstants
        Dim lineWidth As Single
        Dim FillStyle As FillStyleConstants
        Dim MsgBuf As String

        Dim TrimFlag As Boolean

        FullSelection()

        ' 閉鎖図形が1つ選択されていることを確認する。
        ' hDCを使用するのは HDC Leak を起こさないようにするため。
        Using _bmp As Graphics = picWork.CreateGraphics
            ' The device context is held only while counting, and the GoTo target below releases
            ' it before the Graphics is disposed.
            hDC = CType(_bmp.GetHdc.ToInt32, Int32)
            For Each MM In MfCollection(MfPage)
                With MM
                    If .SelectedHeadOrTail And .NoParent Then
                        If .FigType = FigTypeConstants.FIG_LINE And Not .Closed Then
                            NumNotFund += 1
                        Else
                            res = .MakeRegionNoClose(hDC)
                            If res <> 0 Then
                                DeleteObject(res)
                                MF = MM
                                NumFund += 1
                                If NumFund > 1 Then
                                    GoTo DoneCheckForm
                                End If
                            End If
                        End If
                    End If
                End With
            Next MM
DoneCheckForm:
            _bmp.ReleaseHdc()
        End Using
        MsgBuf = "このコマンドは直線と閉鎖図形との交差領域を調べて、<push><yellow>●</col><pop>○始点が残るように直線をトリミングします。"
        If NumFund = 0 Or NumFund > 1 Or NumNotFund = 0 Then
            GMsgBox(MsgBuf & "<BR>先に閉鎖図形を1つ選び、次に直線オブジェクトを1つ以上選んでから実行してください。", MsgBoxStyle.Information, , My.Resources.MSG_TRIMBYFUND)
            Exit Sub
        End If

        If Not bChkTrimByFund Then
            frmMsgBox.SetFeedback()
            GMsgBox(MsgBuf, MsgBoxStyle.Information)
            bChkTrimByFund = frmMsgBox.Checked
        End If

        With MF

            ' 閉鎖図形の領域を求める
            RgnScaling = 32000! / .SizeX
            If RgnScaling > 32000! / .SizeY Then RgnScaling = 32000! / .SizeY
            If RgnScaling > 10 Then RgnScaling = 10!
            pubRenderScaling = RgnScaling
            pubRenderMetafile = False

            ' キャプションを消去する
            Caption = .Caption
            .Caption = ""

            ' 極細かつ透明にしてテスト図を書く
            lineStyle = .LineStyle
            .LineStyle = LineStyleConstants.Solid

            lineWidth = .LineWidth
            .LineWidth = 1

            FillStyle = .FillStyle
            .FillStyle = FillStyleConstants.FSTransparent

            Using _bmp As Graphics = picWork.CreateGraphics
                hDC = _bmp.GetHdc.ToInt32
                res = .MakeRegionNoClose(hDC)
                _bmp.ReleaseHdc()
            End Using

            ' 図形の状態を復元する
            .Caption = Caption
            .LineStyle = lineStyle
            .LineWidth = lineWidth
            .FillStyle = FillStyle
        End With

        With MF
            SetUndo()
            For Each MM In MfCollection(MfPage)
                ' Unlike the extend command, lines are not filtered on MfNext. Any selected line
                ' other than MF may be trimmed.
                If MM.SelectedHeadOrTail AndAlso _
                   (MM.FigType = FigTypeConstants.FIG_LINE And Not MM Is MF) AndAlso _
                   MM.TrimByRegion(res, RgnScaling) Then TrimFlag = True
            Next MM
            ' The region is freed before the result check, so the early Exit Sub does not keep the
            ' handle.
            DeleteObject(res)

            ' When no line was trimmed, the undo point recorded above stays in place and no redraw
            ' is made.
            If Not TrimFlag Then
                GMsgBox("直線が閉鎖図形と交差する領域が見つかりませんでした。")
                Exit Sub
            End If
            Redraw()
            bEditFlag = True
        End With
    End Sub


    ' 頂点（端点）を移動
    '  Created: 2000/01/19
    ' Modified: 2000/01/19
    Private ReadOnly Property MenuMoveDir(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            ' Index 1 and 2 map to the vertical and horizontal items, matching the
            ' PointMoveDirection values set by the click handlers below. Any other value gives the
            ' free-move item.
            Select Case Index
                Case 1 : Return MenuVertexMove_Vertical
                Case 2 : Return MenuVertexMove_Horizontal
                Case Else : Return MenuVertexMove_Free
            End Select
        End Get
    End Property

    Private Sub MenuVertexMove_Free_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuVertexMove_Free.Click
        ' 0 means free movement; 1 and 2 limit the vertex move to vertical or horizontal.
        PointMoveDirection = 0
    End Sub

    Private Sub MenuVertexMove_Vertical_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuVertexMove_Vertical.Click
        PointMoveDirection = 1
    End Sub

    Private Sub MenuVertexMove_Horizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuVertexMove_Horizontal.Click
        PointMoveDirection = 2
    End Sub

    Private Sub MenuRotate_Degree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRotate_Degree.Click
        StartMenuF2(sender)
        On Error Resume Next

        ' Reset before the call, since DisagreeWithConvert2Line sets it to True only when it has
        ' already recorded an undo point.
        bUndoSetRotate = False
        If Not DisagreeWithConvert2Line(bUndoSetRotate) Then DoMenuRotate()
        EndMenu()
    End Sub

    ' 図形の幾つかのオブジェクトについて、 BeforeRotate が True を返すかチェックする。
    ' 戻り値 : メッセージボックスの返答が生成を許可する返答なら False, それ以外は True
    '  Created: 2001/09/12
    ' Modified: 2002/08/15
    Private Function DisagreeWithConvert2Line(Optional ByRef bUndoSet As Boolean = False, Optional ByVal bConvertChars As Boolean = False) As Boolean
        Dim msgAns As Boolean
        ' Cleared on every call, so a stale True from an earlier command cannot hide the need for
        ' an undo point.
        bUndoSet = False
        Dim MM As MfMake
        ClearOperation()
        For Each MM In MfCollection(MfPage)
            If MM.Selected Then
                If MM.BeforeRotate Then
                    ' 全てのオブジェクトを調べる前に知ることができた。
                    msgAns = True
                    ' One object that needs conversion is enough to ask, so the scan stops at the
                    ' first one.
                    Exit For
                End If
            End If
        Next MM
        If msgAns = True Then
            ' msgAns が True なら yes/no
            msgAns = GMsgBox("選択されたオブジェクトは基本図形や関数オブジェクトを含んでいます。" & _
                    "<BR>これらのオブジェクトは直線オブジェクトに変換しないと変形できません。" & _
                    "<BR>変形によって文字列の位置がずれる場合があります。" & _
                    "<BR><BR><RED>直線オブジェクトへの変換</COL>を実行しますか。", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.No
            ' Undo is recorded before BeforeRotate2 changes anything, so one undo step restores
            ' the objects as they were before conversion.
            If msgAns = False Then
                ' Convert2Line 実施
                ' 最初に SetUndo() を実行する。
                SetUndo()
                bUndoSet = True
                ClearOperation()
                For Each MM In MfCollection(MfPage)
                    If MM.Selected Then
                        ' bConvertChars is passed through; the slant and trapezoid commands call
                        ' with True, and the rotate commands leave it False.
                        MM.BeforeRotate2(bConvertChars)
                    End If
                Next MM
            End If
            DisagreeWithConvert2Line = msgAns
        End If
    End Function

    Private Sub DoMenuRotate()
        ' Static text of the last accepted entry, offered as the default next time; it starts as
        ' "45".
        Static lastDeg As String
        Dim Angle As Single
        Dim title As String
        Dim defData As String
        Dim InputData As String
        ' In guide mode the rotation needs a visible guide point, so the command stops with a
        ' notice when the guide is hidden.
        If nDeformMode = DeformModeConstants.DEFORMMODE_GUIDE AndAlso Not pubGuideShow Then
            MsgNoGuide(2)
            Exit Sub
        End If

        If Len(lastDeg) = 0 Then lastDeg = "45"

        title = "回転角度を入力してください。" & DeformInfo()
        defData = lastDeg

        ' The entry is narrowed to single-byte text and evaluated as an expression, so input such
        ' as 90/2 works. Only the real part of the result is used, and LimitAngle bounds the
        ' angle.
        InputData = Narrow(GInputBox(My.Resources.ROTATE, title, , defData))
        If Len(InputData) = 0 Then Exit Sub
        Angle = LimitAngle(CSng(Eval(InputData).Real))
        ' For a Single, Nothing is 0, so a zero angle (for example 360 if LimitAngle folds it to
        ' 0) exits without rotating or storing the entry.
        If Angle = Nothing Then Exit Sub

        ' The text as typed is stored, not the limited angle, so an expression is offered again
        ' unchanged.
        lastDeg = InputData

        DoRotate(Angle)
    End Sub

    Private Sub MenuRotate_Mouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRotate_Mouse.Click
        StartMenuF2(sender)
        On Error Resume Next

        bUndoSetRotate = False
        If Not DisagreeWithConvert2Line(bUndoSetRotate) Then DoMenuRotateByPole()
        EndMenu()
    End Sub

    ''' <summary>
    ''' Starts mouse rotation: picks the pivot into MoveX/MoveY, draws a 100-pixel pole from it,
    ''' moves the cursor to the pole's end and sets nRotateFlag to 1.
    ''' </summary>
    Private Sub DoMenuRotateByPole()
        Static bChkRotate As Boolean
        Dim MM As MfMake
        If Not bChkRotate Then
            frmMsgBox.SetFeedback()
            GMsgBox("マウスを移動すると回転棒と一緒に図形が回転します。回転角度を決定したらマウスをクリックしてください。" & _
                    "<BR 2>マウスの操作中でも<blue>F8キー</col>を押すことで、" & _
                    "回転棒の終点をグリッドに合わせるかどうかを変更できます。 ")
            bChkRotate = frmMsgBox.Checked
        End If

        ' 回転の中心点にも柔軟に対応
        MM = MfActive
        ' Pivot is the bounds center or top-left of MfActive, or the guide point in guide mode.
        ' Example: MinX2 10 and MaxX2 50 give MoveX 30.
        Select Case nDeformMode
            Case DeformModeConstants.DEFORMMODE_CENTER
                MoveX = (MM.MinX2 + MM.MaxX2) / 2
                MoveY = (MM.MinY2 + MM.MaxY2) / 2
            Case DeformModeConstants.DEFORMMODE_LEFTTOP
                MoveX = MM.MinX2
                MoveY = MM.MinY2
            Case Else
                If Not pubGuideShow Then
                    MsgNoGuide("回転の中心となる")
                    Exit Sub
                End If
                MoveX = pubGuideX
                MoveY = pubGuideY
        End Select
        MM = Nothing

        FigTypeTask(FigTypeConstants.FIG_POINTER)
        StatusBarHelp("クリックして回転終了")
        picCanvas.Cursor = curRotate(nCursorMode)
        ' The pole is drawn straight onto the canvas in canvas pixels (document coordinates times
        ' ZoomCanvas). The pen, brush and Graphics are disposed right after drawing.
        Dim _bmp As Graphics = picCanvas.CreateGraphics
        Dim _pen As Pen = New Pen(ColorTranslator.FromOle(DrawForeColor)) ' 描画色変更
        Dim _brush As SolidBrush = New SolidBrush(ColorTranslator.FromOle(DrawForeColor)) ' 描画色変更

        _bmp.DrawLine(_pen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * MoveX + 100, ZoomCanvas * MoveY)
        ' A 6-pixel dot centered on the pivot: the box starts 3 pixels up and left of it.
        _bmp.FillEllipse(_brush, ZoomCanvas * MoveX - 3, ZoomCanvas * MoveY - 3, CSng(6), CSng(6))
        _bmp.DrawEllipse(_pen, ZoomCanvas * MoveX - 3, ZoomCanvas * MoveY - 3, CSng(6), CSng(6))
        _brush.Dispose()
        _pen.Dispose()
        _bmp.Dispose()

        ' The cursor is put at the pole's right end, 100 pixels right of the pivot, so the first
        ' mouse move starts at zero angle.
        Cursor.Position = picCanvas.PointToScreen(New Point(CInt2(MoveX * ZoomCanvas + 100), CInt2(MoveY * ZoomCanvas)))
        nRotateFlag = 1 ' rotate by mouse
    End Sub

    ''' <summary>
    ''' Index 0 and 1 slant by typed value, and 3 and 4 slant with the mouse. Any other Index does
    ''' nothing after the conversion check.
    ''' </summary>
    Private Sub DoMenuPlg(ByVal sender As Object, ByVal Index As Integer)
        pubDialogTitle = GetMenuName(sender)
        ' Passes True so character objects are converted too, and keeps the undo flag in
        ' bUndoSetPlz.
        If Not DisagreeWithConvert2Line(bUndoSetPlz, True) Then
            Select Case Index
                Case 0 : DoMenuPlgHorz()
                Case 1 : DoMenuPlgVert()
                Case 3 : DoMenuPlgHorzPole()
                Case 4 : DoMenuPlgVertPole()
            End Select
        End If
        pubDialogTitle = ""
    End Sub

    Private Sub MenuSlant_Horz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSlant_Horz.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuPlg(sender, 0)
        EndMenu()
    End Sub

    Private Sub MenuSlant_Vert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSlant_Vert.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuPlg(sender, 1)
        EndMenu()
    End Sub

    Private Sub MenuSlant_HorzMouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSlant_HorzMouse.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuPlg(sender, 3)
        EndMenu()
    End Sub

    Private Sub MenuSlant_VertMouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSlant_VertMouse.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuPlg(sender, 4)
        EndMenu()
    End Sub

    ''' <summary>
    ''' Starts mouse horizontal slant: same pivot rules as rotation, a 100-pixel horizontal pole,
    ''' and nRotateFlag 2.
    ''' </summary>
    Private Sub DoMenuPlgHorzPole()
        Dim _right(1) As Integer

        HelpPlg()

        ' 傾斜の基準となる点にも柔軟に対応
        Dim MM As MfMake
        MM = MfActive
        Select Case nDeformMode
            Case DeformModeConstants.DEFORMMODE_CENTER
                MoveX = (MM.MinX2 + MM.MaxX2) / 2
                MoveY = (MM.MinY2 + MM.MaxY2) / 2
            Case DeformModeConstants.DEFORMMODE_LEFTTOP
                MoveX = MM.MinX2
                MoveY = MM.MinY2
            Case Else
                If Not pubGuideShow Then
                    MsgNoGuide("傾斜の基準となる")
                    Exit Sub
                End If
                MoveX = pubGuideX
                MoveY = pubGuideY
        End Select
        MM = Nothing

        ' マウスカーソルを変更
        FigTypeTask(FigTypeConstants.FIG_POINTER)
        StatusBarHelp("クリックして傾斜終了")
        Dim _bmp As Graphics = picCanvas.CreateGraphics
        Dim _pen As Pen = New Pen(ColorTranslator.FromOle(DrawForeColor)) ' 描画色変更
        _bmp.DrawLine(_pen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * MoveX + 100, ZoomCanvas * MoveY)
        _pen.Dispose()
        _bmp.Dispose()
        picCanvas.Cursor = curPlgHorz(nCursorMode)

        ' The cursor is set 100 pixels below the pivot, not at the pole's end.
        Cursor.Position = picCanvas.PointToScreen(New Point(CInt2(MoveX * ZoomCanvas), CInt2(MoveY * ZoomCanvas + 100)))
        nRotateFlag = 2 ' rotate by mouse


    End Sub

    ''' <summary>
    ''' Starts mouse vertical slant. It draws the same horizontal pole as the horizontal slant, but
    ''' uses the vertical cursor and nRotateFlag 4.
    ''' </summary>
    Private Sub DoMenuPlgVertPole()
        Dim _right(1) As Integer

        HelpPlg()
        ' 傾斜の基準となる点にも柔軟に対応
        Dim MM As MfMake
        MM = MfActive
        Select Case nDeformMode
            Case DeformModeConstants.DEFORMMODE_CENTER
                MoveX = (MM.MinX2 + MM.MaxX2) / 2
                MoveY = (MM.MinY2 + MM.MaxY2) / 2
            Case DeformModeConstants.DEFORMMODE_LEFTTOP
                MoveX = MM.MinX2
                MoveY = MM.MinY2
            Case Else
                If Not pubGuideShow Then
                    MsgNoGuide("傾斜の基準となる")
                    Exit Sub
                End If
                MoveX = pubGuideX
                MoveY = pubGuideY
        End Select
        MM = Nothing

        ' マウスカーソルを変更
        FigTypeTask(FigTypeConstants.FIG_POINTER)
        StatusBarHelp("クリックして傾斜終了")
        Dim _bmp As Graphics = picCanvas.CreateGraphics
        Dim _pen As Pen = New Pen(ColorTranslator.FromOle(DrawForeColor)) ' 描画色変更
        _bmp.DrawLine(_pen, ZoomCanvas * MoveX, ZoomCanvas * MoveY, ZoomCanvas * MoveX + 100, ZoomCanvas * MoveY)

        _pen.Dispose()
        _bmp.Dispose()
        picCanvas.Cursor = curPlgVert(nCursorMode)
        ' The cursor is set at the pole's right end, 100 pixels right of the pivot.
        Cursor.Position = picCanvas.PointToScreen(New Point(CInt2(MoveX * ZoomCanvas + 100), CInt2(MoveY * ZoomCanvas)))
        nRotateFlag = 4 ' rotate by mouse

    End Sub


    ''' <summary>
    ''' Shows the slant mouse tip until the user ticks the feedback box. The static flag has its own
    ''' storage, separate from DoMenuRotateByPole's flag of the same name.
    ''' </summary>
    Private Sub HelpPlg()
        Static bChkRotate As Boolean
        If Not bChkRotate Then
            With frmMsgBox
                .SetFeedback()
                GMsgBox("マウスを移動すると傾斜棒と一緒に図形が傾斜します。" & _
                        "<BR>変形を決定するときは、マウスをクリックしてください。" & _
                        "<BR 2>マウスの操作中でも<blue>F8キー</col>を押すことで、" & _
                        "マウス座標をグリッドに合わせるかどうかを変更できます。")
                bChkRotate = .Checked()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same once-only tip as HelpPlg, for trapezoid deformation, with its own static flag.
    ''' </summary>
    Private Sub HelpTrapezoid()
        Static bChkTrapezoid As Boolean
        If Not bChkTrapezoid Then
            With frmMsgBox
                .SetFeedback()
                GMsgBox("マウスを移動すると図形が変形します。" & _
                        "<BR>変形を決定するときは、マウスをクリックしてください。" & _
                        "<BR 2>マウスの操作中でも<blue>F8キー</col>を押すことで、" & _
                    "マウス座標をグリッドに合わせるかどうかを変更できます。")
                bChkTrapezoid = .Checked()
            End With
        End If
    End Sub


    ''' <summary>
    ''' Index 0 to 3 go to DoMenuTrapezoids unchanged. 5 and 6 become 0 and 1 for the top and bottom
    ''' mouse mode, and 7 and 8 become 0 and 1 for the left and right mouse mode. Index 4 and others
    ''' do nothing.
    ''' </summary>
    Private Sub DoMenuTrapezoidBase(ByVal sender As Object, ByVal Index As Integer)
        pubDialogTitle = GetMenuName(sender)
        If Not DisagreeWithConvert2Line(bUndoSetTrapezoid, True) Then
            Select Case Index
                Case 0 To 3
                    DoMenuTrapezoids(Index)
                Case 5, 6
                    DoMenuTrapezoidUDPole(Index - 5)
                Case 7, 8
                    DoMenuTrapezoidLRPole(Index - 7)
            End Select
        End If
        pubDialogTitle = ""
    End Sub


    Private Sub MenuTrapezoid_Top_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrapezoid_Top.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuTrapezoidBase(sender, 0)
        EndMenu()
    End Sub

    Private Sub MenuTrapezoid_Bottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrapezoid_Bottom.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuTrapezoidBase(sender, 1)
        EndMenu()
    End Sub

    Private Sub MenuTrapezoid_Left_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrapezoid_Left.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuTrapezoidBase(sender, 2)
        EndMenu()
    End Sub

    Private Sub MenuTrapezoid_Right_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrapezoid_Right.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuTrapezoidBase(sender, 3)
        EndMenu()
    End Sub

    Private Sub MenuTrapezoid_TopMouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrapezoid_TopMouse.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuTrapezoidBase(sender, 5)
        EndMenu()
    End Sub

    Private Sub MenuTrapezoid_BottomMouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrapezoid_BottomMouse.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuTrapezoidBase(sender, 6)
        EndMenu()
    End Sub

    Private Sub MenuTrapezoid_LeftMouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrapezoid_LeftMouse.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuTrapezoidBase(sender, 7)
        EndMenu()
    End Sub

    Private Sub MenuTrapezoid_RightMouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTrapezoid_RightMouse.Click
        StartMenuF2(sender)
        On Error Resume Next
        DoMenuTrapezoidBase(sender, 8)
        EndMenu()
    End Sub

    ''' <summary>
    ''' nIndex 0 deforms from the top edge and 1 from the bottom. MoveX/MoveY hold the fixed anchor
    ''' on that edge, and TrpzX/TrpzY hold the far corner.
    ''' </summary>
    Private Sub DoMenuTrapezoidUDPole(ByVal nIndex As Integer)
        Dim msgAns As Integer

        msgAns = ChooseBox(Nothing, "左揃えで台形変形(&L)*", _
                                    "中央揃えで台形変形(&C)", _
                                    "右揃えで台形変形(&R)", _
                                    "キャンセル#")
        ' The answer index 0, 1 or 2 maps to flags 1, 2 and 4. Cancel or any other answer exits
        ' before any state is set.
        Select Case msgAns
            Case 0 : nTrapezoidFlag = 1
            Case 1 : nTrapezoidFlag = 2
            Case 2 : nTrapezoidFlag = 4
            Case Else : Exit Sub
        End Select

        With MfActive
            ' Example with X bounds 10 to 50: left gives MoveX 10 and TrpzX 50, center gives 30
            ' and 50, and right gives 50 and 10.
            If nIndex = 0 Then
                Select Case nTrapezoidFlag
                    Case 1
                        MoveX = .MinX2
                        TrpzX = .MaxX2
                        MoveY = .MinY2
                        TrpzY = .MaxY2
                    Case 2
                        MoveX = (.MaxX2 + .MinX2) / 2
                        TrpzX = .MaxX2
                        MoveY = .MinY2
                        TrpzY = .MaxY2
                    Case 4
                        MoveX = .MaxX2
                        TrpzX = .MinX2
                        MoveY = .MinY2
                        TrpzY = .MaxY2
                End Select
            Else
                Select Case nTrapezoidFlag
                    Case 1
                        MoveX = .MinX2
                        TrpzX = .MaxX2
                        MoveY = .MaxY2
                        TrpzY = .MinY2
                    Case 2
                        MoveX = (.MaxX2 + .MinX2) / 2
                        TrpzX = .MaxX2
                        MoveY = .MaxY2
                        TrpzY = .MinY2
                    Case 4
                        MoveX = .MaxX2
                        TrpzX = .MinX2
                        MoveY = .MaxY2
                        TrpzY = .MinY2
                End Select
            End If
        End With

        ' マウスカーソルを変更
        Dim _right(1) As Integer

        HelpTrapezoid()
        FigTypeTask(FigTypeConstants.FIG_POINTER)
        StatusBarHelp("クリックして変形終了")
        picCanvas.Cursor = curPlgHorz(nCursorMode)
        ' The cursor starts at the moving corner of the chosen edge: x is TrpzX and y is that
        ' edge's MoveY.
        Cursor.Position = picCanvas.PointToScreen(New Point(CInt2(TrpzX * ZoomCanvas), CInt2(MoveY * ZoomCanvas)))
        ' 8 marks top-edge and 16 marks bottom-edge mouse trapezoid mode, distinct from the rotate
        ' (1) and slant (2, 4) codes.
        If nIndex = 0 Then
            nRotateFlag = 8 ' rotate by mouse
        Else
            nRotateFlag = 16 ' rotate by mouse
        End If
    End Sub


End Class
