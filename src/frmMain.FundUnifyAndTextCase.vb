' Menu commands and helpers that act on the selected top-level objects of the current page.
' Captioned fundamental figures can be merged into one figure, with their captions joined by <BR>
' in reading order, or turned into string-only figures. Their captions can also be case-, width-
' or kana-converted, or their font size scaled. PasteToString2 validates the clipboard object and
' asks for its name; PasteToString3 then attaches a copy of it as a named child of MfActive.
' Vertex-figure release replaces the active object with copies of its line marker placed on every
' vertex, and SelectAlternate cycles the active object through candidates under the mouse. The
' editing commands call SetUndo before changing objects, then set bEditFlag and call Redraw.
Imports FileIO = Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    '全画面表示で、DPI設定を無視するか？
    Dim bNoScaleDPI As Boolean

    'マウスの位置


#Region "図形の操作"
    '基本図形を結合
    Private Sub DoFundUnify()
        '選択されたオブジェクトの最上位の基本図形を複数選択
        Dim objFunds As New MfPageObj

        ' Candidates must be selected, top-level fundamental figures other than "pagearea", with a
        ' non-empty caption and no picture name; anything else in the selection is left untouched.
        For Each mf As MfMake In MfCollection(MfPage)
            With mf
                If .NoParent And .Selected Then
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If .FundType <> "pagearea" Then 'pageareaは除く
                            If Len(.Caption) > 0 Then
                                If Len(.PictureName) = 0 Then
                                    objFunds.Add(mf)
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next mf
        Dim buf As String
        buf = "選択された複数の基本図形の文字列を結合して1つの基本図形にまとめます。"
        ' With fewer than two candidates the same explanation is shown as information only and
        ' nothing changes; otherwise the user must confirm with OK.
        If objFunds.Count <= 1 Then
            GMsgBox("このコマンドは" & buf, MsgBoxStyle.Information)
            Exit Sub
        End If

        If GMsgBox(buf, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub

        ' The ±1E+33 sentinels make the first candidate set every bound, so the four values end as
        ' the union box of all candidates.
        Dim left As Single = 1.0E+33!
        Dim top As Single = 1.0E+33!
        Dim right As Single = -1.0E+33!
        Dim bottom As Single = -1.0E+33!

        '最も上にある基本図形
        Dim objTop As MfMake = Nothing

        For Each mf As MfMake In objFunds
            If mf.MinX < left Then
                left = mf.MinX
            End If
            ' objTop ends as the candidate with the smallest MinY (the earlier one on a tie) and
            ' becomes the style template for the merged figure; Operated is cleared so the
            ' ordering loop below can mark figures as used.
            If mf.MinY < top Then
                objTop = mf
                top = mf.MinY
            End If
            If mf.MaxX > right Then
                right = mf.MaxX
            End If
            If mf.MaxY > bottom Then
                bottom = mf.MaxY
            End If
            mf.Operated = False
        Next mf

        Dim objMake As New MfMake

        Dim mf1 As MfMake = Nothing

        ' The merged figure copies objTop and then takes the union box with an empty caption; for
        ' example boxes (0,0)-(10,5) and (20,8)-(30,12) give the diagonal (0,0)-(30,12).
        objTop.CopyObject(objMake)
        With objMake
            .SetDiagonal(left, top, right, bottom)
            .CalcPoints()
            .Caption = ""
        End With

        ' Selection sort in reading order: each pass takes the unused figure with the smallest
        ' MinY, breaking ties by smaller MinX, marks it Operated and appends its caption. For
        ' A(MinY 5, MinX 10), B(5, 2) and C(1, 0) the caption becomes "C<BR>B<BR>A".
        Do
            top = 1.0E+33!
            left = 1.0E+33!
            mf1 = Nothing
            For Each mf As MfMake In objFunds
                If mf.Operated = False Then
                    If mf.MinY < top Then
                        top = mf.MinY
                        left = mf.MinX
                        mf1 = mf
                    ElseIf mf.MinY = top Then
                        If mf.MinX < left Then
                            top = mf.MinY
                            left = mf.MinX
                            mf1 = mf
                        End If
                    End If
                End If
            Next mf
            ' Every pass marks one figure, so the loop ends after Count passes, once no unused
            ' figure is left.
            If mf1 Is Nothing Then Exit Do
            mf1.Operated = True
            If Len(objMake.Caption) = 0 Then
                objMake.Caption = mf1.Caption
            Else
                objMake.Caption += "<BR>" & mf1.Caption
            End If
        Loop

        ' SetUndo must run before the source figures are removed so that an undo restores them;
        ' the merged figure is then added and made active.
        SetUndo()
        For Each mf As MfMake In objFunds
            RemoveMfItem(mf)
        Next
        AddMfItem(objMake)

        SetMfActive(objMake)
        bEditFlag = True
        Redraw()
    End Sub

    ''' <summary>
    ''' Captioned, selected, top-level fundamentals that are not already "string" are split by
    ''' whether they already have no outline and a transparent fill (objFunds) or not (objFunds2).
    ''' </summary>
    Private Sub DoMenuStringAlone()
        Dim objFunds As MfPageObj = New MfPageObj
        Dim objFunds2 As MfPageObj = New MfPageObj
        Dim mf As MfMake
        For Each mf In MfCollection(MfPage)
            With mf
                If .NoParent And .Selected Then
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If Len(.Caption) > 0 Then
                            If .FundType <> "string" Then 'stringは除く
                                ' For these figures the conversion changes nothing visible, so
                                ' they need no warning.
                                If .LineStyle = LineStyleConstants.Invisible AndAlso .FillStyle = FillStyleConstants.FSTransparent Then
                                    objFunds.Add(mf)
                                Else
                                    objFunds2.Add(mf)
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next mf

        ' With no candidate at all, help is pointed at the string-alone topic and the command
        ' explains itself.
        If objFunds.Count = 0 AndAlso objFunds2.Count = 0 Then
            frmMsgBox.SetHtmlHelp("caption#stringalone")
            GMsgBox("このコマンドはグループ化されていない基本図形のうち文字列のあるオブジェクトの図形の種類を「文字列のみ」に変換します。<BR>該当するオブジェクトを選択してから実行してください。", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' The warning about losing outline and fill is shown only when some figure in objFunds2
        ' would actually lose them; AndAlso skips the dialog otherwise.
        If objFunds2.Count > 0 AndAlso GMsgBox("基本図形の図形の種類を「文字列のみ」に変換すると、輪郭線はなくなり、塗りつぶしは透明になります。", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        ' Both groups get the same FundType; the split only decides whether confirmation was
        ' needed.
        SetUndo()
        For Each mf In objFunds
            mf.FundType = "string"
        Next mf
        For Each mf In objFunds2
            mf.FundType = "string"
        Next mf
        bEditFlag = True
        Redraw()
    End Sub
#End Region

#Region "貼り付け"
    ''' <summary>
    ''' Applies TA_BOTH horizontal text alignment through LetTextHorzAlign.
    ''' </summary>
    Private Sub PopupMenuTextAlign_Both_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuTextAlign_Both.Click
        LetTextHorzAlign(TextAlignConstants.TA_BOTH)
    End Sub

    '文字列として貼り付け
    Public Function PasteToString2() As String
        '貼り付けるオブジェクトの名前を取る
        CheckLinkData()
        ' The clipboard must hold either one fundamental, FUNC1 or FUNC2 object, or several
        ' objects of which exactly one is top-level. The result is the name the user typed, or ""
        ' when a check fails or the name is rejected.
        Dim buf As String
        Dim mf As MfMake
        Dim oname As String
        If ClipCollection.Count = 0 Then
            Return ""
        ElseIf ClipCollection.Count = 1 Then
            Select Case ClipCollection(1).FigType
                Case FigTypeConstants.FIG_FUNDAMENTAL, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                Case Else
                    GMsgBox("文字列に貼り付ける図形は、基本図形、関数、あるいはグループ化したオブジェクトでなければなりません。",
                                                MsgBoxStyle.Exclamation)
                    Return ""
            End Select
        Else
            '数
            Dim n As Integer = 0
            ' Only top-level items are counted, so the children of one copied group do not count
            ' as extra objects.
            For Each mf In ClipCollection
                If mf.NoParent Then
                    n += 1
                End If
            Next mf
            If n <> 1 Then
                GMsgBox("文字列に貼り付ける図形は、基本図形、関数、あるいはグループ化したオブジェクトでなければなりません。",
                                                            MsgBoxStyle.Exclamation)
                Return ""
            End If
        End If
        ' The suggested name is the clipboard object's own ObjectName, taken from its top-level
        ' item when there are several.
        If ClipCollection.Count = 1 Then
            oname = ClipCollection(1).ObjectName
        ElseIf ClipCollection.Count > 1 Then
            For Each mf In ClipCollection
                If mf.NoParent Then
                    oname = mf.ObjectName
                    Exit For
                End If
            Next mf
        End If
        Dim idx As Integer
        Dim sz As String
        ' With no name, "OBJECT1" is used when nothing is active; otherwise numbering starts at
        ' ChildrenCount+1 and goes up until no child has the name. With children named OBJECT3 and
        ' X, it tries OBJECT3 (taken) and settles on OBJECT4.
        If Len(oname) = 0 Then
            If MfActive Is Nothing Then
                oname = "OBJECT1"
            Else
                idx = MfActive.ChildrenCount
                Dim FoundMatch As Boolean
                Do
                    idx += 1
                    oname = "OBJECT" & idx
                    FoundMatch = False
                    For Each mf In MfActive.Children
                        With mf
                            If .ObjectName = oname Then
                                FoundMatch = True
                                Exit For
                            End If
                        End With
                    Next mf
                Loop While FoundMatch
            End If
        End If
        buf = "貼り付けるオブジェクトに名前を付けてください。<BR>この名前は文字列の<LT>PASTE<GT>または<LT>PASTEX<GT>タグで使用します。<BR>オブジェクト名は大文字と小文字を区別しません。"
        oname = GInputBox(Nothing, buf, "", oname)
        '文字列を返す
        PasteToString2 = oname
        sz = oname
        ' Only the text before the first comma is checked as a name: "LOGO, 50" is checked as
        ' "LOGO", while the function result keeps the full entry.
        Dim p As Integer = InStr(oname, ",")
        If p > 0 Then
            oname = Trim$(Strings.Left(oname, p - 1))
        End If
        ' A True result from ProofObjectName aborts with an empty result.
        If ProofObjectName(oname) Then
            Return ""
        End If
        ' A name already used by one of MfActive's children is refused, so each pasted object is
        ' named uniquely within the active object.
        If Not MfActive Is Nothing Then
            If MfActive.ChildrenCount > 0 Then
                For Each mf In MfActive.Children
                    With mf
                        If .ObjectName = oname Then
                            GMsgBox("すでに同名のオブジェクトが貼り付けられています。別の名前を付けてください。",
                                                                        MsgBoxStyle.Exclamation)
                            Return ""
                        End If
                    End With
                Next mf
            End If
        End If
    End Function

    '文字列があるばあい
    Private Sub PasteToString3(ByVal oname As String)
        ' MfActive must be set, since the copy is added to its Children. The clipboard rules match
        ' PasteToString2; each accepted case adds the copy and exits, and all other cases fall
        ' through to the failure message.
        Dim tmg As MfMake
        If ClipCollection.Count = 1 Then
            tmg = ClipCollection(1)
            Select Case tmg.FigType
                Case FigTypeConstants.FIG_FUNDAMENTAL, FigTypeConstants.FIG_FUNC1, FigTypeConstants.FIG_FUNC2
                    Dim mf As New MfMake
                    ' The copy is marked as a line marker, named, made visible and parented to
                    ' MfActive before AddGroupBefore registers it relative to MfActive.
                    tmg.CopyGroup(mf)
                    With mf
                        .IsLineMarker = True
                        .ObjectName = oname
                        .Invisible = False
                        .MfParent = MfActive
                        MfActive.Children.Add(mf)
                    End With
                    AddGroupBefore(mf, MfActive)
                    Exit Sub
            End Select
        ElseIf ClipCollection.Count > 1 Then
            '数
            Dim n As Integer = 0
            For Each tmg In ClipCollection
                If tmg.NoParent Then
                    n += 1
                End If
            Next tmg
            If n = 1 Then
                ' Exit For leaves tmg on the single top-level item, which is the one copied below.
                For Each tmg In ClipCollection
                    If tmg.NoParent Then
                        Exit For
                    End If
                Next tmg
                Dim mf As New MfMake
                tmg.CopyGroup(mf)
                With mf
                    ' GroupApply spreads the marker and visibility flags through the whole copied
                    ' group, where the single-object branch sets them directly.
                    .GroupApply("IsLineMarker", True)
                    .GroupApply("Invisible", False)
                    .ObjectName = oname
                    .MfParent = MfActive
                    MfActive.Children.Add(mf)
                End With
                AddGroupBefore(mf, MfActive)
                Exit Sub
            End If
        End If
        ' Reached when the clipboard is empty, the single object has another figure type, or the
        ' top-level count is not one.
        GMsgBox("文字列中に図形を貼り付けることができませんでした。", MsgBoxStyle.Exclamation)
    End Sub
#End Region

    ''' <summary>
    ''' Runs the vertex-figure release between StartMenuF2 and EndMenu.
    ''' </summary>
    Private Sub MenuVertexFigure_Release_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuVertexFigure_Release.Click
        StartMenuF2(sender)
        ' On Error Resume Next
        DoMenuVertexFigRelease()
        EndMenu()
    End Sub

    Private Sub DoMenuVertexFigRelease()
        '選択が頂点図形のみかどうか、
        Dim obj As MfMake
        ' The target is MfActive itself when its FigType is at most FIG_FUNC2, or the only child
        ' of a one-child group; otherwise nothing happens.
        If MfActive Is Nothing Then
            Exit Sub
        End If
        With MfActive
            If .FigType <= FigTypeConstants.FIG_FUNC2 Then
                obj = MfActive
            ElseIf .FigType = FigTypeConstants.FIG_GROUP AndAlso
            .ChildrenCount() = 1 AndAlso
            .Children(1).FigType <= FigTypeConstants.FIG_FUNC2 Then
                obj = .Children(1)
            End If
        End With
        If obj Is Nothing Then
            Exit Sub
        End If
        '頂点数だけのオブジェクトをつくる、頂点数分のループをまわす
        If obj.ChildrenCount = 0 Then
            ' A target without children has no vertex figure to release.
            GMsgBox("アクティブオブジェクトに頂点図形がありません。", MsgBoxStyle.Information)
        ElseIf obj.ChildrenCount = 1 AndAlso obj.Children(1).IsLineMarker Then
            ' Only a single line-marker child can be released; any other child layout leaves
            ' everything unchanged without a message.
            Dim mf1 As New MfMake
            Dim mf As MfMake
            ' One copy of the marker is made per data point. The centre of the copy's extent is
            ' shifted onto vertex i, so a figure with 4 data points yields a group of 4 copies.
            For i As Integer = 0 To obj.DataCount - 1
                mf = New MfMake
                obj.Children(1).CopyGroup(mf)
                With mf
                    Dim x, y As Single
                    x = (.MinX2 + .MaxX2) / 2.0!
                    y = (.MinY2 + .MaxY2) / 2.0!
                    '三角形の中心にする2021/8/25
                    '中心が0,0と仮定する
                    If pubTriangleMarker AndAlso .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If .Isotropic AndAlso .GVAlign = 0 Then
                            Dim sz As String = .FundType
                            Select Case sz
                                Case "triup"
                                    y += CSng(Math.Sqrt(3.0) * .SizeX / 12.0R)
                                Case "tridown"
                                    y -= CSng(Math.Sqrt(3.0) * .SizeX / 12.0R)
                                Case "trileft"
                                    x += .SizeX / 6.0!
                                Case "triright"
                                    x -= .SizeX / 6.0!
                            End Select

                        End If
                    End If
                    ' Subtracting the reference point puts it exactly on the vertex; IsLineMarker
                    ' is cleared so the copies become ordinary figures of the new group.
                    .OffsetData(obj(i) - x, obj.DataY(i) - y)
                    .IsLineMarker = False
                    mf1.Children.Add(mf)
                End With
            Next i
            mf1.GroupComplete(0, 0)
            ' When the target was the child of a group, the new group takes the parent's first
            ' four data points instead of the box from GroupComplete.
            If obj.HasParent Then
                '切り離すばあい
                mf1.ClearData()
                With obj.MfParent
                    mf1.AddData(.DataX(0), .DataY(0))
                    mf1.AddData(.DataX(1), .DataY(1))
                    mf1.AddData(.DataX(2), .DataY(2))
                    mf1.AddData(.DataX(3), .DataY(3))
                End With
                mf1.CalcPoints()
            End If
            ' MfActive is removed as a whole, so a wrapping group goes with its marker figure and
            ' only the new group remains, made active.
            SetUndo()
            RemoveMfItem(MfActive)
            AddGroup(mf1)
            SetMfActive(mf1)
            Redraw()
            bEditFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Shows which full-screen pointer is chosen: 0 mouse, 1 laser, 2 finger.
    ''' </summary>
    Private Sub MenuFullScreenPointer_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) _
     Handles MenuFullScreenPointer.DropDownOpening
        MenuRadioCheck(MenuFullScreenPointer_Mouse, pubPointer = 0)
        MenuRadioCheck(MenuFullScreenPointer_Laser, pubPointer = 1)
        MenuRadioCheck(MenuFullScreenPointer_Finger, pubPointer = 2)
    End Sub

    ''' <summary>
    ''' Index 0–6 converts caption text (upper, lower, proper, narrow, wide, katakana, hiragana) and
    ''' Index 8 scales font size. sLastSizePercent is Static, so the last accepted percentage is
    ''' offered again on the next call.
    ''' </summary>
    Private Sub DoMenuCase(ByVal Index As Integer)
        Static sLastSizePercent As String
        Dim b As Boolean
        ' Nothing happens unless at least one selected top-level object has a caption.
        For Each obj As MfMake In MfCollection(MfPage)
            With obj
                If .Selected And .NoParent Then
                    If Len(.Caption) > 0 Then
                        b = True
                        Exit For
                    End If
                End If
            End With
        Next obj
        If b = False Then
            Exit Sub
        End If
        Dim ptag, buf, StrResult As String
        Dim n As Integer
        Dim sz1 As Single
        If Index = 8 Then
            ' Narrow turns full-width digits into narrow ones before Eval. An empty entry, or a
            ' result of zero or less, leaves everything unchanged and sLastSizePercent is kept.
            buf = Narrow(GInputBox(Nothing, "文字サイズの変更をパーセントで指定してください。", "", sLastSizePercent, "120"))
            If Len(buf) = 0 Then
                Exit Sub
            End If
            ' The entry is evaluated as an expression and its real part is used as the percentage.
            sz1 = Eval(buf).Real
            If sz1 <= 0 Then
                Exit Sub
            End If
            sLastSizePercent = buf
        End If
        SetUndo()
        For Each obj As MfMake In MfCollection(MfPage)
            With obj
                If .Selected And .NoParent Then
                    StrResult = .Caption
                    If Len(StrResult) > 0 Then
                        ' Scaling uses the entered percentage, so 120 turns FontSize 10 into 12;
                        ' the caption text is not touched.
                        If Index = 8 Then
                            .FontSize = .FontSize * sz1 / 100.0!
                        Else
                            ' For figures other than fundamentals, the prefix up to and including
                            ' the first "\\" is kept as is. For "ab\\xy", n is 3, ptag is "ab\\"
                            ' and only "xy" is converted, giving "ab\\XY" for Index 0.
                            If .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                ptag = ""
                            Else
                                n = InStr(StrResult, "\\")
                                If n > 0 Then
                                    ptag = Strings.Left(StrResult, n + 1)
                                    StrResult = Mid$(StrResult, n + 2)
                                Else
                                    ptag = ""
                                End If
                            End If
                            Select Case Index
                                Case 0
                                    StrResult = UCase(StrResult)
                                Case 1
                                    StrResult = LCase(StrResult)
                                Case 2
                                    StrResult = StrConv(StrResult, VbStrConv.ProperCase)
                                Case 3
                                    StrResult = StrConv(StrResult, VbStrConv.Narrow)
                                Case 4
                                    StrResult = StrConv(StrResult, VbStrConv.Wide)
                                Case 5
                                    StrResult = StrConv(StrResult, VbStrConv.Katakana)
                                Case 6
                                    StrResult = StrConv(StrResult, VbStrConv.Hiragana)
                            End Select
                            .Caption = ptag & StrResult
                        End If
                    End If
                End If
            End With
        Next obj
        bEditFlag = True
        Redraw()
    End Sub

    '文字列の変更
    Private Sub MenuCase_Upper_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCase_Upper.Click
        ' Each case handler passes the parent menu MenuChangeCase to StartMenuF2 and its own Index
        ' to DoMenuCase.
        StartMenuF2(MenuChangeCase)
        ' On Error Resume Next
        DoMenuCase(0)
        EndMenu()
    End Sub

    Private Sub MenuCase_Lower_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCase_Lower.Click
        StartMenuF2(MenuChangeCase)
        ' On Error Resume Next
        DoMenuCase(1)
        EndMenu()
    End Sub

    Private Sub MenuCase_Proper_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCase_Proper.Click
        StartMenuF2(MenuChangeCase)
        ' On Error Resume Next
        DoMenuCase(2)
        EndMenu()
    End Sub

    Private Sub MenuCase_Narrow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCase_Narrow.Click
        StartMenuF2(MenuChangeCase)
        ' On Error Resume Next
        DoMenuCase(3)
        EndMenu()
    End Sub

    Private Sub MenuCase_Wide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCase_Wide.Click
        StartMenuF2(MenuChangeCase)
        ' On Error Resume Next
        DoMenuCase(4)
        EndMenu()
    End Sub

    Private Sub MenuCase_Katakana_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCase_Katakana.Click
        StartMenuF2(MenuChangeCase)
        ' On Error Resume Next
        DoMenuCase(5)
        EndMenu()
    End Sub

    Private Sub MenuCase_Hiragana_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCase_Hiragana.Click
        StartMenuF2(MenuChangeCase)
        ' On Error Resume Next
        DoMenuCase(6)
        EndMenu()
    End Sub

    Private Sub MenuChangeCase_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) _
        Handles MenuChangeCase.DropDownOpening
        '文字列のタグを変換すると本当はおかしくなるが時間がないので簡便法で対応
        Dim b As Boolean = MenuChangeCase.Enabled
        ' Each sub-item's Enabled state follows the parent menu's current state.
        For Each ti As ToolStripItem In MenuChangeCase.DropDownItems
            ti.Enabled = b
        Next
    End Sub

    ''' <summary>
    ''' Turning the option on needs the user's OK and then calls EndMenu; turning it off happens at
    ''' once without a dialog.
    ''' </summary>
    Private Sub MenuNoScaleDPI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNoScaleDPI.Click
        If bNoScaleDPI = False Then
            pubDialogTitle = GetMenuName(sender)
            If GMsgBox("[設定]メニューの[文字位置の解像度]の設定にかかわらず、全画面表示においては文字位置をスクリーンの解像度で計算します。",
                            MsgBoxStyle.Information Or MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                bNoScaleDPI = True
            End If
            EndMenu()
        Else
            bNoScaleDPI = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the 1-based position, in the candidate list, of the newly active object, or 0 when
    ''' there are no candidates.
    ''' </summary>
    Private Function SelectAlternate(ByVal nDirection As Integer) As Integer
        Dim z As Integer
        Dim oz As Integer
        Dim n As Integer
        Dim bx1 As Single
        Dim bx2 As Single
        Dim by1 As Single
        Dim by2 As Single
        Dim mf As MfMake
        Dim ObjOld As MfMake
        Dim col As New MfPageObj
        ' ObjOld is kept to detect that the active object did not change, which triggers the help
        ' message at the end.
        ObjOld = MfActive
        ' The active object's bounds are the reference for the second pass; with nothing active
        ' they stay 0.
        If Not MfActive Is Nothing Then
            With MfActive
                bx1 = .MinX()
                bx2 = .MaxX()
                by1 = .MinY()
                by2 = .MaxY()
            End With
        End If
        With MfCollection(MfPage)
            oz = .Count
            z = oz
            ' First pass, from the last item back to the first: every object is deselected, and
            ' top-level objects hit at MouseX/MouseY become the first candidates.
            Do While z >= 1
                mf = .Item(z)
                mf.Selected = False
                If mf.NoParent Then
                    If mf.Hit(MouseX, MouseY, False, False) Then
                        col.Add(mf)
                    End If
                End If
                z -= 1
            Loop

            z = oz
            ' Second pass adds top-level objects that are not hit but whose position and size
            ' match the active object's box, so they come after all hit objects.
            Do While z >= 1
                mf = .Item(z)
                mf.Selected = False
                If mf.NoParent Then
                    If mf.Hit(MouseX, MouseY, False, False) = False Then
                        If mf.PosSizeMatch(bx1, by1, bx2, by2) Then
                            col.Add(mf)
                        End If
                    End If
                End If
                z -= 1
            Loop

        End With

        n = col.Count
        ' Forward wraps from the last candidate to the first and backward from the first to the
        ' last; an active object not in the list jumps to the first (forward) or last (backward).
        If n Then
            If MfActive Is Nothing Then
                SetMfActive(col.Item(1), True)
                SelectAlternate = 1
            Else
                If nDirection = 0 Then
                    '次に進める
                    If MfActive Is col.Item(n) Then
                        SetMfActive(col.Item(1), True)
                        SelectAlternate = 1
                    Else
                        For z = 1 To n - 1
                            If MfActive Is col.Item(z) Then
                                SetMfActive(col.Item(z + 1), True)
                                SelectAlternate = z + 1
                                Exit For
                            End If
                        Next
                        ' z equals n only when the loop ran to the end without a match (or when n
                        ' is 1), since Exit For leaves z below n.
                        If z = n Then
                            SetMfActive(col.Item(1), True)
                            SelectAlternate = 1
                        End If
                    End If
                Else
                    '戻す
                    If MfActive Is col.Item(1) Then
                        SetMfActive(col.Item(n), True)
                        SelectAlternate = n
                    Else
                        For z = 2 To n
                            If MfActive Is col.Item(z) Then
                                SetMfActive(col.Item(z - 1), True)
                                SelectAlternate = z - 1
                                Exit For
                            End If
                        Next z
                        ' After a full run of For z = 2 To n, z is n+1, which marks that no
                        ' candidate matched.
                        If z > n Then
                            SetMfActive(col.Item(n), True)
                            SelectAlternate = n
                        End If
                    End If
                End If
            End If
            Redraw()
            ' An unchanged active object, such as the only candidate, means cycling had no effect,
            ' so the command's use is explained.
            If ObjOld Is MfActive Then
                frmMsgBox.SetHtmlHelp("select#alternate")
                GMsgBox("[次の候補を選択]ボタン（または\キー）はアクティブオブジェクトと同じ配置にある別のオブジェクトを選択するときに使います。<BR>" &
                        "シフトキーと同時押しすると逆順に選択できます。", MsgBoxStyle.Information)
            End If
        End If

    End Function

    ''' <summary>
    ''' With an active object, clicking the panel enables MenuConvert and runs its click.
    ''' </summary>
    Private Sub pnlActive_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles pnlActive.Click
        Try
            If MfActive IsNot Nothing Then
                MenuConvert.Enabled = True
                MenuConvert.PerformClick()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the menu's name as dialog title and runs DoGetPageObject before EndMenu.
    ''' </summary>
    Private Sub MenuMultiCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuMultiCopy.Click
        pubDialogTitle = GetMenuName(sender)
        ' On Error Resume Next
        DoGetPageObject()
        EndMenu()
    End Sub

    ''' <summary>
    ''' Message for too little pasted data, giving both counts and saying that the line object's
    ''' vertex count is reduced.
    ''' </summary>
    Private Function PasteTextMessage1(ByVal n_old As Integer, ByVal n_new As Integer) As String
        Return "貼り付けるデータ数が足りません。<BR>" & _
        "元のオブジェクトの頂点数:" & n_old & "<BR>" & "貼り付けるデータ数:" & n_new & _
        "<BR>直線オブジェクトの頂点数を減らします。"
    End Function
    ''' <summary>
    ''' Message for too much pasted data, giving the old vertex count and the new data count.
    ''' </summary>
    Private Function PasteTextMessage2(ByVal n_old As Integer, ByVal n_new As Integer) As String
        Return "貼り付けるデータ数が過剰です。<BR>" & _
        "元のオブジェクトの頂点数:" & n_old & "<BR>" & "貼り付けるデータ数:" & n_new
    End Function

End Class
