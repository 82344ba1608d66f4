' Duplicates the current page's figure objects and fits functions to polylines drawn on the page.
' Duplicate selects everything on the page and copies each selected chain in two rounds through a
' scratch collection. It uses each object's IDKey as an old-to-new key table to rebuild
' prev/next/parent/children links. AddFunc first calls GetDataFromObject, which finds the axis
' object sharing the polyline's box and maps the polyline's page coordinates back to data values.
' AddFunc then runs either the linear-regression dialog or the nonlinear least-squares dialog and
' adds a function object with a data-source child. bNoConfRyuui and AddFunc's static flags
' remember notices dismissed with their check box set, so those notices are not shown again.
Imports System.Text

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	'イメージ編集のON/OFF
	
	Private bNoConfRyuui As Boolean

    ''' <summary>
    ''' Adds copies of the page's objects to the same page collection, leaving only the root copies
    ''' selected and the originals deselected. It works in two rounds. First the originals are
    ''' copied into cMf2 and their links are rebuilt there. Then cMf2's items are copied again into
    ''' the main collection and the links are rebuilt a second time, once every target can be found
    ''' by key.
    ''' </summary>
    Private Sub Duplicate()
        ' With Resume Next, a statement that raises an error, such as an Item lookup with a key
        ' not in the collection, is skipped and the rest of the procedure still runs.
        On Error Resume Next

        Dim mf, mf2, mf3 As MfMake
        Dim cMf2 As New MfPageObj

        'すべて選択する
        FullSelection()

        'キーをクリアする
        For Each mf In MfCollection(MfPage)
            ' IDKey is reused as a translation table. It is cleared here so that only originals
            ' copied below carry a key, and the Len(key) > 0 test later skips all the others.
            mf.IDKey = vbNullString
        Next

        'コピーする
        For Each mf In MfCollection(MfPage)
            ' Only chain heads start a copy, and the inner loop follows MfNext. Each chain member
            ' is therefore copied once, in chain order; non-head members reached by For Each are
            ' skipped.
            If mf.SelectedRelatives Then
                If mf.IsHead Then
                    Do While Not mf Is Nothing
                        mf2 = New MfMake
                        mf.CopyObject(mf2, False, False)
                        mf2.Selected = mf.Selected
                        ' The active flag is carried on the scratch copy so the second round can
                        ' call SetMfActive on the matching registered object.
                        mf2.Activate = (mf Is MfActive)
                        mf2.PosLocked = False
                        cMf2.Add(mf2, mf2.Key, Nothing, Nothing)
                        ' Records the original-to-copy mapping: if the copy's key is "k7", every
                        ' link that pointed at this original is later resolved to cMf2.Item("k7").
                        mf.IDKey = mf2.Key

                        mf = mf.MfNext
                    Loop
                End If
            End If
        Next mf

        'キャプションを修正する
        For Each mf In cMf2
            ' Table objects in the copy set are renamed through ModifyObjname. Any copy whose
            ' LinkSource equals the old name in upper case is repointed to the new name, so links
            ' stay inside the copied set.
            If mf.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                If mf.FundType = "table" Then
                    Dim ObjName As String = mf.ObjectName
                    If Len(ObjName) > 0 Then
                        mf.ObjectName = ModifyObjname(ObjName, Nothing)

                        For Each Mf3 In cMf2
                            If Mf3.LinkSource() = UCase(ObjName) Then
                                Mf3.LinkReplace(mf.ObjectName)
                            End If
                        Next
                    End If
                End If
            End If
        Next mf

        '依存関係の情報をコピーする
        Dim key As String
        ' Links are rebuilt from the originals: each original's neighbours are translated through
        ' their IDKey to the matching copies in cMf2.
        For Each mf In MfCollection(MfPage)
            With mf
                key = .IDKey
                If Len(key) > 0 Then

                    'prev/next/parent/children
                    If .HasPrev Then cMf2.Item(key).MfPrev = cMf2.Item(.MfPrev.IDKey)
                    If .HasNext Then cMf2.Item(key).MfNext = cMf2.Item(.MfNext.IDKey)
                    If .HasParent Then cMf2.Item(key).MfParent = cMf2.Item(.MfParent.IDKey)
                    'children->parentとparent->childrenの双方向から登録しているので注意
                    For Each mf2 In .Children
                        ' Children lists are filled here in addition to MfParent above, so both
                        ' sides of each parent-child link are written explicitly.
                        cMf2.Item(key).Children.Add((cMf2.Item(mf2.IDKey)), Nothing, Nothing, Nothing)
                    Next
                End If
            End With
            ' Originals are deselected so that after the copy only the new objects can remain
            ' selected.
            mf.Selected = False
        Next mf
        For Each mf In cMf2
            ' The copies' keys are cleared so IDKey can now hold the copy-to-main-collection
            ' mapping filled in below.
            mf.IDKey = vbNullString
        Next mf

        'メインのコレクションに登録
        For Each mf In cMf2
            If mf.IsHead Then
                Do While Not mf Is Nothing
                    'コピーしたオブジェクトを複製する
                    mf3 = New MfMake
                    mf.CopyObject(mf3, False, False)

                    'selectedの設定
                    If mf.NoParent Then
                        mf3.Selected = mf.Selected
                    Else
                        mf3.Selected = False
                    End If

                    'activeの設定
                    If mf.Activate Then Call SetMfActive(mf3, False)

                    'AddMfItem で登録
                    AddMfItem(mf3)

                    'keyの書き換え
                    mf.IDKey = mf3.Key

                    mf = mf.MfNext
                Loop
            End If
        Next mf

        'すべてのアイテムが登録されてから
        '翻訳表を見て、依存関係をメインのコレクションにコピーする
        With MfCollection(MfPage)
            ' Second translation: mf.IDKey now names the registered counterpart in the main
            ' collection, so each scratch link is resolved to it there.
            For Each mf In cMf2
                key = mf.IDKey
                If Len(key) > 0 Then

                    'prev/next/parent/children
                    If mf.HasPrev Then .Item(key).MfPrev = .Item(mf.MfPrev.IDKey)
                    If mf.HasNext Then .Item(key).MfNext = .Item(mf.MfNext.IDKey)
                    If mf.HasParent Then .Item(key).MfParent = .Item(mf.MfParent.IDKey)

                    For Each mf3 In mf.Children
                        .Item(key).Children.Add((.Item(mf3.IDKey)), Nothing, Nothing, Nothing)
                    Next
                End If
            Next mf
        End With
    End Sub

    ''' <summary>
    ''' Fits a function to the polyline group g and adds the result to the page. nMode 0 opens the
    ''' linear-regression dialog and nMode 1 the nonlinear least-squares dialog. Any other value
    ''' adds nothing but still redraws and sets bEditFlag. Both branches build a FIG_FUNC1 object on
    ''' g's box, with the axis limits and log flags from GetDataFromObject. They attach oLin, the
    ''' recovered data points, as its child.
    ''' </summary>
    Private Sub AddFunc(ByVal g As MfMake, ByVal nMode As Integer)
        ' Static, so these flags survive between calls: once a log-axis notice below is closed
        ' with its check box set, it is not shown again for that axis combination.
        Static bNoConfLogXY As Boolean
        Static bNoConfLogY As Boolean
        Static bNoConfLogX As Boolean
        Dim vxmin0 As Double, vxmax0 As Double, vymin0 As Double, vymax0 As Double
        Dim bLogX As Boolean, bLogY As Boolean
        Dim pxmin As Double, pymin As Double, pxmax As Double, pymax As Double
        Dim nDataCount As Integer
        Dim aDataX As Double(), aDataY As Double()
        Dim oFuncChild As MfMake

        ' After this call pxmin, pxmax, pymin and pymax hold g's MinX, MaxX, MinY and MaxY, and
        ' these are passed on unchanged to SetDiagonal. nDataCount is 0 after any early exit in
        ' GetDataFromObject.
        Call GetDataFromObject(g, vxmin0, vxmax0, bLogX, vymin0, vymax0, bLogY, pxmin, pxmax, pymin, pymax, nDataCount, aDataX, aDataY)

        ' Fewer than two points cannot be fitted; a cancelled axis dialog or an invalid axis range
        ' also ends here.
        If nDataCount < 2 Then
            Call GMsgBox("折れ線データを認識できません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        '線データのコピーを作る
        '数値計算には、normalize()によりインチ単位の座標、APIにより絶対座標が必要なので、Linの複製を作成する
        Dim oLin As New MfMake
        Dim i As Integer
        ' oLin holds the recovered data values, not page coordinates, and is typed as a data
        ' source. It is only added to the page after the dialog is confirmed.
        For i = 0 To nDataCount - 1
            oLin.AddData(aDataX(i), aDataY(i))
        Next
        oLin.FigType = MetafileComposer.FigTypeConstants.FIG_DATASOURCE

        Application.DoEvents()
        Select Case nMode
            Case 0 '一次関数


                '一次関数設定用オブジェクトをロードする
                CenterAlign(frmLinReg, DLG_VERTPOS.DVP_Center)
                With frmLinReg
                    'データをセットする
                    .SetData(nDataCount, aDataX, aDataY)

                    '座標軸データを転送する
                    .txtMinX.Text = CStr(CSng(vxmin0))
                    .txtMaxX.Text = CStr(CSng(vxmax0))
                    .txtMinY.Text = CStr(CSng(vymin0))
                    .txtMaxY.Text = CStr(CSng(vymax0))

                    '対数設定を転送する
                    .chkLogX.Checked = bLogX
                    .chkLogY.Checked = bLogY

                    ' Equation option 0 is the default. The log checks below replace it with 6 for
                    ' log-log, 12 for log-Y only and 10 for log-X only, matching the form
                    ' described in each notice.
                    .optEquation(0).Checked = True

                    If bLogY Then
                        If bLogX Then
                            If Not bNoConfLogXY Then
                                ' SetFeedback before GMsgBox and Checked after it read the
                                ' notice's check box, whose value becomes the static flag that
                                ' suppresses this notice later.
                                frmMsgBox.SetFeedback()
                                Call GMsgBox("X軸とY軸が対数目盛りのとき、y = b*x^a で近似すると<BR>log10(y) = a*log10(x) + log10(b) となるので、<BR>傾きは a、y切片はlog10(b) で得られます。", MsgBoxStyle.Information, "", Nothing, 0)
                                bNoConfLogXY = frmMsgBox.Checked
                            End If
                            .optEquation(6).Checked = True
                        Else
                            If Not bNoConfLogY Then
                                frmMsgBox.SetFeedback()
                                Call GMsgBox("Y軸が対数目盛りのとき、y = b*10^(a*x) で近似すると<BR>log10(y) = a*x + log10(b) となるので、<BR>傾きは a、y切片はlog10(b) で得られます。", MsgBoxStyle.Information, "", Nothing, 0)
                                bNoConfLogY = frmMsgBox.Checked
                            End If
                            .optEquation(12).Checked = True
                        End If
                    Else
                        If bLogX Then
                            If Not bNoConfLogX Then
                                frmMsgBox.SetFeedback()
                                Call GMsgBox("X軸が対数目盛りのとき、y = a*log10(x) + b で近似すると<BR>傾きは a、y切片は b になります。", MsgBoxStyle.Information, "", Nothing, 0)
                                bNoConfLogX = frmMsgBox.Checked
                            End If
                            .optEquation(10).Checked = True
                        End If
                    End If

                    .ShowDialog(Me)
                    Application.DoEvents()

                    'データをクリアする
                    .ClearData()

                    ' ClearData has already run, so the dialog's data is cleared whether the user
                    ' confirms or cancels.
                    If .DialogResult = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If

                    'まず関数オブジェクトを作成する
                    Dim oBase As New MfMake
                    CopyStyle(oBase, MfTemplate)
                    ' Style is taken from the template first, then from the active object if
                    ' chkAOStyle is set. The line colour is then put back to the template's, so
                    ' only chkAOColor decides the colour.
                    If .chkAOStyle.Checked Then  'クリックされた図形オブジェクトのスタイルを使用
                        If Not MfActive Is Nothing Then CopyStyle(oBase, MfActive)
                        oBase.LineColor = MfTemplate.LineColor
                    End If
                    If .chkAOColor.Checked Then  'クリックされた図形オブジェクトの線色を使用
                        oBase.LineColor = MfTemplate.LineColor
                        ' When the active object's own line is invisible, the loop descends
                        ' through first children until it reaches a line marker. It takes the
                        ' marker's fill colour if the marker's line is invisible, otherwise its
                        ' line colour. If no line marker is found, the template colour stays.
                        If Not MfActive Is Nothing Then
                            If MfActive.LineStyle = MetafileComposer.LineStyleConstants.Invisible Then
                                oFuncChild = MfActive
                                Do While oFuncChild.ChildrenCount > 0
                                    oFuncChild = oFuncChild.Children(1)
                                    If oFuncChild.IsLineMarker Then
                                        If oFuncChild.LineStyle = MetafileComposer.LineStyleConstants.Invisible Then
                                            oBase.LineColor = oFuncChild.FillColor
                                        Else
                                            oBase.LineColor = oFuncChild.LineColor
                                        End If
                                        Exit Do
                                    End If
                                Loop
                            Else
                                oBase.LineColor = MfActive.LineColor
                            End If
                        End If
                    End If

                    ' A function with an invisible line would not show, so it is forced to solid.
                    If oBase.LineStyle = MetafileComposer.LineStyleConstants.Invisible Then
                        oBase.LineStyle = MetafileComposer.LineStyleConstants.Solid
                    End If

                    oBase.FigType = MetafileComposer.FigTypeConstants.FIG_FUNC1
                    ' The function uses g's own box, so the curve covers the same area as the axis
                    ' matched to g.
                    oBase.SetDiagonal(pxmin, pymin, pxmax, pymax, False)
                    With frmFunc2
                        ' The function text fields are read from frmFunc2, not from frmLinReg.
                        oBase.MinStr = (.txtMin.Text)
                        oBase.MaxStr = (.txtMax.Text)
                        oBase.PointStr = (.txtPoints.Text)
                        oBase.XFuncStr = (.txtXFunc.Text)
                        oBase.LoopStr = (.txtLoop.Text)
                        oBase.CommentStr = (.txtComment.Text)
                    End With
                    With oBase
                        ' Limits are stored as single-precision text, so 1/3 becomes "0.3333333".
                        .LimX1Str = CStr(CSng(vxmin0))
                        .LimX2Str = CStr(CSng(vxmax0))
                        .LimY1Str = CStr(CSng(vymin0))
                        .LimY2Str = CStr(CSng(vymax0))

                        .LogX = bLogX
                        .LogY = bLogY
                        '関数のYレンジを求める
                        .FuncRange()
                        .CalcPoints(False)
                    End With

                    Dim oNothing As MfMake = Nothing
                    SetUndo(oNothing)

                    ' oLin is registered before oBase, and the link is written both ways (MfParent
                    ' and Children) by hand.
                    AddMfItem(oLin)
                    oLin.MfParent = oBase
                    oBase.Children.Add(oLin, Nothing, Nothing, Nothing)

                    AddMfItem(oBase)
                    Call ClearSelection()
                    ' ClearSelection followed by SetMfActive leaves the new function as the only
                    ' active object.
                    Call SetMfActive(oBase, True)
                End With
            Case 1 '非線形最小二乗法
                'X軸の最小値・最大値を求める
                Dim vx1 As Double, vx2 As Double
                ' Data X extent: X = {3, 1, 5} gives vx1 = 1 and vx2 = 5. It becomes the curve's
                ' plot range (MinStr/MaxStr), not the axis range.
                vx1 = aDataX(0)
                vx2 = aDataX(0)
                For i = 1 To nDataCount - 1
                    If aDataX(i) < vx1 Then vx1 = aDataX(i)
                    If aDataX(i) > vx2 Then vx2 = aDataX(i)
                Next

                CenterAlign(frmLeastSq, DLG_VERTPOS.DVP_Center)
                With frmLeastSq
                    'データをセットする
                    .SetData(nDataCount, aDataX(0), aDataY(0))
                    ' Tag, result boxes and progress bar are reset so values from an earlier fit
                    ' do not show when the dialog opens again.
                    .cmdFit.Tag = ""


                    For i = 0 To 9
                        .txtParamResult(i).Text = ""
                    Next i

                    .ProgressBar1.Value = 0

                    '座標軸データを転送する
                    .txtMinX.Text = CStr(CSng(vxmin0))
                    .txtMaxX.Text = CStr(CSng(vxmax0))
                    .txtMinY.Text = CStr(CSng(vymin0))
                    .txtMaxY.Text = CStr(CSng(vymax0))

                    '対数設定を転送する
                    .chkLogX.Checked = bLogX
                    .chkLogY.Checked = bLogY

                    'X軸最大・最小値を転送する
                    .TestXValue = vx1
                    .TestXValue2 = vx2

                    .ShowDialog(Me)
                    'データをクリアする
                    .ClearData()
                    Application.DoEvents()
                    If .DialogResult = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If

                    'まず関数オブジェクトを作成する
                    Dim oBase As New MfMake
                    CopyStyle(oBase, MfTemplate)
                    If .chkAOStyle.Checked Then  'クリックされた図形オブジェクトのスタイルを使用
                        If Not MfActive Is Nothing Then CopyStyle(oBase, MfActive)
                        oBase.LineColor = MfTemplate.LineColor
                    End If
                    If .chkAOColor.Checked Then  'クリックされた図形オブジェクトの線色を使用
                        oBase.LineColor = MfTemplate.LineColor
                        If Not MfActive Is Nothing Then
                            If MfActive.LineStyle = MetafileComposer.LineStyleConstants.Invisible Then
                                oFuncChild = MfActive
                                Do While oFuncChild.ChildrenCount > 0
                                    oFuncChild = oFuncChild.Children(1)
                                    If oFuncChild.IsLineMarker Then
                                        If oFuncChild.LineStyle = MetafileComposer.LineStyleConstants.Invisible Then
                                            oBase.LineColor = oFuncChild.FillColor
                                        Else
                                            oBase.LineColor = oFuncChild.LineColor
                                        End If
                                        Exit Do
                                    End If
                                Loop
                            Else
                                oBase.LineColor = MfActive.LineColor
                            End If
                        End If
                    End If

                    If oBase.LineStyle = MetafileComposer.LineStyleConstants.Invisible Then
                        oBase.LineStyle = MetafileComposer.LineStyleConstants.Solid
                    End If

                    oBase.FigType = MetafileComposer.FigTypeConstants.FIG_FUNC1
                    oBase.SetDiagonal(pxmin, pymin, pxmax, pymax, False)
                    With oBase
                        ' Unlike mode 0, the plot range is the data X extent, drawn with a fixed
                        ' 200 points.
                        .MinStr = CStr(CSng(vx1))
                        .MaxStr = CStr(CSng(vx2))
                        .PointStr = "200"
                        .XFuncStr = (frmLeastSq.txtFunction.Text)

                        Dim nParamCount As Integer = CInt2(frmLeastSq.txtNumParam.Value)
                        ' YFuncStr packs the fit as pipe-separated fields: marker, objective text,
                        ' parameter count, then each initial value. With two parameters
                        ' initialised to 1 and 0.5 it becomes "NLS2|<objective>|2|1|0.5".
                        ' txtParamInit is indexed from 0, while FitValue is indexed from 1.
                        Dim sXFunc As String = "NLS2|" & Trim(frmLeastSq.txtResult.Text) & "|" & Trim(frmLeastSq.txtNumParam.Text)
                        For i = 0 To nParamCount - 1
                            sXFunc = sXFunc & "|" & frmLeastSq.txtParamInit(i).Text
                        Next i
                        .YFuncStr = (sXFunc)
                        ' LoopStr lists the fitted values after whatever p_YMinYMax returns,
                        ' joined by ": ". If it returns an empty string and FitValue(1) = 2,
                        ' FitValue(2) = 0.5, the result is "{P1=2: P2=0.5}".
                        Dim ss3 As String = frmLeastSq.p_YMinYMax()
                        For i = 1 To nParamCount
                            If Len(ss3) > 0 Then ss3 = ss3 & ": "
                            ss3 = ss3 & "P" & CStr(i) & "=" & CStr(CSng(frmLeastSq.FitValue(i)))
                        Next
                        .LoopStr = ("{" & ss3 & "}")

                        '結果を整理する
                        Dim sst As New StringBuilder
                        sst.AppendLine("【非線形最小二乗(Downhill Simplex法)】")
                        For i = 1 To nParamCount
                            Dim ss31 As String
                            ss31 = "P" & CStr(i)
                            ' Appending "、" to both sides makes the test match whole names: with
                            ' ParamNotUsed = "P10", "P1、" is not found in "P10、", so P1 is not
                            ' reported as unused.
                            If InStr(frmLeastSq.ParamNotUsed & "、", ss31 & "、") > 0 Then
                                sst.AppendLine(ss31 & " = not used")
                            Else
                                sst.AppendLine(ss31 & " = " & CStr(CSng(frmLeastSq.FitValue(i))))
                            End If
                        Next
                        sst.AppendLine("評価関数 = " & frmLeastSq.txtResult.Text)
                        ' FitValue(0) holds the objective value; the fitted parameters start at
                        ' index 1.
                        sst.AppendLine("評価関数の値 = " & CStr(CSng(frmLeastSq.FitValue(0))))
                        ' r2, the regression P value and R2(CoD) are computed from the recovered
                        ' data, the fitted parameter list ss3 and the function text.
                        sst.AppendLine("r2 = " & CStr(CSng(RSquare(aDataX, aDataY, nDataCount, ss3, .XFuncStr))))
                        sst.AppendLine("回帰の有意性P = " & CStr(CSng(PRegression(aDataX, aDataY, nDataCount, ss3, .XFuncStr))))
                        sst.AppendLine(frmFunc2.RSquareHelp()) '<- ここがちょっと冗長であるが、将来的に、RSquareHelpを呼べなくなるかもしれないので仕方なし。
                        sst.AppendLine("R2(CoD) = " & CStr(CSng(CoefDet(aDataX, aDataY, nDataCount, ss3, .XFuncStr))))
                        sst.AppendLine(frmFunc2.CoefDetHelp())
                        .CommentStr = sst.ToString()

                    End With
                    With oBase
                        .LimX1Str = CStr(CSng(vxmin0))
                        .LimX2Str = CStr(CSng(vxmax0))
                        .LimY1Str = CStr(CSng(vymin0))
                        .LimY2Str = CStr(CSng(vymax0))

                        .LogX = bLogX
                        .LogY = bLogY
                        '関数のYレンジを求める
                        .FuncRange()
                        .CalcPoints(False)
                    End With

                    Dim oNothing As MfMake = Nothing
                    SetUndo(oNothing)

                    AddMfItem(oLin)
                    oLin.MfParent = oBase
                    oBase.Children.Add(oLin, Nothing, Nothing, Nothing)

                    AddMfItem(oBase)
                    Call ClearSelection()
                    Call SetMfActive(oBase, True)
                End With
        End Select
        ' Reached after either mode finishes; a cancelled dialog or too few points exit earlier
        ' and skip the redraw and the edit flag.
        Redraw(False)
        bEditFlag = True
    End Sub

    ''' <summary>
    ''' Recovers data-space points from the first FIG_LINE child of g. Limits and log flags come
    ''' from the first FIG_GROUP "axis" object on the page whose box matches g's. If none matches
    ''' and nFlag is 0, frmSetAxis asks for them. nFlag 0 or 1 shows a notice that values are
    ''' back-calculated, until bNoConfRyuui suppresses it; other nFlag values get neither dialog.
    ''' Results return through the ByRef arguments.
    ''' </summary>
    Private Sub GetDataFromObject(ByVal g As MfMake, ByRef vxmin0 As Double, ByRef vxmax0 As Double, ByRef bLogX As Boolean, ByRef vymin0 As Double, ByRef vymax0 As Double, ByRef bLogY As Boolean, ByRef pxmin As Double, ByRef pxmax As Double, ByRef pymin As Double, ByRef pymax As Double, ByRef c_DataCount As Integer, ByRef c_DataX As Double(), ByRef c_DataY As Double(), Optional ByVal nFlag As Long = 0)
        ' Any runtime error jumps to EndSub, which only resets the wait cursor; the outputs keep
        ' whatever was set before the error.
        On Error GoTo EndSub

        c_DataCount = 0

        '選択されているオブジェクトから念のため図形オブジェクトを取り出して座標範囲を求める
        With g
            pxmin = .MinX
            pxmax = .MaxX
            pymin = .MinY
            pymax = .MaxY
        End With
        ' A box with zero width or height would make the scale factors below divide by zero.
        If pxmin = pxmax Or pymin = pymax Then Exit Sub

        '関連座標軸をさがす
        Dim cGr As MfMake  '見つかった座標軸オブジェクト
        Dim i As Integer
        For Each cGr In MfCollection(MfPage)
            If cGr.FigType = MetafileComposer.FigTypeConstants.FIG_GROUP Then
                If cGr.FundType = "axis" Then
                    ' The axis is identified by sharing g's box, compared in single precision, and
                    ' the first match wins.
                    If cGr.PosSizeMatch(CSng(pxmin), CSng(pymin), CSng(pxmax), CSng(pymax), False) Then
                        vxmin0 = Eval(cGr.LimX1Str).Real
                        vxmax0 = Eval(cGr.LimX2Str).Real
                        vymin0 = Eval(cGr.LimY1Str).Real
                        vymax0 = Eval(cGr.LimY2Str).Real
                        bLogX = cGr.LogX
                        bLogY = cGr.LogY
                        Exit For
                    End If
                End If
            End If
        Next cGr
        ' Equal X limits mean no axis matched. This relies on the caller passing equal starting
        ' values, as AddFunc's fresh zero locals are.
        If vxmin0 = vxmax0 Then
            If nFlag = 0 Then
                '見つからない場合は、座標軸設定のためのダイアログを表示する
                Dim ff As frmSetAxis
                ff = frmSetAxis

                CenterAlign(frmSetAxis, DLG_VERTPOS.DVP_Center)
                If ff.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                Application.DoEvents()
                vxmin0 = Eval(ff.txtLimX1.Text).Real
                vxmax0 = Eval(ff.txtLimX2.Text).Real
                vymin0 = Eval(ff.txtLimY1.Text).Real
                vymax0 = Eval(ff.txtLimY2.Text).Real
                bLogX = ff.chkLogX.Checked
                bLogY = ff.chkLogY.Checked
                ff = Nothing
            End If
        Else
            If nFlag = 0 Or nFlag = 1 Then
                ' bNoConfRyuui takes the notice's check box value, so once it is checked the
                ' notice is skipped on later calls.
                If Not bNoConfRyuui Then
                    frmMsgBox.SetFeedback()
                    Call GMsgBox("折れ線の背面にある座標軸オブジェクトにもとづいて、データ点を逆算します。<BR>データ点の値は折れ線を作成したときの元データではないことに留意してください。<BR 2>なお、元データから直接的に近似を行うには、元データをクリップボードにコピーした状態で関数オブジェクトを配置し、[関数の設定]ダイアログの[ウィザード]ボタンを使って近似を実行してください。", MsgBoxStyle.Information, "", Nothing, 0)
                    bNoConfRyuui = frmMsgBox.Checked
                End If
            End If
        End If

        ' Also catches equal limits typed into frmSetAxis.
        If vxmin0 = vxmax0 Or vymin0 = vymax0 Then
            Call GMsgBox("出力座標軸が正しく設定されていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If

        Dim vxminx As Double, vxmaxx As Double, vyminy As Double, vymaxy As Double
        ' On a log axis the interpolation runs on log10 of the limits and the result is raised
        ' back with 10^; limits 1 and 1000 become 0 and 3.
        If bLogX Then
            If vxmin0 <= 0 Or vxmax0 <= 0 Then
                Call GMsgBox("X軸が対数目盛りのとき、X軸の最小値と最大値に0以下の値は設定できません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            vxminx = Math.Log10(vxmin0)
            vxmaxx = Math.Log10(vxmax0)
        Else
            vxminx = vxmin0
            vxmaxx = vxmax0
        End If
        If bLogY Then
            If vymin0 <= 0 Or vymax0 <= 0 Then
                Call GMsgBox("Y軸が対数目盛りのとき、Y軸の最小値と最大値に0以下の値は設定できません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "", Nothing, 0)
                Exit Sub
            End If
            vyminy = Math.Log10(vymin0)
            vymaxy = Math.Log10(vymax0)
        Else
            vyminy = vymin0
            vymaxy = vymax0
        End If

        ' dx02 is data units per page unit: X limits 0..100 over page X 2..4 give dx02 = 50, so
        ' page X 3 maps to 50. dy02 is negative because pymin maps to the Y maximum: Y limits
        ' 0..10 over page Y 1..3 give dy02 = -5, so page Y 1 maps to 10 and page Y 3 to 0.
        Dim dx02 As Double = (vxmaxx - vxminx) / (pxmax - pxmin)
        Dim dy02 As Double = (vyminy - vymaxy) / (pymax - pymin)
        Dim pdx02 As Double = (pxmax - pxmin) / (vxmaxx - vxminx)
        Dim pdy02 As Double = (pymax - pymin) / (vyminy - vymaxy)

            ' The wait cursor is set only after every dialog above, and EndSub resets it.
            Me.UseWaitCursor = True

            ' Only the first FIG_LINE child is read; cLine(i) supplies the page X value and
            ' DataY(i) the page Y value of point i.
            For Each cLine As MfMake In g.Children
                If cLine.FigType = MetafileComposer.FigTypeConstants.FIG_LINE Then
                    c_DataCount = cLine.DataCount
                    ReDim c_DataX(c_DataCount - 1), c_DataY(c_DataCount - 1)
                    For i = 0 To c_DataCount - 1
                        ' Log example: X limits 1..1000 over page X 0..3 give vxminx = 0 and dx02
                        ' = 1, so page X 2 becomes 10^2 = 100.
                        If bLogX Then
                            c_DataX(i) = 10 ^ (vxminx + dx02 * (cLine(i) - pxmin))
                        Else
                            c_DataX(i) = vxminx + dx02 * (cLine(i) - pxmin)
                        End If
                        If bLogY Then
                            c_DataY(i) = 10 ^ (vymaxy + dy02 * (cLine.DataY(i) - pymin))
                        Else
                            c_DataY(i) = vymaxy + dy02 * (cLine.DataY(i) - pymin)
                        End If
                    Next
                    Exit For
                End If
            Next

' Reached after a normal finish or an error; every earlier Exit Sub happens before the wait cursor
' is set.
EndSub:
        Me.UseWaitCursor = False
    End Sub

End Class
