' Menu and toolbar handlers of the main form that change the selected top-level figures of the
' current page; each one walks MfCollection(MfPage) and acts only on figures with NoParent set.
' Most editing paths take an undo snapshot with SetUndo or StartDeform before changing anything,
' then set bEditFlag and call Redraw(False). The four-point free transform works in two steps:
' XTransformTaskMove draws a rubber-band preview from the corner points gathered so far in
' XTransformX/XTransformY, and EndXTransform4 maps the active figure's bounding box onto those
' four points. Drop shadow and group frame share the DropShadowFrame field, so setting a shadow
' clears the frame, and clearing the frame also clears the shadow mode.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	

    ''' <summary>
    ''' Collects before changing anything. Candidates go into a temporary MfPageObj, so when none
    ''' qualify the method shows the explanatory message and leaves without recording undo.
    ''' </summary>
    Private Sub DoMenuSizeToPicture()
        Dim MF As MfMake
        Dim TmpMfCollection As New MfPageObj

        For Each MF In MfCollection(MfPage)
            With MF
                If .Selected = True And .NoParent = True Then
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        ' Len of Nothing is 0 in VB, so figures with no PictureName are excluded
                        ' as well as those with an empty name.
                        If Len(.PictureName) > 0 Then
                            TmpMfCollection.Add(MF, Nothing, Nothing, Nothing)
                        End If
                    End If
                End If
            End With
        Next MF

        If TmpMfCollection.Count() = 0 Then
            GMsgBox("このコマンドはピクチャーを読み込んだ基本図形の横幅を変えずに、ピクチャーの縦横比に合わせて高さを調節します。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        ' One undo snapshot covers every figure resized in the loop below.
        SetUndo(Nothing)

        If TmpMfCollection.Count() > 0 Then
            For Each MF In TmpMfCollection
                MF.SizeToPicture()
            Next MF
        End If

        Redraw(False)
    End Sub

    Private Sub MenuSelectNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSelectNext.Click
        StartMenuNotF2(sender, "")

        ' Exceptions from the selection step are swallowed so that EndMenu always runs after
        ' StartMenuNotF2.
        Try
            ButtonSelectAlternate()
        Catch ex As Exception
        End Try

        EndMenu()
    End Sub
    ''' <summary>
    ''' Holding Shift passes 1 to SelectAlternate and otherwise 0; the menu item and the toolbar
    ''' button both route through here.
    ''' </summary>
    Private Sub ButtonSelectAlternate()
        If ShiftKeyDown() = True Then
            SelectAlternate(1)
        Else
            SelectAlternate(0)
        End If
    End Sub
    Private Sub btnSelectAlternate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAlternate.Click
        Try
            ButtonSelectAlternate()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MenuFreeTransform4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFreeTransform4.Click
        StartMenuF2(sender, "")

        ' On Error Resume Next lets EndMenu run even if DoMenuFreeTransform raises an error.
        On Error Resume Next
        DoMenuFreeTransform(2)
        EndMenu()
    End Sub
    ''' <summary>
    ''' The source quad is the active figure's MinX2/MinY2/MaxX2/MaxY2 box, listed corner by corner
    ''' as (Min,Min), (Min,Max), (Max,Max), (Max,Min). The box corner (MinX2, MinY2) therefore goes
    ''' to target point 0, and (MaxX2, MinY2) goes to point 3. Every selected figure is mapped using
    ''' the active figure's box, not its own.
    ''' </summary>
    Private Sub EndXTransform4()
        Dim MF As MfMake
        Dim X1, Y1, X2, Y2 As Single
        Dim X3, Y3, X4, Y4 As Single

        With MfActive
            X1 = .MinX2
            Y1 = .MinY2
            X2 = .MinX2
            Y2 = .MaxY2
            X3 = .MaxX2
            Y3 = .MaxY2
            X4 = .MaxX2
            Y4 = .MinY2
        End With

        ' StartDeform and EndDeform bracket the loop. ClearOperation runs first, as it does in
        ' DoMenuDropShadow, where it comes before the Operated checks.
        StartDeform(bUndoSetXTransform)
        ClearOperation()

        For Each MF In MfCollection(MfPage)
            With MF
                If .Selected = True And .NoParent = True Then
                    .FreeTransform4(X1, Y1, _
                                    X2, Y2, _
                                    X3, Y3, _
                                    X4, Y4, _
                                    XTransformX(0), XTransformY(0), _
                                    XTransformX(1), XTransformY(1), _
                                    XTransformX(2), XTransformY(2), _
                                    XTransformX(3), XTransformY(3))
                    bEditFlag = True
                End If
            End With
        Next MF

        EndDeform()
        StatusBarHelp("")
        Redraw(False)
    End Sub

    ''' <summary>
    ''' Builds the circle's square bounds with IRect from two opposite corners, then fills and
    ''' outlines it. With centre (10,10) and Radius 2, the corners passed are (8,8) and (12,12).
    ''' </summary>
    Private Sub CanvasCirc(ByVal g As Graphics, ByVal gPen As Pen, ByVal gBrush As Brush, ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single)
        Dim CircRect As System.Drawing.Rectangle

        CircRect = IRect(CenterX - Radius, CenterY - Radius, CenterX + Radius, CenterY + Radius)
        g.FillEllipse(gBrush, CircRect)
        g.DrawEllipse(gPen, CircRect)
    End Sub
    ''' <summary>
    ''' Live preview while transform corners are picked. With nXTransform points in play, points 0
    ''' to nXTransform-2 are fixed, and the cursor (after AdjustToGrid) is the last. It draws the
    ''' polyline through the fixed points to the cursor and a radius-2 marker on each fixed point,
    ''' scaled by ZoomCanvas. For nXTransform = 3 that gives segments 0–1 and 1–cursor plus markers
    ''' at 0 and 1. Any other value draws nothing after the refresh.
    ''' </summary>
    Private Sub XTransformTaskMove(ByVal x As Single, ByVal y As Single)
        Dim Gr As Graphics
        Dim pen As Pen
        Dim brush As Brush

        AdjustToGrid(x, y)

        ' The canvas is refreshed first to erase the previous preview, because the drawing below
        ' goes straight onto a CreateGraphics surface that does not persist.
        picCanvas.Refresh()

        Gr = picCanvas.CreateGraphics
        pen = New Pen(ColorFromRGB(DrawForeColor))
        brush = New SolidBrush(ColorFromRGB(DrawForeColor))
        Select Case nXTransform
            Case 2
                Gr.DrawLine(pen, ZoomCanvas * XTransformX(0), ZoomCanvas * XTransformY(0), ZoomCanvas * x, ZoomCanvas * y)
                CanvasCirc(Gr, pen, brush, ZoomCanvas * XTransformX(0), ZoomCanvas * XTransformY(0), 2)
            Case 3
                Gr.DrawLine(pen, ZoomCanvas * XTransformX(0), ZoomCanvas * XTransformY(0), ZoomCanvas * XTransformX(1), ZoomCanvas * XTransformY(1))
                Gr.DrawLine(pen, ZoomCanvas * XTransformX(1), ZoomCanvas * XTransformY(1), ZoomCanvas * x, ZoomCanvas * y)
                CanvasCirc(Gr, pen, brush, ZoomCanvas * XTransformX(0), ZoomCanvas * XTransformY(0), 2)
                CanvasCirc(Gr, pen, brush, ZoomCanvas * XTransformX(1), ZoomCanvas * XTransformY(1), 2)
            Case 4
                Gr.DrawLine(pen, ZoomCanvas * XTransformX(0), ZoomCanvas * XTransformY(0), ZoomCanvas * XTransformX(1), ZoomCanvas * XTransformY(1))
                Gr.DrawLine(pen, ZoomCanvas * XTransformX(1), ZoomCanvas * XTransformY(1), ZoomCanvas * XTransformX(2), ZoomCanvas * XTransformY(2))
                Gr.DrawLine(pen, ZoomCanvas * XTransformX(2), ZoomCanvas * XTransformY(2), ZoomCanvas * x, ZoomCanvas * y)
                CanvasCirc(Gr, pen, brush, ZoomCanvas * XTransformX(0), ZoomCanvas * XTransformY(0), 2)
                CanvasCirc(Gr, pen, brush, ZoomCanvas * XTransformX(1), ZoomCanvas * XTransformY(1), 2)
                CanvasCirc(Gr, pen, brush, ZoomCanvas * XTransformX(2), ZoomCanvas * XTransformY(2), 2)
        End Select
        ' The pen, brush and Graphics are created on every mouse move, so they are disposed here
        ' each time.
        pen.Dispose()
        brush.Dispose()
        Gr.Dispose()
    End Sub
    Private Sub MenuDropShadowSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDropShadowSettings.Click
        ' pubDialogTitle is set before the dialog routine runs; exceptions are swallowed so that
        ' EndMenu still runs.
        pubDialogTitle = "ドロップシャドウの設定"
        Try
            DoMenuDropShadow()
        Catch ex As Exception
        End Try

        EndMenu()
    End Sub
    Private Sub MenuDropShadowClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDropShadowClear.Click
        pubDialogTitle = "ドロップシャドウの解除"
        Try
            DoMenuDropShadowClear()
        Catch ex As Exception
        End Try

        EndMenu()
    End Sub
    ''' <summary>
    ''' The first pass only checks whether any selected top-level figure has a shadow, so undo,
    ''' redraw and bEditFlag happen only when there is something to clear. The second pass skips
    ''' figures with a non-zero DropShadowFrame; DoGroupFrameClear zeroes both fields on those.
    ''' </summary>
    Private Sub DoMenuDropShadowClear()
        Dim MF As MfMake
        Dim Applied As Boolean

        For Each MF In MfCollection(MfPage)
            With MF
                If .SelectedAnyPart = True And .NoParent = True Then
                    If .DropShadowMode <> 0 Then
                        Applied = True
                        Exit For
                    End If
                End If
            End With
        Next MF

        If Applied = True Then
            SetUndo(Nothing)
            For Each MF In MfCollection(MfPage)
                With MF
                    If .SelectedAnyPart = True And .NoParent = True Then
                        If .DropShadowFrame = 0 Then
                            .GroupApply2("DropShadowMode", 0)
                        End If
                    End If
                End With
            Next MF
            Redraw(False)

            bEditFlag = True
        End If
    End Sub
    ''' <summary>
    ''' Same two-pass pattern, keyed on DropShadowFrame. On a hit, it zeroes both DropShadowMode and
    ''' DropShadowFrame on every selected top-level figure, whether or not that figure had a frame
    ''' itself.
    ''' </summary>
    Private Sub DoGroupFrameClear()
        Dim MF As MfMake
        Dim Applied As Boolean

        For Each MF In MfCollection(MfPage)
            With MF
                If .SelectedAnyPart = True And .NoParent = True Then
                    If .DropShadowFrame <> 0 Then
                        Applied = True
                        Exit For
                    End If
                End If
            End With
        Next MF

        If Applied = True Then
            SetUndo(Nothing)
            For Each MF In MfCollection(MfPage)
                With MF
                    If .SelectedAnyPart = True And .NoParent = True Then
                        .GroupApply2("DropShadowMode", 0)
                        .GroupApply2("DropShadowFrame", 0)
                    End If
                End With
            Next MF
            Redraw(False)

            bEditFlag = True
        End If
    End Sub
    ''' <summary>
    ''' The head of the active figure (MfActive.MfHead) is the reference that seeds the
    ''' frmDropShadow dialog. On OK, the dialog's values are applied to every selected top-level
    ''' figure.
    ''' </summary>
    Private Sub DoMenuDropShadow()
        'エコーの場合と異なり最も前面のオブジェクトを選択してください、とか注意書きを出す必要ない

        Dim MF As MfMake
        Dim MFOne As MfMake
        Dim frmA As frmDropShadow

        If MfActive Is Nothing Then
            GMsgBox("このコマンドはGDI+の機能を使って図形に半透明な影を描きます。<BR>図形を選択してから実行してください。<BR 2>なお、ドロップシャドウは画面表示およびビットマップ出力（コピーまたは保存）のときだけ有効になります。", _
            MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        MFOne = MfActive.MfHead

        ' Confirming clears the head's group frame with its own undo step before the dialog opens;
        ' Cancel leaves the method with nothing changed.
        If MFOne.DropShadowFrame <> 0 Then
            If GMsgBox("ドロップシャドウを設定するとグループの輪郭表示は解除されます。", _
                MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then Exit Sub
            SetUndo(Nothing)
            MFOne.DropShadowFrame = 0
            bEditFlag = True
        End If

        CenterAlign(CType(frmDropShadow, Form), DLG_VERTPOS.DVP_Center)
        frmA = frmDropShadow

        With frmA
            If .mReference Is Nothing Then
                .mReference = New MfMake
            End If

            ' CopyObject fills the dialog's mReference from the head; mReference is created on
            ' first use.
            MFOne.CopyObject(.mReference, False, False)

            ' The fields are seeded only when the head already has a shadow; otherwise the dialog
            ' keeps whatever values it held before.
            If MFOne.DropShadowMode <> 0 Then
                .txtMode.Text = MFOne.DropShadowMode
                .txtWidth.Text = MFOne.m_DropShadowWidth
                .txtDistance.Text = MFOne.DropShadowDistance
                .txtAngle.Text = MFOne.DropShadowAngle
                .colButton1.Color = MFOne.m_DropShadowColor
            End If

            If .ShowDialog = DialogResult.OK Then
                Application.DoEvents()

                ' Undo is recorded only when bit 2 of pubUndoLevel is set.
                If (pubUndoLevel And 2) > 0 Then SetUndo(Nothing)

                ClearOperation()

                For Each MF In MfCollection(MfPage)
                    With MF
                        If .SelectedAnyPart = True And .NoParent = True Then
                            ' Operated is set once a figure has received the values, so each
                            ' figure is written at most once per run.
                            If .Operated = False Then
                                ' Val parses leniently: "12px" gives 12 and non-numeric text gives
                                ' 0. A DropShadowMode of 0 is the value the clear and menu code
                                ' treat as no shadow.
                                .GroupApply2("DropShadowMode", Val(frmA.txtMode.Text))
                                .GroupApply2("m_DropShadowWidth", Val(frmA.txtWidth.Text))
                                .GroupApply2("DropShadowDistance", Val(frmA.txtDistance.Text))
                                .GroupApply2("DropShadowAngle", Val(frmA.txtAngle.Text))
                                .GroupApply2("m_DropShadowColor", frmA.colButton1.Color)
                                .GroupApply2("DropShadowFrame", 0)
                                .Operated = True
                            End If
                        End If
                    End With
                Next MF
                frmA = Nothing

                Redraw(False)

                bEditFlag = True
            End If
        End With
    End Sub

    Private Sub MenuEcho_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEcho.DropDownOpening
        Dim flg As Boolean = True

        If MfActive Is Nothing Then
            flg = False
        Else
            With MfActive
                ' Clear is enabled only when an active figure exists and its head has a non-zero
                ' EchoNumEchos.
                If .MfHead.EchoNumEchos = 0 Then
                    flg = False
                End If
            End With
        End If

        MenuEchoClear.Enabled = flg
    End Sub
    Private Sub MenuDropShadow_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDropShadow.DropDownOpening
        Dim flg As Boolean = True

        If MfActive Is Nothing Then
            flg = False
        Else
            With MfActive
                ' Unlike the echo menu, this checks DropShadowMode on the active figure itself
                ' rather than on its MfHead.
                If .DropShadowMode = 0 Then
                    flg = False
                End If
            End With
        End If

        MenuDropShadowClear.Enabled = flg
    End Sub
    Private Sub MenuRead_0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuRead_0.Click, MenuRead_1.Click, MenuRead_3.Click, MenuRead_5.Click, MenuRead_6.Click
        On Error Resume Next

        ' Five items share this handler, and the last character of the sender's name selects the
        ' read-out. For example, MenuRead_5 gives Val("5") = 5, so DoReadOut(5, 0) is called.
        DoReadOut(CInt2(Val(Strings.Right(CType(sender, ToolStripMenuItem).Name, 1))), 0)
    End Sub
    Private Sub timReduceZoom_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timReduceZoom.Tick
        ' The timer disables itself first, which makes each start a one-shot call to ReduceZoom.
        timReduceZoom.Enabled = False
        ReduceZoom()
    End Sub
    Private Sub PopupMenuGeometric_GDIdotted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuGeometric_GDIdotted.Click
        DoMenuGeometricPen(6)
    End Sub

    Private Sub MenuToolBunpu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuToolBunpu.Click
        ' FundExtra is set before FigTypeTask starts the fundamental-figure tool.
        FundExtra = FundExtraConstants.FUND_EX_BUNPU
        FigTypeTask(FigTypeConstants.FIG_FUNDAMENTAL)
    End Sub

End Class
