' Edits or creates a 3D plot figure through the frmFuncXYZ dialog, then stores every setting back
' into the figure's pipe-separated string properties. In show-dialog mode, MinStr, MaxStr,
' PointStr, YFuncStr, XFuncStr, LoopStr and CommentStr are split field by field into dialog
' controls. Other dialog modes reset only a few controls, and no-dialog mode skips the dialog
' entirely. After the dialog is accepted, new-figure mode first builds a fresh group figure from
' the template. The same strings are then rebuilt from the controls in the order they were read,
' so the load and save steps must change together. Every path except a cancelled dialog ends by
' redrawing through UpdateThreeDPlot and marking the document edited.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Runtime.InteropServices

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '***********************************************
    '*　　　　　　　　３Ｄグラフ作成           　█　*
    '***********************************************
    Public Function ThreeDPlot( _
                     ByVal ConvertMode As ConvertModeConstants, _
                     ByVal X As Single, _
                     ByVal Y As Single) As Boolean

        ' Holds the data-source child figure that receives a copy of the dialog's data object when
        ' data plotting is on.
        Dim MfNew As MfMake

        Dim SmallStr As String, Cap As String
        Dim ZoomStr As String, ColorMapStr As String, ContourStr As String
        Dim tmp As Integer, AxisFlag As Integer
        Dim i As Integer, n As Integer
        Dim ContourType As Integer, PStyle As Integer
        Dim AxisStr As String, LabelStr As String
        Dim Pt3dStr As String, GridStr As String, DWord As String
        Dim FxStr As String, LoopS As String, FuncStr As String
        ' True when the figure being edited already fills with alpha blending; the save step uses
        ' it to keep alpha blending instead of switching to a solid fill. It stays False outside
        ' show-dialog mode, so new figures get a solid fill.
        Dim bNoTimeInside As Boolean

        ' Stays False only when the dialog is cancelled; every other path reaches the redraw at
        ' the end and returns True.
        ThreeDPlot = False

        Select Case ConvertMode

            ' No dialog: the figure's stored strings are used unchanged and only the redraw below
            ' runs.
            Case ConvertModeConstants.CONVERT_NODIALOG

                'ダイアログなし

            Case Else

                'ダイアログ表示

                With frmFuncXYZ
                    ' Only show-dialog mode loads the dialog from the active figure. Other dialog
                    ' modes, such as creating a new figure, leave most controls as they are and
                    ' reset only the lighting and Z-bound controls in the Else branch.
                    If ConvertMode = ConvertModeConstants.CONVERT_SHOWDIALOG Then
                        '全般
                        '線幅・色・塗り
                        .txtLineWidth.Text = MfActive.LineWidth
                        .colLineColor.Color = MfActive.LineColor
                        If MfActive.LineStyle = LineStyleConstants.Invisible Then
                            .colLineColor.Transparent = True
                        Else
                            .colLineColor.Transparent = False
                            ' The guard stops a stored style that is outside the combo box's range
                            ' from being used as an index; in that case the previous selection
                            ' stays.
                            If MfActive.LineStyle < .cmbLineStyle.Items.Count Then .cmbLineStyle.SelectedIndex = CInt(MfActive.LineStyle)
                        End If
                        .colFillColor.Color = MfActive.FillColor
                        If MfActive.FillStyle = FillStyleConstants.FSTransparent Then
                            .colFillColor.Transparent = True
                        Else
                            .colFillColor.Transparent = False
                        End If
                        ' Alpha blending has no check box of its own, so it is remembered here and
                        ' restored on save when fill is enabled and not transparent.
                        If MfActive.FillStyle = FillStyleConstants.FSAlphaBlend Then
                            'アルファブレンドあり
                            bNoTimeInside = True
                        Else
                            bNoTimeInside = False
                        End If

                        'Mfカスタム領域で3dプロット解析
                        '関数定義・パラメタ文字列
                        SmallStr = MfActive.MinStr   '関数定義・パラメタ文字列セット用
                        ' Each GetParam call on the same SmallStr yields the next pipe-separated
                        ' field, so MinStr is read as first range, second range, then T range,
                        ' matching how the fields are joined on save.
                        .txtMin.Text = GetParam(SmallStr)
                        .txtMin2.Text = GetParam(SmallStr)
                        .txtMinT.Text = GetParam(SmallStr)
                        SmallStr = MfActive.MaxStr   '関数定義・パラメタ文字列セット用
                        .txtMax.Text = GetParam(SmallStr)
                        .txtMax2.Text = GetParam(SmallStr)
                        .txtMaxT.Text = GetParam(SmallStr)
                        SmallStr = MfActive.PointStr   '関数定義・パラメタ文字列セット用
                        .txtPoints.Text = GetParam(SmallStr)
                        .txtPoints2.Text = GetParam(SmallStr)
                        .txtNumLines.Text = GetParam(SmallStr)
                        .txtNumLines2.Text = GetParam(SmallStr)
                        .txtNumT.Text = GetParam(SmallStr)
                        ' YFuncStr stores view azimuth, elevation and zoom as three fields; an
                        ' empty zoom field is shown as "0".
                        SmallStr = MfActive.YFuncStr
                        .txtAzimuth.Text = GetParam(SmallStr)
                        .txtElevation.Text = GetParam(SmallStr)
                        ZoomStr = GetParam(SmallStr)
                        If VB.Len(ZoomStr) > 0 Then
                            .txtZoom.Text = ZoomStr
                        Else
                            .txtZoom.Text = "0"
                        End If

                        'データ描画
                        .txtXFunc.Text = ""
                        ' XFuncStr either names a data-plot mode or holds the function text. The
                        ' DATAPLOT names pick data type 0 and set the X and Y axis-data boxes from
                        ' the X/Y suffix; DATAPLOTXYZ picks type 1 and DATAPLOTPXYZ type 2. When a
                        ' child exists, each of these copies the first child figure (Children is
                        ' indexed from 1) into a new DataObj.
                        Select Case MfActive.XFuncStr
                            Case "DATAPLOT"
                                If MfActive.ChildrenCount() > 0 Then
                                    .DataObj = New MfMake
                                    MfActive.Children(1).CopyObject(.DataObj, False, False)
                                End If
                                .chkUseData.Checked = True
                                .optDataType(0).Checked = True
                                .chkXAxisData.Checked = False
                                .chkYAxisData.Checked = False
                            Case "DATAPLOTX"
                                If MfActive.ChildrenCount() > 0 Then
                                    .DataObj = New MfMake
                                    MfActive.Children(1).CopyObject(.DataObj, False, False)
                                End If
                                .chkUseData.Checked = True
                                .optDataType(0).Checked = True
                                .chkXAxisData.Checked = True
                                .chkYAxisData.Checked = False
                            Case "DATAPLOTY"
                                If MfActive.ChildrenCount() > 0 Then
                                    .DataObj = New MfMake
                                    MfActive.Children(1).CopyObject(.DataObj, False, False)
                                End If
                                .chkUseData.Checked = True
                                .optDataType(0).Checked = True
                                .chkXAxisData.Checked = False
                                .chkYAxisData.Checked = True
                            Case "DATAPLOTXY"
                                If MfActive.ChildrenCount() > 0 Then
                                    .DataObj = New MfMake
                                    MfActive.Children(1).CopyObject(.DataObj, False, False)
                                End If
                                .chkUseData.Checked = True
                                .optDataType(0).Checked = True
                                .chkXAxisData.Checked = True
                                .chkYAxisData.Checked = True
                            Case "DATAPLOTXYZ"
                                If MfActive.ChildrenCount() > 0 Then
                                    .DataObj = New MfMake
                                    MfActive.Children(1).CopyObject(.DataObj, False, False)
                                End If
                                .chkUseData.Checked = True
                                .optDataType(1).Checked = True
                                .chkXAxisData.Checked = False
                                .chkYAxisData.Checked = False
                            Case "DATAPLOTPXYZ"
                                If MfActive.ChildrenCount() > 0 Then
                                    .DataObj = New MfMake
                                    MfActive.Children(1).CopyObject(.DataObj, False, False)
                                End If
                                .chkUseData.Checked = True
                                .optDataType(2).Checked = True
                                .chkXAxisData.Checked = False
                                .chkYAxisData.Checked = False
                            ' Any other text is a function definition. A trailing "@XYZ" selects
                            ' data type 1 and "@PXYZ" selects type 2, and the suffix is cut off
                            ' before display; e.g. "sin(x)@PXYZ" shows "sin(x)" with type 2.
                            ' Testing "@XYZ" first is harmless because the last four characters of
                            ' a "@PXYZ" string are "PXYZ".
                            Case Else
                                .chkUseData.Checked = False
                                FxStr = MfActive.XFuncStr
                                If VB.Right(FxStr, 4) = "@XYZ" Then
                                    .optDataType(1).Checked = True
                                    .txtXFunc.Text = VB.Left(FxStr, VB.Len(FxStr) - 4)
                                ElseIf VB.Right(FxStr, 5) = "@PXYZ" Then
                                    .optDataType(2).Checked = True
                                    .txtXFunc.Text = VB.Left(FxStr, VB.Len(FxStr) - 5)
                                Else
                                    .optDataType(0).Checked = True
                                    .txtXFunc.Text = FxStr
                                End If
                        End Select
                        'グラフの描画
                        .txtLimX1.Text = MfActive.LimX1Str
                        .txtLimX2.Text = MfActive.LimX2Str
                        .txtLimY1.Text = MfActive.LimY1Str
                        .txtLimY2.Text = MfActive.LimY2Str
                        .txtLimZ1.Text = MfActive.LimZ1Str
                        .txtLimZ2.Text = MfActive.LimZ2Str
                        ' The check box means user-set limits, so it is the inverse of AutoRange;
                        ' the six limit strings are copied as text, not evaluated.
                        .chkUserAxis.Checked = Not (MfActive.AutoRange)


                        '３ｄ軸座標パラメタ（パラメータｐｒｉｖａｔｅ項目に常に保存）
                        SmallStr = MfActive.LoopStr '軸情報・パラメタ文字列セット用
                        ' LoopStr is the long axis and rendering record. Its first field is a bit
                        ' set: 1 main axis, 2 sub axis, 4 sub-axis border, 8 tick grid. For
                        ' example, 5 checks only the main axis and the sub-axis border.
                        i = CInt2(VB.Val(GetParam(SmallStr)))
                        If i And &H1 Then
                            .chkMainAxis.Checked = True
                        Else
                            .chkMainAxis.Checked = False
                        End If
                        If i And &H2 Then
                            .chkSubAxis.Checked = True
                        Else
                            .chkSubAxis.Checked = False
                        End If
                        If i And &H4 Then
                            .chkSubAxisBorder.Checked = True
                        Else
                            .chkSubAxisBorder.Checked = False
                        End If
                        If i And &H8 Then
                            .chkTickGrid.Checked = True
                        Else
                            .chkTickGrid.Checked = False
                        End If
                        ' Eighteen fields follow as X, Y, Z triples: origin, tick interval, tick
                        ' length, small tick interval, small tick length and tick spacing.
                        .txtOrgX.Text = GetParam(SmallStr)
                        .txtOrgY.Text = GetParam(SmallStr)
                        .txtOrgZ.Text = GetParam(SmallStr)
                        .txtTickX.Text = GetParam(SmallStr)
                        .txtTickY.Text = GetParam(SmallStr)
                        .txtTickZ.Text = GetParam(SmallStr)
                        .txtTickLenX.Text = GetParam(SmallStr)
                        .txtTickLenY.Text = GetParam(SmallStr)
                        .txtTickLenZ.Text = GetParam(SmallStr)
                        .txtSmTickX.Text = GetParam(SmallStr)
                        .txtSmTickY.Text = GetParam(SmallStr)
                        .txtSmTickZ.Text = GetParam(SmallStr)
                        .txtSmTickLenX.Text = GetParam(SmallStr)
                        .txtSmTickLenY.Text = GetParam(SmallStr)
                        .txtSmTickLenZ.Text = GetParam(SmallStr)
                        .txtTickSpaceX.Text = GetParam(SmallStr)
                        .txtTickSpaceY.Text = GetParam(SmallStr)
                        .txtTickSpaceZ.Text = GetParam(SmallStr)

                        ' Tick-label visibility is packed as bit 1 for X, 2 for Y and 4 for Z; a
                        ' value of 6 shows labels on Y and Z only.
                        i = CInt2(VB.Val(GetParam(SmallStr)))  '目盛ラベルX
                        If i And &H1 Then
                            .chkTickStrX.Checked = True
                        Else
                            .chkTickStrX.Checked = False
                        End If
                        If i And &H2 Then
                            .chkTickStrY.Checked = True
                        Else
                            .chkTickStrY.Checked = False
                        End If
                        If i And &H4 Then
                            .chkTickStrZ.Checked = True
                        Else
                            .chkTickStrZ.Checked = False
                        End If

                        ' The back plane takes two fields, color then transparency flag. The axis
                        ' line color follows, then the five fields that the save step writes as
                        ' AxisStr: three widths and the sub-axis and tick style indexes.
                        DWord = GetParam(SmallStr)
                        .colBackPlane.Color = CInt2(VB.Val(DWord))
                        DWord = GetParam(SmallStr)
                        .colBackPlane.Transparent = CBool2(DWord)
                        .colAxisLine.Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .txtAxisWidth.Text = GetParam(SmallStr)
                        .txtSubAxisWidth.Text = GetParam(SmallStr)
                        .txtTickWidth.Text = GetParam(SmallStr)
                        .cmbSubAxisStyle.SelectedIndex = CInt2(VB.Val(GetParam(SmallStr)))
                        .cmbTickStyle.SelectedIndex = CInt2(VB.Val(GetParam(SmallStr)))

                        '描画モード(線・点・格子描画)
                        PStyle = CInt2(VB.Val(GetParam(SmallStr)))
                        With .cmbPlotStyle
                            ' The low six bits of the plot style pick the mode and map to combo
                            ' indexes 0 to 6: 1 line, 2 points, 4 contour points, 17 contour
                            ' segments, 18 contour curves, 32 four-point grid, 48 three-point
                            ' grid. A code outside this list leaves the selection unchanged.
                            Select Case PStyle And &H3F
                                Case 1 '線
                                    .SelectedIndex = 0
                                Case 2  '点
                                    .SelectedIndex = 1
                                Case 4 '等高線点
                                    .SelectedIndex = 2
                                Case 17 '等高線線分
                                    .SelectedIndex = 3
                                Case 18 '等高線曲線
                                    .SelectedIndex = 4
                                Case 32 '格子（４）
                                    .SelectedIndex = 5
                                Case 48 '格子（３）
                                    .SelectedIndex = 6
                            End Select
                        End With
                        ' Bits 0x100 and 0x200 mark line color and fill color use. For example, a
                        ' stored 273 is 17 plus 256, giving contour segments with line color
                        ' checked and fill color unchecked. Grid styles are saved without these
                        ' bits, so both boxes come back unchecked for them.
                        .chkLineColor.Checked = ((PStyle And &H100) <> 0)
                        .chkFillColor.Checked = ((PStyle And &H200) <> 0)

                        'レイヤー
                        .txtRayXYZ.Text = GetParam(SmallStr) & "," & GetParam(SmallStr) & "," & GetParam(SmallStr)

                        '格子の場合の色設定
                        .cmbNumColorMap.Text = GetParam(SmallStr)
                        ' The layer text and the color map count are followed by seven color-map
                        ' colors, then a Z-coloring flag (any nonzero value checks it) and the
                        ' map's minimum and maximum.
                        .colMap(0).Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .colMap(1).Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .colMap(2).Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .colMap(3).Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .colMap(4).Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .colMap(5).Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .colMap(6).Color = CInt2(VB.Val(GetParam(SmallStr)))
                        If VB.Val(GetParam(SmallStr)) = 0# Then
                            .chkUseZ.Checked = False
                        Else
                            .chkUseZ.Checked = True
                        End If
                        .txtColMapMin.Text = GetParam(SmallStr)
                        .txtColMapMax.Text = GetParam(SmallStr)

                        '等高線
                        i = CInt2(VB.Val(GetParam(SmallStr)))
                        ' Contour flags: bits 1 and 2 choose the 3D contour option (indexes 1 and
                        ' 2), bits 4, 8 and 16 choose the floor option (indexes 1 to 3), and
                        ' 0x100/0x200 set the two color boxes. If several bits of one group are
                        ' set, the last If that matches wins. For example, 266 = 256+8+2 gives 3D
                        ' index 2, floor index 2 and the first color checked.
                        If (i And &H3) = 0 Then
                            .cmbContour3D.SelectedIndex = 0
                        End If
                        If (i And &H1) > 0 Then
                            .cmbContour3D.SelectedIndex = 1
                        End If
                        If (i And &H2) > 0 Then
                            .cmbContour3D.SelectedIndex = 2
                        End If
                        If (i And &H1C) = 0 Then
                            .cmbContourFloor.SelectedIndex = 0
                        End If
                        If (i And &H4) > 0 Then
                            .cmbContourFloor.SelectedIndex = 1
                        End If
                        If (i And &H8) > 0 Then
                            .cmbContourFloor.SelectedIndex = 2
                        End If
                        If (i And &H10) > 0 Then
                            .cmbContourFloor.SelectedIndex = 3
                        End If
                        .chkContourColor.Checked = ((i And &H100) > 0)
                        .chkContourColor2.Checked = ((i And &H200) > 0)

                        ' The contour record continues with count, both colors, both widths and
                        ' both line style indexes, in the same order as ContourStr on save.
                        .txtContourNum.Text = GetParam(SmallStr)
                        .colContourColor.Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .colContourColor2.Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .txtContourWidth.Text = GetParam(SmallStr)
                        .txtContourWidth2.Text = GetParam(SmallStr)
                        .cmbContourStyle.SelectedIndex = CInt2(VB.Val(GetParam(SmallStr)))
                        .cmbContourStyle2.SelectedIndex = CInt2(VB.Val(GetParam(SmallStr)))

                        'ラベル
                        .txtStrHPosX.Text = GetParam(SmallStr)
                        .txtStrHPosY.Text = GetParam(SmallStr)
                        .txtStrHPosZ.Text = GetParam(SmallStr)
                        .txtStrVPosX.Text = GetParam(SmallStr)
                        .txtStrVPosY.Text = GetParam(SmallStr)
                        .txtStrVPosZ.Text = GetParam(SmallStr)
                        DWord = GetParam(SmallStr)
                        i = CInt2(VB.Val(DWord))
                        ' Six label alignment indexes share one integer, four bits each, from the
                        ' lowest nibble up: horizontal X, Y, Z, then vertical X, Y, Z. For 3145761
                        ' the masks give horizontal X 1, horizontal Y 2 and vertical Z 3, with the
                        ' rest 0.
                        .cmbStrHAlignX.SelectedIndex = i And &HF
                        .cmbStrHAlignY.SelectedIndex = (i And &HF0) \ 16
                        .cmbStrHAlignZ.SelectedIndex = (i And &HF00) \ 256
                        .cmbStrVAlignX.SelectedIndex = (i And &HF000) \ 4096
                        .cmbStrVAlignY.SelectedIndex = (i And &HF0000) \ 65536
                        .cmbStrVAlignZ.SelectedIndex = (i And &HF00000) \ 1048576

                        '３Ｄポインター
                        'Ｘ
                        i = CInt2(VB.Val(GetParam(SmallStr)))
                        ' Each axis's 3D pointer uses four fields: a flag set (1 show, 2 use its
                        ' color), a style index, a size and a color. The same layout repeats for Y
                        ' and Z.
                        .chk3DPointX.Checked = ((i And &H1) > 0)
                        .chk3DPointColX.Checked = ((i And &H2) > 0)
                        .cmb3DPointX.SelectedIndex = CInt2(VB.Val(GetParam(SmallStr)))
                        Cap = GetParam(SmallStr)
                        ' A size that evaluates to zero or less is replaced by "1", so the dialog
                        ' never shows a non-positive pointer size.
                        If Eval(Cap).Real <= 0 Then Cap = "1"
                        .txt3DPointX.Text = Cap
                        .col3DPointX.Color = CInt2(VB.Val(GetParam(SmallStr)))

                        'Ｙ
                        i = CInt2(VB.Val(GetParam(SmallStr)))
                        .chk3DPointY.Checked = ((i And &H1) > 0)
                        .chk3DPointColY.Checked = ((i And &H2) > 0)
                        .cmb3DPointY.SelectedIndex = CInt2(VB.Val(GetParam(SmallStr)))
                        Cap = GetParam(SmallStr)
                        If Eval(Cap).Real <= 0 Then Cap = "1"
                        .txt3DPointY.Text = Cap
                        .col3DPointY.Color = CInt2(VB.Val(GetParam(SmallStr)))

                        'Ｚ
                        i = CInt2(VB.Val(GetParam(SmallStr)))
                        .chk3DPointZ.Checked = ((i And &H1) > 0)
                        .chk3DPointColZ.Checked = ((i And &H2) > 0)
                        .cmb3DPointZ.SelectedIndex = CInt2(VB.Val(GetParam(SmallStr)))
                        Cap = GetParam(SmallStr)
                        If Eval(Cap).Real <= 0 Then Cap = "1"
                        .txt3DPointZ.Text = Cap
                        .col3DPointZ.Color = CInt2(VB.Val(GetParam(SmallStr)))


                        ' Sub-axis and grid colors come as flag/color pairs, and any nonzero flag
                        ' checks its box; the two ignore flags follow the same nonzero rule.
                        .chkSubAxisColor.Checked = (VB.Val(GetParam(SmallStr)) <> 0)
                        .colSubAxisLine.Color = CInt2(VB.Val(GetParam(SmallStr)))
                        .chkGridColor.Checked = (VB.Val(GetParam(SmallStr)) <> 0)
                        .colGridLine.Color = CInt2(VB.Val(GetParam(SmallStr)))

                        .chkIgnoreX.Checked = (VB.Val(GetParam(SmallStr)) <> 0)
                        .chkIgnoreY.Checked = (VB.Val(GetParam(SmallStr)) <> 0)

                        ' Reflection color comes first, then a reflection power that is raised to
                        ' "1" when it evaluates below 1.
                        .colReflection.Color = CInt2(VB.Val(GetParam(SmallStr)))
                        Cap = GetParam(SmallStr)
                        If Eval(Cap).Real < 1 Then Cap = "1"
                        .txtRefPower.Text = Cap

                        ' The lighting function index is followed by the ambient level. An empty
                        ' level becomes "0", and the value is clamped into 0..1 by replacing it
                        ' with the nearer bound, so "1.5" becomes "1" and "-0.2" becomes "0".
                        .cmdLight.SelectedIndex = CInt2(VB.Val(GetParam(SmallStr)))     '光源関数
                        Cap = GetParam(SmallStr)
                        If VB.Len(Cap) = 0 Then Cap = "0"
                        If Eval(Cap).Real < 0 Then Cap = "0"
                        If Eval(Cap).Real > 1 Then Cap = "1"
                        .txtAmbient.Text = Cap


                        ' The Z lower and upper bounds are each a flag followed by a value. An
                        ' empty flag field, as when LoopStr ends before it, leaves the bound off
                        ' with -1E33 (or +1E33), and the value field is then not read.
                        Cap = GetParam(SmallStr)
                        If VB.Len(Cap) > 0 Then
                            .chkLBoundZ.Checked = (VB.Val(Cap) <> 0)
                            .txtLBoundZ.Text = GetParam(SmallStr)
                        Else
                            .chkLBoundZ.Checked = False
                            .txtLBoundZ.Text = "-1E33"
                        End If
                        Cap = GetParam(SmallStr)
                        If VB.Len(Cap) > 0 Then
                            .chkUBoundZ.Checked = (VB.Val(Cap) <> 0)
                            .txtUBoundZ.Text = GetParam(SmallStr)
                        Else
                            .chkUBoundZ.Checked = False
                            .txtUBoundZ.Text = "+1E33"
                        End If

                        '書式
                        SmallStr = MfActive.CommentStr '書式文字列セット用
                        ' CommentStr holds the X, Y and Z number formats. An empty field selects
                        ' the first list entry. Other text goes into the box with no list item
                        ' selected, so custom formats are shown as typed.
                        If VB.Len(SmallStr) > 0 Then
                            Cap = GetParam(SmallStr)
                            If VB.Len(Cap) = 0 Then
                                .cmbStrFmtX.SelectedIndex = 0
                            Else
                                .cmbStrFmtX.SelectedIndex = -1
                                .cmbStrFmtX.Text = Cap
                            End If
                            Cap = GetParam(SmallStr)
                            If VB.Len(Cap) = 0 Then
                                .cmbStrFmtY.SelectedIndex = 0
                            Else
                                .cmbStrFmtY.SelectedIndex = -1
                                .cmbStrFmtY.Text = Cap
                            End If
                            Cap = GetParam(SmallStr)
                            If VB.Len(Cap) = 0 Then
                                .cmbStrFmtZ.SelectedIndex = 0
                            Else
                                .cmbStrFmtZ.SelectedIndex = -1
                                .cmbStrFmtZ.Text = Cap
                            End If
                        Else
                            .cmbStrFmtX.SelectedIndex = 0
                            .cmbStrFmtY.SelectedIndex = 0
                            .cmbStrFmtZ.SelectedIndex = 0
                        End If
                    Else
                        'フラットモード
                        .chkIgnoreX.Checked = False
                        ' Modes other than show-dialog reset only the ignore flags, lighting,
                        ' ambient and Z bounds; every other control keeps whatever the dialog held
                        ' before.
                        .chkIgnoreY.Checked = False
                        .cmdLight.SelectedIndex = 0     '光源関数
                        .txtAmbient.Text = "0"
                        .chkLBoundZ.Checked = False
                        .txtLBoundZ.Text = "-1E33"
                        .chkUBoundZ.Checked = False
                        .txtUBoundZ.Text = "+1E33"
                    End If
                    ' The dialog is centered and shown modally; Cancel returns False before the
                    ' undo point or any change to the figure.
                    CenterAlign(frmFuncXYZ, DLG_VERTPOS.DVP_Center)
                    If frmFuncXYZ.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Function

                    ' Pending window messages run once the dialog closes. The undo point is then
                    ' recorded before any property of the figure changes.
                    System.Windows.Forms.Application.DoEvents()
                    Call SetUndo(Nothing)


                    '新規Mf生成（ダイアログ設定追加後生成）
                    If ConvertMode = ConvertModeConstants.CONVERT_NEW Then
                        ' New-figure mode builds the figure only after the dialog is accepted, so
                        ' cancelling creates nothing. The figure starts from the template's style
                        ' and fonts, then gets a transparent fill and a solid line.
                        MfActive = New MfMake    '新規グラフの作成
                        CopyStyle(MfActive, MfTemplate)     'デフォルトスタイルコピー
                        CopyFontStyle(MfActive, MfTemplate) 'フォントをコピー

                        With MfActive
                            .FigType = FigTypeConstants.FIG_GROUP
                            .FundType = "threed"
                            .FillStyle = FillStyleConstants.FSTransparent
                            .LineStyle = LineStyleConstants.Solid
                            ' The four points form an axis-aligned rectangle with MoveX, MoveY and
                            ' the X, Y argument as opposite corners. For example, MoveX=10,
                            ' MoveY=20, X=110, Y=80 gives corners (10,20), (110,20), (110,80),
                            ' (10,80).
                            .AddData(MoveX, MoveY)
                            .AddData(X, MoveY)
                            .AddData(X, Y)
                            .AddData(MoveX, Y)
                            .CalcPoints(False)
                            .Selected = True
                        End With
                        ' The new figure is registered and is the MfActive that the rest of this
                        ' method writes into.
                        AddMfItem(MfActive)
                    End If
                    '関数定義・パラメタ文字列
                    MfActive.MinStr = .txtMin.Text & "|" & .txtMin2.Text & "|" & .txtMinT.Text
                    ' These joins mirror the load step: three range fields each for min and max,
                    ' five point and line counts, then azimuth, elevation and zoom.
                    MfActive.MaxStr = .txtMax.Text & "|" & .txtMax2.Text & "|" & .txtMaxT.Text
                    MfActive.PointStr = .txtPoints.Text & "|" & .txtPoints2.Text & "|" & .txtNumLines.Text & "|" & .txtNumLines2.Text & "|" & .txtNumT.Text
                    MfActive.YFuncStr = .txtAzimuth.Text & "|" & .txtElevation.Text & "|" & .txtZoom.Text

                    'グラフの描画
                    MfActive.LimX1Str = .txtLimX1.Text
                    ' Limits are saved as the raw text typed, not as evaluated numbers.
                    MfActive.LimX2Str = .txtLimX2.Text
                    MfActive.LimY1Str = .txtLimY1.Text
                    MfActive.LimY2Str = .txtLimY2.Text
                    MfActive.LimZ1Str = .txtLimZ1.Text
                    MfActive.LimZ2Str = .txtLimZ2.Text
                    MfActive.AutoRange = (Not (.chkUserAxis.Checked))

                    ' Packs the axis check boxes into the same 1/2/4/8 bits the load step tests;
                    ' e.g. main axis and tick grid checked gives 9.
                    AxisFlag = CUnity(.chkMainAxis.Checked) _
                      + 2 * CUnity(.chkSubAxis.Checked) _
                      + 4 * CUnity(.chkSubAxisBorder.Checked) _
                      + 8 * CUnity(.chkTickGrid.Checked)

                    MfActive.LineColor = .colLineColor.Color
                    ' With line color on, a transparent color becomes the Invisible style. With it
                    ' off, the combo style is kept even if the color swatch is transparent.
                    If .chkLineColor.Checked Then
                        If .colLineColor.Transparent Then
                            MfActive.LineStyle = LineStyleConstants.Invisible
                        Else
                            MfActive.LineStyle = CType(.cmbLineStyle.SelectedIndex, LineStyleConstants)
                        End If
                    Else
                        MfActive.LineStyle = CType(.cmbLineStyle.SelectedIndex, LineStyleConstants)
                    End If
                    ' VB.Val reads only the leading number, so "1.5pt" stores 1.5 and non-numeric
                    ' text stores 0.
                    MfActive.LineWidth = VB.Val(.txtLineWidth.Text)
                    MfActive.FillColor = .colFillColor.Color

                    ' With fill color on, a transparent color gives FSTransparent, a figure that
                    ' was alpha blended stays alpha blended, and anything else is solid. With fill
                    ' color off, FSSolid is stored.
                    If .chkFillColor.Checked Then
                        If .colFillColor.Transparent Then
                            MfActive.FillStyle = FillStyleConstants.FSTransparent
                        ElseIf bNoTimeInside Then
                            MfActive.FillStyle = FillStyleConstants.FSAlphaBlend
                        Else
                            MfActive.FillStyle = FillStyleConstants.FSSolid
                        End If
                    Else
                        MfActive.FillStyle = FillStyleConstants.FSSolid
                    End If

                    ' ColorMapStr starts empty and every piece is prefixed with "|", so it can be
                    ' appended straight after the color map count without another separator. Seven
                    ' colors plus the Z flag, min and max add ten fields.
                    ColorMapStr = ""
                    For i = 0 To 6
                        ColorMapStr = ColorMapStr & "|" & .colMap(i).Color
                    Next

                    ColorMapStr = ColorMapStr & "|" & CUnity(.chkUseZ.Checked) & "|" & .txtColMapMin.Text & "|" & .txtColMapMax.Text
                    '----------
                    '座標パラメタ
                    '----------

                    '目盛ラベル

                    n = CUnity(.chkTickStrX.Checked) _
                      + 2 * CUnity(.chkTickStrY.Checked) _
                      + 4 * CUnity(.chkTickStrZ.Checked)

                    '等高線
                    ContourType = 256 * CUnity(.chkContourColor.Checked) _
                                + 512 * CUnity(.chkContourColor2.Checked)
                    ' ContourType reverses the load step's bit tests: 3D index k adds 2^(k-1) (1
                    ' or 2), floor index k adds 2^(k+1) (4, 8 or 16), and the color boxes add 256
                    ' and 512. Index 0 adds nothing.
                    If .cmbContour3D.SelectedIndex > 0 Then
                        ContourType = ContourType + CInt2(2 ^ (.cmbContour3D.SelectedIndex - 1))
                    End If
                    If .cmbContourFloor.SelectedIndex > 0 Then
                        ContourType = ContourType + CInt2(2 ^ (.cmbContourFloor.SelectedIndex + 1))
                    End If

                    ' Eight contour fields, in the order the load step reads them.
                    ContourStr = ContourType & "|" & .txtContourNum.Text & "|" & .colContourColor.Color & "|" & .colContourColor2.Color & "|" & .txtContourWidth.Text & "|" & .txtContourWidth2.Text & "|" & .cmbContourStyle.SelectedIndex & "|" & .cmbContourStyle2.SelectedIndex

                    '描画モード(線・点)
                    If .optDataType(0).Checked Then '関数式
                        ' Only function data (type 0) can use points, contours or grids; the XYZ
                        ' data types store the line code 1 plus the color bits.
                        Select Case .cmbPlotStyle.SelectedIndex
                            Case 1 '点
                                PStyle = 2 + 256 * CUnity(.chkLineColor.Checked) _
                                           + 512 * CUnity(.chkFillColor.Checked)
                            Case 2  '等高線点
                                PStyle = 4 + 256 * CUnity(.chkLineColor.Checked) _
                                           + 512 * CUnity(.chkFillColor.Checked)
                            Case 3 '等高線線分
                                PStyle = 17 + 256 * CUnity(.chkLineColor.Checked) _
                                            + 512 * CUnity(.chkFillColor.Checked)
                            Case 4 '等高線曲線
                                PStyle = 18 + 256 * CUnity(.chkLineColor.Checked) _
                                            + 512 * CUnity(.chkFillColor.Checked)
                            ' Grid styles store only their mode code, without the 0x100/0x200
                            ' color bits, so the color check boxes are dropped for them.
                            Case 5 '格子（４）
                                PStyle = &H20
                            Case 6 '格子（３）
                                PStyle = &H30
                            Case Else  '面
                                PStyle = 1 + 256 * CUnity(.chkLineColor.Checked) _
                                           + 512 * CUnity(.chkFillColor.Checked)

                        End Select
                    Else
                        PStyle = 1 + 256 * CUnity(.chkLineColor.Checked) _
                                   + 512 * CUnity(.chkFillColor.Checked)
                    End If

                    '---------
                    'ラベル
                    '---------
                    LabelStr = .txtStrHPosX.Text & "|" & .txtStrHPosY.Text & "|" & .txtStrHPosZ.Text & "|" & .txtStrVPosX.Text & "|" & .txtStrVPosY.Text & "|" & .txtStrVPosZ.Text
                    ' Packs six alignment indexes four bits apart, the inverse of the load step's
                    ' masks; each index must be in 0..15 to stay inside its own nibble.
                    i = .cmbStrHAlignX.SelectedIndex _
                      + 16 * .cmbStrHAlignY.SelectedIndex _
                      + 256 * .cmbStrHAlignZ.SelectedIndex _
                      + 4096 * .cmbStrVAlignX.SelectedIndex _
                      + 65536 * .cmbStrVAlignY.SelectedIndex _
                      + 1048576 * .cmbStrVAlignZ.SelectedIndex

                    AxisStr = .txtAxisWidth.Text & "|" & .txtSubAxisWidth.Text & "|" & .txtTickWidth.Text & "|" & .cmbSubAxisStyle.SelectedIndex & "|" & .cmbTickStyle.SelectedIndex

                    ' Three pointer groups of four fields each. The first field of a group is 1
                    ' for shown plus 2 for using the color, e.g. 3 when both boxes are checked.
                    Pt3dStr = (CUnity(.chk3DPointX.Checked) + 2 * CUnity(.chk3DPointColX.Checked)) & "|" & .cmb3DPointX.SelectedIndex & "|" & .txt3DPointX.Text & "|" & .col3DPointX.Color & "|" & (CUnity(.chk3DPointY.Checked) + 2 * CUnity(.chk3DPointColY.Checked)) & "|" & .cmb3DPointY.SelectedIndex & "|" & .txt3DPointY.Text & "|" & .col3DPointY.Color & "|" & (CUnity(.chk3DPointZ.Checked) + 2 * CUnity(.chk3DPointColZ.Checked)) & "|" & .cmb3DPointZ.SelectedIndex & "|" & .txt3DPointZ.Text & "|" & .col3DPointZ.Color
                    GridStr = CUnity(.chkSubAxisColor.Checked) & "|" & .colSubAxisLine.Color & "|" & CUnity(.chkGridColor.Checked) & "|" & .colGridLine.Color

                    ' Only the first two commas are turned into separators, so "a,b,c" becomes
                    ' "a|b|c": the three fields that the load step reads and rejoins with commas.
                    LoopS = .txtRayXYZ.Text
                    tmp = InStr(LoopS, ",")
                    If tmp > 0 Then Mid(LoopS, tmp, 1) = "|"
                    tmp = InStr(LoopS, ",")
                    If tmp > 0 Then Mid(LoopS, tmp, 1) = "|"

                    ' Field order here must match the GetParam sequence in the load step exactly,
                    ' because fields are found only by position; inserting or moving one field
                    ' shifts every field after it. The Z-bound fields come last, so a record that
                    ' ends before them still loads with the defaults.
                    MfActive.LoopStr = AxisFlag & "|" & .txtOrgX.Text & "|" & .txtOrgY.Text & "|" & .txtOrgZ.Text & "|" & .txtTickX.Text & "|" & .txtTickY.Text & "|" & .txtTickZ.Text & "|" & .txtTickLenX.Text & "|" & .txtTickLenY.Text & "|" & .txtTickLenZ.Text & "|" & .txtSmTickX.Text & "|" & .txtSmTickY.Text & "|" & .txtSmTickZ.Text & "|" & .txtSmTickLenX.Text & "|" & .txtSmTickLenY.Text & "|" & .txtSmTickLenZ.Text & "|" & .txtTickSpaceX.Text & "|" & .txtTickSpaceY.Text & "|" & .txtTickSpaceZ.Text & "|" & n & "|" & .colBackPlane.Color & "|" & CCheck2(.colBackPlane.Transparent) & "|" & .colAxisLine.Color & "|" & AxisStr & "|" & PStyle & "|" & LoopS & "|" & .cmbNumColorMap.Text & ColorMapStr & "|" & ContourStr & "|" & LabelStr & "|" & i & "|" & Pt3dStr & "|" & GridStr & "|" & CUnity(.chkIgnoreX.Checked) & "|" & CUnity(.chkIgnoreY.Checked) & "|" & .colReflection.Color & "|" & .txtRefPower.Text & "|" & .cmdLight.SelectedIndex & "|" & .txtAmbient.Text & "|" & CUnity(.chkLBoundZ.Checked) & "|" & .txtLBoundZ.Text & "|" & CUnity(.chkUBoundZ.Checked) & "|" & .txtUBoundZ.Text

                    '書式設定 
                    FuncStr = .cmbStrFmtX.Text & "|" & .cmbStrFmtY.Text & "|" & .cmbStrFmtZ.Text
                    ' "なし" (none) in a format box means no format. If all three are none,
                    ' CommentStr is stored empty, and the load step then selects the first entry
                    ' for every axis. Otherwise each "なし" becomes an empty field, so "0.00|なし|なし"
                    ' is saved as "0.00||".
                    If FuncStr = "なし|なし|なし" Then
                        MfActive.CommentStr = ""
                    Else
                        MfActive.CommentStr = Replace(FuncStr, "なし", "")
                    End If

                    '３Ｄデータの取り扱い
                    If .chkUseData.Checked = False Then
                        ' Without data, the function text is stored with its data type suffix, the
                        ' inverse of the suffix stripping on load.
                        If .optDataType(0).Checked Then
                            MfActive.XFuncStr = .txtXFunc.Text
                        ElseIf .optDataType(1).Checked Then
                            MfActive.XFuncStr = .txtXFunc.Text & "@XYZ"
                        Else
                            MfActive.XFuncStr = .txtXFunc.Text & "@PXYZ"

                        End If
                    Else
                        ' With data, the mode name encodes the type and the axis-data boxes. Type
                        ' 0 gives DATAPLOT, DATAPLOTX, DATAPLOTY or DATAPLOTXY; type 1 gives
                        ' DATAPLOTXYZ and type 2 gives DATAPLOTPXYZ.
                        If .optDataType(0).Checked Then
                            If .chkXAxisData.Checked Then
                                If .chkYAxisData.Checked Then
                                    MfActive.XFuncStr = "DATAPLOTXY"
                                Else
                                    MfActive.XFuncStr = "DATAPLOTX"
                                End If
                            Else
                                If .chkYAxisData.Checked Then
                                    MfActive.XFuncStr = "DATAPLOTY"
                                Else
                                    MfActive.XFuncStr = "DATAPLOT"
                                End If
                            End If
                        ElseIf .optDataType(1).Checked Then
                            MfActive.XFuncStr = "DATAPLOTXYZ"
                        Else
                            MfActive.XFuncStr = "DATAPLOTPXYZ"

                        End If

                        ' The data object is copied into the first child figure. If none exists, a
                        ' new child is inserted into the figure list ahead of this figure, added
                        ' to its children and linked back to it as parent. The copy is then marked
                        ' as a data source.
                        If .DataObj IsNot Nothing Then
                            If MfActive.ChildrenCount() = 0 Then
                                MfNew = New MfMake
                                AddMfItemBefore(MfNew, MfActive)
                                MfActive.Children.Add(MfNew, Nothing, Nothing, Nothing)
                                MfNew.MfParent = MfActive
                            Else
                                MfNew = MfActive.Children(1)
                            End If
                            .DataObj.CopyObject(MfNew, False, False)
                            MfNew.FigType = FigTypeConstants.FIG_DATASOURCE
                        End If
                    End If
                End With

        End Select

        ' Rebuilds the plot from the stored strings on every path that reaches here, including
        ' no-dialog mode, which uses the strings unchanged.
        Call UpdateThreeDPlot(MfActive)
        ThreeDPlot = True
        ' Marks the document as edited after a successful run.
        bEditFlag = True

    End Function
End Class
