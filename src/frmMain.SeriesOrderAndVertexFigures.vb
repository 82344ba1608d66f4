' Reorders or removes the line series inside a group, and edits, copies, cuts, deletes and pastes
' the figure drawn at a line's vertices (the marker child). ConvertOrders loads frmOrder from the
' group's line children and shows it. If the order or removal flags that come back differ from the
' identity order, it records undo and rebuilds the affected groups through ConvertOrdersSub. The
' vertex-figure routines find their target through MfActive.VFigTarget and read its first child
' into frmMarker. After OK they replace the marker child on every selected top-level object. Cut,
' copy and delete go through DoMenuVertexFigDelete, which fills ClipCollection via MfItemCopy, and
' paste turns a single top-level clipboard object back into a marker.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' Shows the order dialog for the line children of g and applies the returned order and removal
	''' flags. It handles at most 100 lines, matching dialog slots 0 to 99. The change goes either
	''' to every selected top-level object or to g alone, depending on how their line counts
	''' compare.
	''' </summary>
	Private Sub ConvertOrders(ByRef g As MfMake)
		
		Dim a As MfMake
		Dim b As MfMake
		Dim i As Integer
		Dim idx As Integer
		Dim nOrder As Integer

		Dim ord() As Integer
		Dim bDelete() As Boolean
        Dim bComp, bNComp As Boolean

        bComp = False
        bNComp = False

        ' Sets bComp if some selected top-level object has as many standard lines as g, and bNComp
        ' if some has a different count. For example, with selections of 4, 4 and 3 lines and g
        ' with 4, both flags are set, so the message is shown and only g is changed.
        For Each a In MfCollection(MfPage)
            If a.Selected And a.NoParent Then
                If a.NumStdLineGraphs() = g.NumStdLineGraphs() Then
                    bComp = True
                Else
                    bNComp = True
                End If
            End If
        Next
        If bComp And bNComp Then
            GMsgBox("選択されたオブジェクトに含まれる折れ線の数が異なるので、[順序の設定]はアクティブオブジェクトだけに適用されます。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "", Nothing, 0)
        End If

        CenterAlign(frmOrder, DLG_VERTPOS.DVP_Center)
        With frmOrder

            ' nOrder starts at 0 and counts only line children. The limit is checked before each
            ' child of any kind, so once 100 lines are counted, the next child ends the sub
            ' without showing the dialog. A group whose 100th line is its last child still passes.
            For Each a In g.Children
                If nOrder > 99 Then
                    GMsgBox("[順序の設定]コマンドで " & 100 & " 個を越える折れ線からなるグループは編集できません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                End If
                If a.FigType = FigTypeConstants.FIG_LINE Then
                    If a.LineStyle = LineStyleConstants.Invisible Then
                        ' A colour of -1 tells the dialog that the line is invisible. The width is
                        ' still passed on below.
                        .SeriesColor(nOrder) = -1
                        .SeriesStyle(nOrder) = 0
                    Else
                        .SeriesColor(nOrder) = a.LineColor
                        .SeriesStyle(nOrder) = CInt(a.LineStyle)
                    End If
                    .SeriesWidth(nOrder) = a.LineWidth
                    .SeriesMarker(nOrder) = 0
                    ' Only the first child of a line is examined. Its marker attributes are copied
                    ' only when it is flagged IsLineMarker; otherwise SeriesMarker stays 0.
                    If a.ChildrenCount > 0 Then
                        idx = 1
                        b = a.Children(idx)
                        If b.IsLineMarker Then
                            If b.LineStyle = LineStyleConstants.Invisible Then
                                .SeriesMarkerColor(nOrder) = -1
                            Else
                                .SeriesMarkerColor(nOrder) = b.LineColor
                            End If
                            .SeriesMarkerWidth(nOrder) = b.LineWidth
                            If b.FillStyle = FillStyleConstants.FSTransparent Then
                                .SeriesMarkerFColor(nOrder) = -1
                            Else
                                .SeriesMarkerFColor(nOrder) = b.FillColor
                            End If
                            .SeriesMarkerSize(nOrder) = b.SizeX
                            .SeriesMarker(nOrder) = frmSeries.FundTypeToIndex(b.FundType)
                        End If
                    End If
                    nOrder += 1
                End If
            Next a
            ' Resets all 100 slots to the identity order with nothing removed, so the dialog
            ' always starts from the current order, whatever an earlier use left there.
            For i = 0 To 99
                .SeriesOrder(i) = i
                .SeriesRemove(i) = False
            Next i
            .SetMaxSeries(nOrder)


            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

                System.Windows.Forms.Application.DoEvents()
                ' With nOrder = 0 the arrays are empty and the loops below do not run. In that
                ' case i ends at 0, which is not below 0, so nothing is applied.
                ReDim ord(nOrder - 1)
                ReDim bDelete(nOrder - 1)
                For i = 0 To nOrder - 1
                    ord(i) = .SeriesOrder(i)
                    bDelete(i) = .SeriesRemove(i)
                Next

                ' Stops at the first slot that was moved or marked for removal. An untouched
                ' identity order leaves i = nOrder, so no undo is recorded and nothing is rebuilt.
                ' For example, ord = {0,2,1} stops at i = 1.
                For i = 0 To nOrder - 1
                    If ord(i) <> i Or bDelete(i) Then Exit For
                Next
                If i < nOrder Then

                    ' Undo is recorded before any group is changed, so one undo step covers every
                    ' group rebuilt below.
                    Call SetUndo(Nothing)

                    'ユーザフォーム・コントロールの順序設定を適用する
                    If bComp And Not bNComp Then
                        For Each a In MfCollection(MfPage)
                            If a.Selected And a.NoParent Then
                                ConvertOrdersSub(a, ord, bDelete, nOrder)
                            End If
                        Next
                    Else
                        ConvertOrdersSub(g, ord, bDelete, nOrder)
                    End If

                    Call Redraw(False)
                    bEditFlag = True
                End If
            End If

        End With
	End Sub
	
	''' <summary>
	''' Rebuilds g's children in the order given by so. so(i) is the index, counting FIG_LINE
	''' children only, of the line that goes to position i, and sr, indexed by that line index,
	''' marks lines to drop. A group directly before a line moves with it. For example, children [G,
	''' L0, L1] with so = {1,0} give L1, then G and L0. k is the number of lines.
	''' </summary>
	Private Sub ConvertOrdersSub(ByVal g As MfMake, ByVal so() As Integer, ByVal sr() As Boolean, ByVal k As Integer)
		Dim a As MfMake
        Dim b As MfPageObj
        Dim mError As MfPageObj
        Dim i As Integer
        Dim n As Integer
        Dim c As Integer
        Dim nLines As Integer

        b = New MfPageObj
        mError = New MfPageObj
        ' 折れ線オブジェクトを指定順で記録コレクションに格納（直前のグループは折れ線に含める）
        For i = 0 To k - 1
            n = so(i)
            nLines = 0
            For c = 1 To g.ChildrenCount
                If g.Children(c).FigType = FigTypeConstants.FIG_LINE Then
                    If nLines = n Then
                        If c > 1 Then
                            If g.Children(c - 1).FigType = FigTypeConstants.FIG_GROUP Then
                                b.Add(g.Children(c - 1), Nothing, Nothing, Nothing)
                                If Not sr(n) Then
                                    mError.Add(g.Children(c - 1), Nothing, Nothing, Nothing)
                                End If
                            End If
                        End If
                        b.Add(g.Children(c), Nothing, Nothing, Nothing)
                        If Not sr(n) Then
                            mError.Add(g.Children(c), Nothing, Nothing, Nothing)
                        End If
                    End If
                    nLines = nLines + 1
                End If
            Next c
        Next i
        ' オブジェクトをコレクションから消去
        For Each a In b
            a.DeleteChildren(True)
            RemoveMfItem(a, False)
        Next
        g.Children.Clear()
        ' オブジェクトをコレクションに再登録
        For Each a In mError
            ' Each kept object is re-inserted into the page collection before g, in the new order.
            ' It is linked back as g's child only if its parent reference still points to g.
            AddGroupBefore(a, g)
            If a.MfParent Is g Then
                g.Children.Add(a, Nothing, Nothing, Nothing)
            End If
        Next
	End Sub
	
	''' <summary>
	''' Any error raised in the worker goes to ErrMsgBox. EndMenu runs on both the normal and the
	''' error path.
	''' </summary>
	Private Sub MenuVertexFigure_Wizard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexFigure_Wizard.Click
		pubDialogTitle = "頂点の図形の設定"
		On Error GoTo Err_
		
		Call DoMenuVertexFigMarker()
		
		Call EndMenu()
		
		Exit Sub
Err_: 
		
		Call ErrMsgBox("MenuVertexFigure_Wizard")
		
		Call EndMenu()
		
	End Sub
	
	''' <summary>
	''' Loads the active target's current marker into frmMarker. On OK it rebuilds the marker of
	''' every selected top-level object from the dialog values. bLmMod and bFmMod record whether the
	''' old marker's picture or text settings should carry over into the new shapes.
	''' </summary>
	Private Sub DoMenuVertexFigMarker()
		Dim b As MfMake
		Dim g As MfMake
		Dim c As MfMake
        Dim fsize As Single
        Dim lwidth As Single
		Dim bLmMod As Boolean
		Dim bFmMod As Boolean
		Dim vname As String
		Dim vKeep As MfMake
		
		If MfActive IsNot Nothing Then
			c = MfActive.VFigTarget
		End If
        If c IsNot Nothing Then
            CenterAlign(frmMarker, DLG_VERTPOS.DVP_Center)
            With frmMarker
                If c.ChildrenCount > 0 Then
                    b = c.Children(1)
                    ' For a fundamental marker, a copy is kept in mRef when it has a picture or a
                    ' caption, so those settings can be reapplied to the new shape later.
                    If b.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If Len(b.PictureName) > 0 Then
                            bLmMod = True
                            .mRef = New MfMake
                            b.CopyObject(.mRef, False, False)
                        End If

                        If Len(b.Caption) > 0 Then
                            ' A text marker whose type is "string" is edited directly with
                            ' FundData instead of this dialog. MfActive is swapped to the marker
                            ' for the call and restored on both outcomes, and the sub then
                            ' returns.
                            If b.FundType = "string" Then
                                vKeep = MfActive
                                MfActive = b
                                If FundData(True) = True Then
                                    MfActive = vKeep
                                    Call Redraw(False)
                                    bEditFlag = True
                                Else
                                    MfActive = vKeep
                                End If
                                Exit Sub
                            End If
                            bFmMod = True
                            .mRef = New MfMake
                            b.CopyObject(.mRef, False, False)
                        End If

                        .imcMarker.SelectedIndex = .FundTypeToIndex(b.FundType)
                        .chkIsometric.Checked = b.Isotropic
                        .chkIsometric.Enabled = True

                    ElseIf b.FigType = FigTypeConstants.FIG_FUNC2 And (b.FundType <> "") Then
                        .imcMarker.SelectedIndex = .FundTypeToIndex(b.FundType)
                        .chkIsometric.Checked = b.Isotropic
                        .chkIsometric.Enabled = True

                    Else
                        ' Any other kind of marker, such as a group, is shown as the last list
                        ' entry. The whole marker is kept in mRef for reuse, and isotropic is
                        ' disabled because it is not applied to a copied group.
                        .imcMarker.SelectedIndex = .imcMarker.Items.Count - 1
                        .mRef = New MfMake
                        b.CopyGroup(.mRef)
                        .chkIsometric.Checked = b.Isotropic
                        .chkIsometric.Enabled = False
                    End If

                    If b.LineStyle = LineStyleConstants.Invisible Then
                        .colMarkerLine.Transparent = True
                    Else
                        .colMarkerLine.Color2 = b.LineColor
                    End If
                    .cmbMarkerWidth.Text = b.LineWidth

                    If b.FillStyle = FillStyleConstants.FSTransparent Then
                        .colMarkerFill.Transparent = True
                    Else
                        .colMarkerFill.Color2 = b.FillColor
                    End If

                    .cmbSize.Text = b.SizeX

                Else
                    ' With no marker yet, index 0 is preselected; index 0 produces no marker when
                    ' the dialog result is applied.
                    .imcMarker.SelectedIndex = 0
                    .chkIsometric.Checked = True
                    .chkIsometric.Enabled = True
                End If

                Dim dlgResult As System.Windows.Forms.DialogResult = .ShowDialog(Me)
                System.Windows.Forms.Application.DoEvents()
                ' Any result other than OK drops mRef so no copy is left on the dialog.
                If dlgResult <> System.Windows.Forms.DialogResult.OK Then
                    .mRef = Nothing
                    Exit Sub
                End If

                Call SetUndo(Nothing)

                ' Sizes of zero or less become 1, and negative widths become 0. For example, a
                ' size of "0" gives 1 and a width of "-2" gives 0.
                fsize = Eval(.cmbSize.Text).Real
                If fsize <= 0 Then fsize = 1

                lwidth = Eval(.cmbMarkerWidth.Text).Real
                If lwidth < 0 Then lwidth = 0

                vname = .IndexToFundType(.imcMarker.SelectedIndex)
                Dim bIso = .chkIsometric.Checked
                For Each g In MfCollection(MfPage)
                    If g.Selected And g.NoParent Then
                        c = g.VFigTarget
                        If c IsNot Nothing Then
                            ' Existing markers are always removed first. When index 0 is chosen,
                            ' nothing new is built, so the target simply loses its marker.
                            c.DeleteChildren(False)

                            If .imcMarker.SelectedIndex > 0 Then
                                b = New MfMake


                                ' For "others" the saved group is copied. Otherwise only the
                                ' picture properties, or the caption and font, of the old marker
                                ' are carried into the new shape.
                                If vname = "others" Then
                                    If .mRef IsNot Nothing Then .mRef.CopyGroup(b)
                                Else
                                    If bLmMod Then
                                        With .mRef
                                            b.PictureName = .PictureName
                                            b.PicDirection = .PicDirection
                                            b.PicSizeClip = .PicSizeClip
                                            b.PicSizeMode = .PicSizeMode
                                            b.PicSizePercent = .PicSizePercent
                                        End With
                                    End If

                                    If bFmMod Then
                                        b.Caption = .mRef.Caption
                                        CopyFontStyle(b, .mRef)
                                    End If

                                    With b
                                        ' The shape is an fsize-by-fsize square at the origin.
                                        ' FuncMarker is tried first; if it returns False, the
                                        ' shape becomes a fundamental figure of type vname with
                                        ' its points recalculated.
                                        .SetDiagonal(0, 0, fsize, fsize, False)
                                        If Not .FuncMarker(vname, bIso) Then
                                            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                            .FundType = vname
                                            .Isotropic = bIso
                                            .CalcPoints(False)
                                        End If
                                    End With
                                End If

                                If Not b Is Nothing Then
                                    ' A transparent line becomes Invisible with black colour, and
                                    ' a transparent fill becomes FSTransparent with white colour.
                                    ' GroupApply sets these on a group marker as a whole.
                                    If .colMarkerLine.Transparent Then
                                        b.GroupApply("LineStyle2", LineStyleConstants.Invisible)
                                        b.GroupApply("LineColor", RGBColor.Black)
                                    Else
                                        b.GroupApply("LineStyle2", LineStyleConstants.Solid)
                                        b.GroupApply("LineColor", .colMarkerLine.Color)
                                    End If
                                    b.GroupApply("LineWidth", lwidth)

                                    If .colMarkerFill.Transparent Then
                                        b.GroupApply("FillStyle", FillStyleConstants.FSTransparent)
                                        b.GroupApply("FillColor", RGBColor.White)
                                    Else
                                        b.GroupApply("FillStyle", FillStyleConstants.FSSolid)
                                        b.GroupApply("FillColor", .colMarkerFill.Color)
                                    End If

                                    ' The marker goes into the page collection just before its
                                    ' target, then is linked as the target's child. IsLineMarker
                                    ' is set so routines such as ConvertOrders treat it as a
                                    ' marker.
                                    AddGroupBefore(b, c)
                                    c.Children.Add(b, Nothing, Nothing, Nothing)
                                    b.MfParent = c
                                    b.IsLineMarker = True
                                End If
                            End If
                        End If
                    End If
                Next
                ' mRef is shared by all targets in the loop, so it is released only after the last
                ' one.
                .mRef = Nothing
            End With

            Call Redraw(False)
            bEditFlag = True
        End If
	End Sub
	
	''' <summary>
	''' Alternative marker editor that changes the existing marker in place instead of rebuilding
	''' it. Index 0 means a fundamental marker is removed. The value from the width box is held in
	''' shape_height and used as the line width.
	''' </summary>
	Private Sub DoMenuVertexFigMarker_()
		Dim b As MfMake
		Dim c As MfMake
		Dim g As MfMake
		Dim ll, tt, rr, bb As Single
		Dim shape_width, shape_height As Single
		
		If MfActive IsNot Nothing Then
			c = MfActive.VFigTarget
		End If
        If c IsNot Nothing Then

            With frmMarker
                If c.ChildrenCount > 0 Then
                    b = c.Children(1)
                    If b.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If Len(b.PictureName) > 0 Then
                            .mRef = New MfMake
                            b.CopyObject(.mRef, False, False)
                        End If
                        .imcMarker.SelectedIndex = .FundTypeToIndex(b.FundType)
                    Else
                        .imcMarker.SelectedIndex = 0
                        .mRef = New MfMake
                        b.CopyGroup(.mRef)
                    End If

                    If b.LineStyle = LineStyleConstants.Invisible Then
                        .colMarkerLine.Transparent = True
                    Else
                        .colMarkerLine.Color2 = b.LineColor
                    End If
                    .cmbMarkerWidth.Text = b.LineWidth

                    If b.FillStyle = FillStyleConstants.FSTransparent Then
                        .colMarkerFill.Transparent = True
                    Else
                        .colMarkerFill.Color2 = b.FillColor
                    End If

                    .cmbSize.Text = b.SizeX

                    If b.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        .chkIsometric.Checked = b.Isotropic
                    Else
                        .chkIsometric.Checked = True
                    End If
                Else
                    .imcMarker.SelectedIndex = 0
                    .chkIsometric.Checked = True
                End If

                ' Only Cancel stops here; any other result proceeds to apply the settings.
                If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                Call SetUndo(Nothing)

                shape_width = Eval(.cmbSize.Text).Real
                If shape_width <= 0 Then shape_width = 1

                shape_height = Eval(.cmbMarkerWidth.Text).Real
                If shape_height < 0 Then shape_height = 0

                For Each g In MfCollection(MfPage)
                    If g.Selected And g.NoParent Then

                        c = g.VFigTarget
                        If c IsNot Nothing Then
                            ' A target with exactly one marker child is edited in place. A
                            ' fundamental marker is deleted for index 0 or has its type changed
                            ' otherwise. For any other marker, the user is asked whether to
                            ' replace it with a basic shape.
                            If c.ChildrenCount = 1 Then
                                b = c.Children(1)

                                If b.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                    If .imcMarker.SelectedIndex = 0 Then
                                        c.DeleteChildren(False)
                                    Else
                                        b.FundType = .IndexToFundType(.imcMarker.SelectedIndex)
                                    End If
                                Else
                                    If .imcMarker.SelectedIndex > 0 Then
                                        If GMsgBox("現在の頂点図形は基本図形ではありません。<BR>基本図形に変更しますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes Then

                                            c.DeleteChildren(False)
                                            b = New MfMake
                                            b.FundType = .IndexToFundType(.imcMarker.SelectedIndex)
                                            With b
                                                .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                                .Isotropic = True
                                                .IsLineMarker = True
                                                ' Four corners of a square of side shape_width at
                                                ' the origin, from which CalcPoints builds the
                                                ' shape.
                                                .AddData(0, 0)
                                                .AddData(shape_width, 0)
                                                .AddData(shape_width, shape_width)
                                                .AddData(0, shape_width)
                                                .CalcPoints(False)
                                            End With

                                            ' Inserted into the page collection before the target,
                                            ' then linked as its child.
                                            AddMfItemBefore(b, c)
                                            c.Children.Add(b, Nothing, Nothing, Nothing)
                                            b.MfParent = c
                                        End If
                                    End If
                                End If
                            Else
                                ' Applies when the target does not have exactly one child: with a
                                ' nonzero index a new square marker is added.
                                If .imcMarker.SelectedIndex > 0 Then
                                    b = New MfMake
                                    b.FundType = .IndexToFundType(.imcMarker.SelectedIndex)
                                    With b
                                        .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                        .Isotropic = True
                                        .IsLineMarker = True
                                        .AddData(0, 0)
                                        .AddData(shape_width, 0)
                                        .AddData(shape_width, shape_width)
                                        .AddData(0, shape_width)
                                        .CalcPoints(False)
                                    End With

                                    AddMfItemBefore(b, c)
                                    c.Children.Add(b, Nothing, Nothing, Nothing)
                                    b.MfParent = c
                                End If
                            End If

                            ' Styling and resizing happen only when the target ends with exactly
                            ' one marker child.
                            If c.ChildrenCount = 1 Then
                                b = c.Children(1)
                                If .colMarkerLine.Transparent Then
                                    b.GroupApply("LineStyle2", LineStyleConstants.Invisible)
                                    b.GroupApply("LineColor", RGBColor.Black)
                                Else
                                    b.GroupApply("LineStyle2", LineStyleConstants.Solid)
                                    b.GroupApply("LineColor", .colMarkerLine.Color)
                                End If
                                b.GroupApply("LineWidth", shape_height)

                                If .colMarkerFill.Transparent Then
                                    b.GroupApply("FillStyle", FillStyleConstants.FSTransparent)
                                    b.GroupApply("FillColor", RGBColor.White)
                                Else
                                    b.GroupApply("FillStyle", FillStyleConstants.FSSolid)
                                    b.GroupApply("FillColor", .colMarkerFill.Color)
                                End If

                                If b.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then b.Isotropic = .chkIsometric.Checked

                                With b
                                    ll = .MinX()
                                    tt = .MinY()
                                    rr = .MaxX()
                                    bb = .MaxY()
                                    ' Stretches the marker from its current bounding box to a
                                    ' square of side shape_width anchored at the old top-left
                                    ' corner. For example, box (2,3)-(6,5) with a width of 4
                                    ' becomes (2,3)-(6,7).
                                    .StretchGroup(ll, rr, tt, bb, ll, ll + shape_width, tt, tt + shape_width, False)
                                End With
                            End If
                        End If
                    End If
                Next

            End With

            Call Redraw(False)
            bEditFlag = True
        End If
	End Sub
	
	''' <summary>
	''' Index selects the action: 0 deletes, 1 copies and 2 cuts. The copy is made before the
	''' deletion, so a cut still captures the marker.
	''' </summary>
	Private Sub DoMenuVertexFigDelete(ByVal Index As Short)
		Dim a As MfMake
        Dim c As MfMake

        If MfActive IsNot Nothing Then
            c = MfActive.VFigTarget
        End If
        If c IsNot Nothing Then
            If c.ChildrenCount = 0 Then Exit Sub
            a = c.Children(1)

            If Index = 1 Or Index = 2 Then
                ' The copy is positioned so its top-left corner lands on the target's minimum
                ' corner.
                Call MfItemCopy(a, c.MinX, c.MinY)
            End If

            If Index = 0 Or Index = 2 Then
                Call SetUndo(Nothing)

                ' A group's children are deleted before the group itself is removed. The target
                ' then gets an empty child collection, so it has no marker.
                If a.FigType = FigTypeConstants.FIG_GROUP Then
                    a.DeleteChildren(False)
                End If
                RemoveMfItem(a, False)
                c.Children = New MfPageObj

                Call Redraw(False)
                bEditFlag = True
            End If

            If Index = 1 Or Index = 2 Then
                ' Paste is enabled only when the copy put something on the clipboard.
                ' CopyFromNowhere marks the clipboard as filled by this copy.
                If ClipCollection.Count > 0 Then
                    btnPaste.Enabled = True
                    ClipboardSetLink(Me, LinkInfo)

                    GMsgBox("頂点の図形はクリップボードにコピーされました。", MsgBoxStyle.OkOnly, "", Nothing, 0)

                    CopyFromNowhere = True
                Else
                    btnPaste.Enabled = False
                End If
            End If
        End If
	End Sub
	
	
	''' <summary>
	''' Fills ClipCollection with copies of mSource and all its descendants, shifted so mSource's
	''' minimum corner lands at (ax, ay). IDKey links each page object to the key of its copy, so
	''' every IDKey on the page is cleared first to keep keys from an earlier copy from matching.
	''' For example, ax = 10 with MinX = 4 shifts everything by 6.
	''' </summary>
	Private Sub MfItemCopy(ByRef mSource As MfMake, ByVal ax As Single, ByVal ay As Single)
		Dim a As MfMake
		Dim baseKey As String
		Dim b As MfMake
        Dim prevObj As MfMake

        If mSource IsNot Nothing Then
            ClipCollection = New MfPageObj
            For Each a In MfCollection(MfPage)
                a.IDKey = ""
            Next

            b = New MfMake
            ax = ax - mSource.MinX
            ay = ay - mSource.MinY

            mSource.CopyObject(b, False, False)
            With b
                .Selected = True
                .Activate = True
                ' The copies are no longer flagged as markers, so they paste as ordinary figures.
                ' Only the root copy is active.
                .IsLineMarker = False
                .OffsetData(ax, ay)
            End With
            ClipCollection.Add(b, b.Key, Nothing, Nothing)
            mSource.IDKey = b.Key

            For Each a In MfCollection(MfPage)
                If a.IsOffspringOf(mSource) Then
                    b = New MfMake
                    a.CopyObject(b, False, False)
                    With b
                        .Selected = True
                        .Activate = False
                        .IsLineMarker = False
                        .OffsetData(ax, ay)
                    End With
                    ClipCollection.Add(b, b.Key, Nothing, Nothing)
                    a.IDKey = b.Key
                End If
            Next

            ' Second pass: the links of each copied object are rewritten to point at the matching
            ' copies, found through IDKey. For the root, only its children are linked; its
            ' previous, next and parent links are not set here.
            For Each a In MfCollection(MfPage)
                If a Is mSource Then
                    baseKey = a.IDKey
                    If Len(baseKey) > 0 Then
                        For Each b In a.Children
                            ClipCollection(baseKey).Children.Add(ClipCollection(b.IDKey), Nothing, Nothing, Nothing)
                        Next
                    End If
                Else
                    prevObj = a
                    baseKey = prevObj.IDKey
                    If Len(baseKey) > 0 Then
                        If prevObj.HasPrev Then
                            ClipCollection(baseKey).MfPrev = ClipCollection(prevObj.MfPrev.IDKey)
                        End If
                        If prevObj.HasNext Then
                            ClipCollection(baseKey).MfNext = ClipCollection(prevObj.MfNext.IDKey)
                        End If
                        If prevObj.HasParent Then
                            ClipCollection(baseKey).MfParent = ClipCollection(prevObj.MfParent.IDKey)
                        End If

                        For Each b In prevObj.Children
                            ClipCollection(baseKey).Children.Add(ClipCollection(b.IDKey), Nothing, Nothing, Nothing)
                        Next
                    End If
                    prevObj = Nothing
                End If
            Next
        End If
	End Sub
	
	''' <summary>
	''' Cut: index 2 copies and then deletes the marker.
	''' </summary>
	Private Sub MenuVertexFigure_Cut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexFigure_Cut.Click
		pubDialogTitle = "頂点図形の切り取り"
		On Error GoTo Err_
		
		Call DoMenuVertexFigDelete(2)
		
		Call EndMenu()
		
		Exit Sub
Err_: 
		
		Call ErrMsgBox("MenuVertexFigure_Cut")
		
		Call EndMenu()
		
	End Sub
	
	''' <summary>
	''' Copy: index 1 copies the marker without deleting it.
	''' </summary>
	Private Sub MenuVertexFigure_Copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexFigure_Copy.Click
		pubDialogTitle = "頂点図形のコピー"
		On Error GoTo Err_
		
		Call DoMenuVertexFigDelete(1)
		
		Call EndMenu()
		
		Exit Sub
Err_: 
		
		Call ErrMsgBox("MenuVertexFigure_Copy")
		
		Call EndMenu()
		
	End Sub
	
	''' <summary>
	''' Delete: index 0 removes the marker without copying it.
	''' </summary>
	Private Sub MenuVertexFigure_Delete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexFigure_Delete.Click
		pubDialogTitle = "頂点図形の削除"
		On Error GoTo Err_
		
		Call DoMenuVertexFigDelete(0)
		
		Call EndMenu()
		
		Exit Sub
Err_: 
		
		Call ErrMsgBox("MenuVertexFigure_Delete")
		
		Call EndMenu()
		
	End Sub
	
	''' <summary>
	''' Pastes the clipboard as the active target's marker. This needs exactly one top-level
	''' clipboard object of group, fundamental or function type; otherwise a message is shown. Any
	''' existing marker is replaced.
	''' </summary>
	Private Sub DoMenuVertexFigPaste()
		Dim i As Integer
		Dim a As MfMake
		Dim b As MfMake
        Dim c As MfMake
        Dim e As MfMake

        If MfActive IsNot Nothing Then e = MfActive.VFigTarget

        If e Is Nothing Then
            GMsgBox("図形の貼り付け先になる直線または曲線オブジェクトが選択されていません。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        End If

        ' i counts top-level clipboard objects and c keeps the last one found. A count of 0 or
        ' more than 1 goes to the message.
        For Each a In ClipCollection
            If a.NoParent Then
                c = a
                i = i + 1
            End If
        Next a

        If i = 1 Then
            If c.FigType = FigTypeConstants.FIG_GROUP Or c.FigType = FigTypeConstants.FIG_FUNDAMENTAL Or c.FigType = FigTypeConstants.FIG_FUNC1 Or c.FigType = FigTypeConstants.FIG_FUNC2 Then
                If e.ChildrenCount > 0 Then
                    e.DeleteChildren(False)
                End If
                b = New MfMake
                ' A copy is pasted, so the clipboard object is left as it was and can be pasted
                ' again. The copy and its members are flagged as markers and made visible.
                c.CopyGroup(b)

                b.GroupApply("IsLineMarker", True)
                b.GroupApply("Invisible", False)

                AddGroupBefore(b, e)
                e.Children.Add(b, Nothing, Nothing, Nothing)
                b.MfParent = e

                Call Redraw(False)
                bEditFlag = True
            Else
                ' Jumps to the shared message in the Else branch, so an unsupported type gets the
                ' same message as a wrong count.
                GoTo Msg_
            End If
        Else
Msg_:

            GMsgBox("この機能は1つの基本図形または関数またはグループをコピーしてから実行してください。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "", Nothing, 0)
        End If
    End Sub

    ''' <summary>
    ''' Paste handler, with the same error and EndMenu handling as the other handlers.
    ''' </summary>
    Private Sub MenuVertexFigure_Paste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertexFigure_Paste.Click
		pubDialogTitle = "頂点図形の貼り付け"
		On Error GoTo Err_
		
		Call DoMenuVertexFigPaste()
		
		Call EndMenu()
		
		Exit Sub
Err_: 
		
		Call ErrMsgBox("MenuVertexFigure_Paste")
		
		Call EndMenu()
		
	End Sub
End Class
