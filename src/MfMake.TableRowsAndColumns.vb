' Lets users drag table border lines to resize rows and columns, hit-tests points against those
' borders and cells, and also holds some small shape and text helpers. Table layout lives in two
' pipe-separated strings. In YFuncStr, element 0 is the row count, element 1 the column count, and
' the column widths follow from element 2. XFuncStr holds the minimum column width (element 0),
' the uniform row height (element 1), and first-row and first-column settings at elements 39 to
' 42. The Near* functions pick a border or cell under the cursor, the Show* methods draw a guide
' line clamped to legal positions, and the Move* methods and NarrowCols write new sizes back into
' those strings. The text helpers advance a drawing context's CurrentX by measured string widths
' and swap axes when bFontRotated is set.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Friend Class MfMake


    ''' <summary>
    ''' Holds the choice made in MoveColPoint's last-column dialog. It must survive between calls so
    ''' that the retry with bRetry True reuses the choice instead of asking again.
    ''' </summary>
    Private nLastColWidthMode As Integer



    ''' <summary>
    ''' Applies weight, colours and dash style to a late-bound shape's Line object. Because of On
    ''' Error Resume Next, a property the shape rejects is skipped and the remaining assignments
    ''' still run. When lp is 3, each dashed style maps to its long-dash variant. Invisible only
    ''' hides the line and leaves DashStyle unchanged.
    ''' </summary>
    Private Sub SetPPTLineStyle(ByVal shp As Object, ByVal lw As Single, ByVal ls As LineStyleConstants, ByVal lc As Integer, ByVal lbc As Integer, ByVal lp As Integer)
        On Error Resume Next
        With shp.Line
            .Weight = lw
            .ForeColor.RGB = lc
            .BackColor.RGB = lbc
            Select Case ls
            Case LineStyleConstants.Dot
                If lp = 3 Then
                    .DashStyle = 2 'msoLineSquareDot
                Else
                    .DashStyle = 3 'msoLineRoundDot
                End If

            Case LineStyleConstants.Dash
                If lp = 3 Then
                    .DashStyle = 7 'msoLineLongDash
                Else
                    .DashStyle = 4 'msoLineDash
                End If

            Case LineStyleConstants.DashDot
                If lp = 3 Then
                    .DashStyle = 8 'msoLineLongDashDot
                Else
                    .DashStyle = 5 'msoLineDashDot
                End If

            Case LineStyleConstants.DashDotDot
                If lp = 3 Then
                    .DashStyle = 9 'msoLineLongDashDotDot
                Else
                    .DashStyle = 6 'msoLineDashDotDot
                End If

            Case LineStyleConstants.Invisible
                .Visible = 0 'msoFalse
            Case Else
                .DashStyle = 1 'msoLineSolid
            End Select
        End With
    End Sub


    ''' <summary>
    ''' グループの子孫のすべての要素に、PropNameとPropValを適用する。
    ''' </summary>
    ''' <param name="PropName">[I] プロパティ名</param>
    ''' <param name="PropVal">[I] プロパティ値</param>
    ''' <remarks></remarks>
    Public Sub GroupApply2(ByVal PropName As String, ByVal PropVal As Object)
        ' Data-source figures are left untouched, and so is their subtree.
        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        ' The property is set on this node before descending, so a group receives the value as
        ' well as its children.
        CallByName(Me, PropName, vbLet, PropVal)

        ' Only groups with an empty FundType are recursed into. ChildrenCount() is used as a
        ' Boolean here, so any nonzero count is true.
        If FigType = FigTypeConstants.FIG_GROUP AndAlso FundType = "" AndAlso ChildrenCount() Then
            For Each obj As MfMake In Children
                obj.GroupApply2(PropName, PropVal)
            Next
        End If
    End Sub

    ''' <summary>
    ''' このグループは誤差範囲グループを含むか？
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainErrorBarGroup() As Boolean
        ' Children are indexed from 1. Every child must be a line, or an error-bar group that is
        ' immediately followed by a line. For that pair to pass, the group's child count must
        ' equal the line's DataCount or twice it. Any other arrangement returns False, as does a
        ' group with no children.
        If FigType = FigTypeConstants.FIG_GROUP Then
            Dim Count As Integer = ChildrenCount()
            If Count = 0 Then Exit Function
            Dim i, j As Integer
            Dim ErrBarGroupCount As Integer
            i = 1
            Do
                Dim Item As MfMake = Children(i)
                If Item.IsErrorBarGroup Then
                    j = Item.ChildrenCount
                    i = i + 1
                    If i > Count Then Exit Function
                    Dim Child As MfMake = Children(i)
                    If Child.FigType <> FigTypeConstants.FIG_LINE Then Exit Function
                    Dim cnt As Integer = Child.DataCount
                    ' Example: an error-bar group with 10 children followed by a line with 5
                    ' points passes because 10 = 2 × 5. With 7 children it fails.
                    If (j <> cnt) And (j <> 2 * cnt) Then Exit Function
                    i = i + 1
                    ErrBarGroupCount = ErrBarGroupCount + 1
                ElseIf Item.FigType <> FigTypeConstants.FIG_LINE Then
                    Exit Function
                Else
                    i = i + 1
                End If
            Loop While i <= Count
            ' True only when the whole child list matched and at least one error-bar group was
            ' found. A list of plain lines alone gives False.
            ContainErrorBarGroup = (ErrBarGroupCount > 0)
        End If
    End Function

    Public Sub ShowColPoint( _
    g As Graphics, _
    gPen As Pen, _
    ByVal nIndex As Integer, _
    X As Single)

        Dim I As Integer

        ' Draws a vertical guide for column border nIndex across the full table height, scaled by
        ' ZoomCanvas. Only fundamental "table" figures that have column data draw anything.
        If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            If FundType = "table" Then '表作成
                If Not String.IsNullOrEmpty(YFuncStr) Then  '列情報
                    Dim objAry() As String = Split(YFuncStr, "|")
                    Dim ColNum As Integer
                    ' Element 1 of YFuncStr is the column count, and elements 2 onward are the
                    ' widths.
                    ColNum = CInt(objAry(1))

                    Dim ptsW() As Single = New Single(ColNum - 1) {}

                    '各列の縦罫線のX座標を格納
                    ptsW(0) = MinX() + objAry(2)
                    ' ptsW(i) is the right edge of column i. Example: MinX 10 and widths 30, 40,
                    ' 50 give 40, 80, 130.
                    For I = 1 To ColNum - 1
                        ptsW(I) = ptsW(I - 1) + objAry(2 + I)
                    Next

                    ' The first border cannot go left of the table's left edge, and a middle
                    ' border cannot go left of the previous border. The last border, where nIndex
                    ' = ColNum - 1, is not clamped here.
                    If nIndex = 0 Then ''1列目の罫線崖上げ
                        If X < MinX() Then X = MinX()
                    ElseIf nIndex < ColNum - 1 Then ''n列目の罫線左上げ
                        If X < ptsW(nIndex - 1) Then X = ptsW(nIndex - 1)

                    End If
                    g.DrawLine(gPen, _
                    ZoomCanvas * X _
                    , ZoomCanvas * MinY() _
                    , ZoomCanvas * X _
                    , ZoomCanvas * MaxY())
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' 各行間の罫線の表示
    ''' </summary>
    ''' <param name="nIndex"></param>
    ''' <param name="Y">行間の移動Y座標点</param>
    ''' <remarks></remarks>
    Public Sub ShowRowPoint( _
    g As Graphics, _
    gPen As Pen, _
    ByVal nIndex As Integer, _
    Y As Single)

        Dim arr() As String

        If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            If FundType = "table" Then '表作成
                If Not String.IsNullOrEmpty(YFuncStr) Then  '列情報

                    Dim BaseRow As Single
                    Dim bFirstRowIsDifferent As Boolean
                    '1行目の高さ
                    arr = Split(XFuncStr, "|")
                    ' Elements 39 and 40 of XFuncStr are the first-row-differs flag and the
                    ' first-row height. When the string is shorter, the flag stays False and the
                    ' height stays 0.
                    If UBound(arr) >= 40 Then
                        bFirstRowIsDifferent = arr(39)
                        BaseRow = arr(40)
                    End If


                    '1行目を選択したとき（マウス操作限定）の罫線の崖上げ
                    If nIndex = 0 Or Not bFirstRowIsDifferent Then
                        ' The guide is kept at least 2 units below the top edge. When the first
                        ' row has its own height and a border other than 0 is dragged, the guide
                        ' is kept 2 units below the first row's bottom instead.
                        If Y < MinY() + 2 Then Y = MinY() + 2
                    ElseIf Y < MinY() + BaseRow + 2 Then
                        Y = MinY() + BaseRow + 2
                    End If

                    g.DrawLine(gPen, _
                    ZoomCanvas * MinX() _
                    , ZoomCanvas * Y _
                    , ZoomCanvas * MaxX() _
                    , ZoomCanvas * Y)

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' マウスで各行間を移動して終わったとき（マウスアップ時）、
    ''' テーブルの各行の高さを更新する
    ''' </summary>
    ''' <param name="nIndex">移動する罫線番号(行)</param>
    ''' <remarks></remarks>
    Public Sub MoveRowPoint(ByVal nIndex As Integer, ByVal Y As Single)

        Dim RowNum As Integer
        Dim arr() As String
        Dim BaseRow As Single
        Dim bFirstRowIsDifferent As Boolean

        If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            If FundType = "table" Then '表作成
                If Not String.IsNullOrEmpty(YFuncStr) Then  '列情報
                    ' The row count is the text before the first "|" in YFuncStr.
                    RowNum = Val(Left(YFuncStr, InStr(YFuncStr, "|") - 1))   '行数
                    Dim ptH As Single

                    arr = Split(XFuncStr, "|")
                    If UBound(arr) >= 40 Then
                        bFirstRowIsDifferent = arr(39)
                        BaseRow = arr(40)
                    End If

                    ' In a one-row table the bottom border is the first row's border.
                    If nIndex = 1 AndAlso bFirstRowIsDifferent AndAlso RowNum = 1 Then nIndex = 0
                    ' Border 0 is the bottom of a distinct first row, and border 1 is the table's
                    ' bottom edge. These are the same indices NearRow returns. Heights below 2 are
                    ' rejected with a message and nothing is saved.
                    Select Case nIndex
                        Case 0
                            ' Border 0 is only meaningful when the first row has its own height.
                            If Not bFirstRowIsDifferent Then Exit Sub
                            BaseRow = Y - MinY()
                            If BaseRow >= 2 Then
                                arr(40) = BaseRow
                                XFuncStr = Join(arr, "|")
                            Else
                                GMsgBox("マウス操作で1行目の高さを2ピクセル以下に設定することはできません。", MsgBoxStyle.Information, "", Nothing, 0)
                            End If
                            Return

                        Case 1
                            If bFirstRowIsDifferent Then
                                ' The remaining height is spread evenly over the other rows.
                                ' Example: MinY 10, Y 110, first row 20, 5 rows gives (110 - 10 -
                                ' 20) / 4 = 20 per row.
                                ptH = (Y - MinY() - BaseRow) / (RowNum - 1)
                            Else
                                ' Without a distinct first row, all rows share the height.
                                ' Example: MinY 10, Y 110, 4 rows gives 25.
                                ptH = (Y - MinY()) / RowNum
                            End If

                            If ptH >= 2 Then
                                arr(1) = ptH
                                XFuncStr = Join(arr, "|")
                            Else
                                GMsgBox("マウス操作で各行の高さが2ピクセル以下になるような変更はできません。", MsgBoxStyle.Information, "", Nothing, 0)
                            End If
                    End Select

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' 表の列幅をX以下にする
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="r"></param>
    ''' <remarks></remarks>
    Public Sub NarrowCols(ByVal X As Single, ByVal r As Integer, Optional ByVal bRetry As Boolean = False)
        ' Sets column widths so the table's right edge lands at X. With r = 0 all columns get the
        ' same width. With r = 1 the first column keeps its width and the others share what is
        ' left. Any other r changes no widths but still sets element 44 and rewrites both strings.
        Dim ColNum As Integer, i As Integer
        Dim obj() As String
        Dim objX() As String
        Dim BaseCol As Single, ptW As Single
        Dim bFirstColIsDifferent As Boolean
        Dim BaseColFirst As Single
        Dim strFirstColMessage As String

        If FigType = FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        If Len(YFuncStr) = 0 Then Exit Sub   '列が設定されていなければ終了

        objX = Split(XFuncStr, "|")
        BaseCol = CSng(objX(0))
        ' Elements 41 and 42 of XFuncStr are the first-column-differs flag and the first column's
        ' minimum width. Element 0 is the minimum width for other columns.
        If UBound(objX) >= 42 Then
            bFirstColIsDifferent = objX(41)
            BaseColFirst = objX(42)
        End If

        obj = Split(YFuncStr, "|")
        ColNum = CInt(obj(1))

        Dim ptsW(ColNum - 1) As Single    '各列の縦罫線のX座標を格納

        ptsW(0) = MinX() + obj(2)

        For i = 1 To ColNum - 1
            ptsW(i) = ptsW(i - 1) + obj(2 + i)
        Next

        Select Case r
            Case 0 ''すべての列を均等に狭める
                ' Example: MinX 10, X 130, 3 columns gives 40 per column. If the first column has
                ' its own minimum, that minimum is checked before the general one.
                ptW = (X - MinX()) / ColNum

                If bFirstColIsDifferent AndAlso ptW < BaseColFirst Then
                    strFirstColMessage = "1列目の列幅を最小値（" & BaseColFirst
                    GoTo lblGMsgBox
                ElseIf ptW < BaseCol Then
                    strFirstColMessage = "列幅を最小値（" & BaseCol
                    GoTo lblGMsgBox
                End If

                For i = 0 To ColNum - 1
                    obj(2 + i) = ptW
                Next

            Case 1 ''1列目を除いてすべての列を均等に狭める
                ' Element 2 is the first column's width, so the others share X - MinX - obj(2).
                ' Example: MinX 10, X 130, first width 30, 3 columns gives 45.
                ptW = (X - MinX() - obj(2)) / (ColNum - 1)

                If ptW < BaseCol Then
                    strFirstColMessage = "列幅を最小値（" & BaseCol
                    GoTo lblGMsgBox
                End If

                For i = 1 To ColNum - 1
                    obj(2 + i) = ptW
                Next

        End Select

        ' Element 44 is set to "1" whenever widths are written. MoveColPoint reads this element
        ' when building its warning text.
        If UBound(objX) >= 44 Then
            objX(44) = "1"
            XFuncStr = Join(objX, "|")
        End If

        YFuncStr = Join(obj, "|")
        Exit Sub
lblGMsgBox:
        ' When a width is too small, the user may open the table format dialog. The call is then
        ' repeated once with bRetry True, which suppresses this prompt, so a second failure just
        ' exits without looping.
        If bRetry OrElse _
            GMsgBox( _
                strFirstColMessage & "）以下に設定することはできません。<BR>[テーブルの形式]ダイアログを開きますか。", MsgBoxStyle.YesNo, "", Nothing, 0 _
                ) <> MsgBoxResult.Yes Then Exit Sub

        frmMain.EditTable(Me, frmMain.ConvertModeConstants.CONVERT_SHOWFORMAT, 0, 0.0F, 0.0F)
        NarrowCols(X, r, True)
    End Sub

    ''' <summary>
    ''' 各列間の罫線の表示
    ''' </summary>
    ''' <param name="nIndex"></param>
    ''' <param name="X">列間の移動X座標点</param>
    ''' <remarks></remarks>
    Public Sub MoveColPoint(ByVal nIndex As Integer, ByVal X As Single, Optional ByVal bRetry As Boolean = False)

        Dim i As Integer
        Dim obj() As String
        Dim objX() As String
        Dim BaseCol As Single

        ' Handles a mouse-up on column border nIndex, where border i is the right edge of column
        ' i. The new width is written into YFuncStr. Widths below the minimum divert to the same
        ' prompt-and-retry path used by NarrowCols.
        If FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            If FundType = "table" Then '表作成
                If Not String.IsNullOrEmpty(YFuncStr) Then  '列情報

                    objX = Split(XFuncStr, "|")
                    BaseCol = CSng(objX(0))

                    Dim bFirstColIsDifferent As Boolean
                    Dim BaseFirstCol As Single
                    If UBound(objX) >= 42 Then
                        bFirstColIsDifferent = objX(41)
                        BaseFirstCol = objX(42)
                    End If

                    Dim strEval As String
                    ' When element 44 currently evaluates to 0, the dialog text gets an extra line
                    ' saying that automatic column widening will be turned off. Writing widths
                    ' later sets that element to "1".
                    If UBound(objX) >= 44 Then
                        If Eval(objX(44)).Real = 0 Then
                            strEval = vbCrLf & "列幅を自動的に広げる設定は解除されます。"
                        End If
                    End If

                    Dim ColNum As Integer

                    obj = Split(YFuncStr, "|")
                    ColNum = CInt(obj(1))

                    Dim ptsW(ColNum - 1) As Single    '各列の縦罫線のX座標を格納
                    Dim ptW As Single, strFirstColMessage As String

                    ptsW(0) = MinX() + obj(2)

                    For i = 1 To ColNum - 1
                        ptsW(i) = ptsW(i - 1) + obj(2 + i)
                    Next

                    ' This branch is taken only when the last border of a table with at least two
                    ' columns is dragged. A one-column table falls to the nIndex = 0 branch.
                    If nIndex = ColNum - 1 AndAlso nIndex > 0 Then ''一番右の列（最終列）をマウスアップした場合
                        Dim msgMode As String = "テーブルの列幅を変更します。" + strEval
                        Dim modeOL As String = "最後の列のみ列幅を変更(&L)*"
                        Dim modeA As String = "すべての列幅を均等に変更(&A)"
                        Dim modeS As String = "1列目を除いてすべての列幅を均等に変更(&S)"
                        If Not bRetry Then
                            ' When X is right of the previous border, the last column can be
                            ' resized alone, so three modes are offered. Otherwise that mode would
                            ' give a non-positive width, so it is left out and 1 is added to the
                            ' result to realign the indices. For example, choosing the first
                            ' entry, 0, becomes mode 1, and cancel, 2, becomes 3, which then
                            ' returns.
                            If X > ptsW(nIndex - 1) Then
                                nLastColWidthMode = ChooseBoxEx("", msgMode, _
                                                modeOL, _
                                                modeA, _
                                                modeS, _
                                                "キャンセル#")
                            Else
                                nLastColWidthMode = 1 + ChooseBoxEx("", msgMode, _
                                                modeA & "*", _
                                                modeS, _
                                                "キャンセル#")
                            End If
                        End If

                        ' nLastColWidthMode is a field, so a retry with bRetry True skips the dialog and reuses
                        ' the earlier choice. Any index outside 0 to 2 (the cancel entry, or a
                        ' negative result) leaves both strings unchanged.
                        If nLastColWidthMode < 0 Or nLastColWidthMode > 2 Then Return
                        Select Case nLastColWidthMode
                            Case 0 ''一番右の列（最終列）のX座標を左にずらす
                                ' Only the last column changes. Its width is measured from the
                                ' previous border, so the other columns stay as they are.
                                ptW = X - ptsW(nIndex - 1)
                                If ptW < BaseCol Then
                                    strFirstColMessage = "列幅を最小値（" & BaseCol
                                    GoTo lblGMsgBox
                                End If
                                obj(2 + nIndex) = ptW
                            Case 1 ''すべての列を均等に広げる
                                ' Example: MinX 10, X 210, 4 columns gives 50 per column.
                                ptW = (X - MinX()) / ColNum
                                If bFirstColIsDifferent AndAlso ptW < BaseFirstCol Then
                                    strFirstColMessage = "1列目の列幅を最小値（" & BaseFirstCol
                                    GoTo lblGMsgBox
                                ElseIf ptW < BaseCol Then
                                    strFirstColMessage = "列幅を最小値（" & BaseCol
                                    GoTo lblGMsgBox
                                End If

                                For i = 0 To ColNum - 1
                                    obj(2 + i) = ptW
                                Next
                            Case 2 ''1列目を除いてすべての列を均等に広げる
                                ' The first column keeps obj(2), and the rest share the remainder
                                ' evenly over ColNum - 1 columns.
                                ptW = (X - MinX() - obj(2)) / (ColNum - 1)
                                If ptW < BaseCol Then
                                    strFirstColMessage = "列幅を最小値（" & BaseCol
                                    GoTo lblGMsgBox
                                End If

                                For i = 1 To ColNum - 1
                                    obj(2 + i) = ptW
                                Next
                        End Select
                    ElseIf nIndex = 0 Then ''一番左の罫線をマウスアップした場合
                        ''1列目を選択したとき1列目の列幅を設定
                        If X < MinX() Then X = MinX()
                        ' If X is at or left of MinX, ptW stays 0. The checks below then reject it
                        ' unless the applicable minimum is 0 or less.
                        If X > MinX() Then
                            ptW = X - MinX()
                        End If
                        If bFirstColIsDifferent Then
                            If ptW < BaseFirstCol Then
                                strFirstColMessage = "1列目の列幅を最小値（" & BaseFirstCol
                                GoTo lblGMsgBox
                            End If
                        ElseIf ptW < BaseCol Then
                            strFirstColMessage = "列幅を最小値（" & BaseCol
                            GoTo lblGMsgBox
                        End If
                        obj(2 + nIndex) = ptW
                    Else
                        ''n列目の罫線右上げ
                        If X < ptsW(nIndex - 1) Then X = ptsW(nIndex - 1)
                        ' A middle border sets only the width of its own column, measured from the
                        ' previous border. The columns to its right keep their widths, so they
                        ' shift along with it.
                        ptW = X - ptsW(nIndex - 1)
                        If ptW < BaseCol Then
                            strFirstColMessage = "列幅を最小値（" & BaseCol
                            GoTo lblGMsgBox
                        End If
                        obj(2 + nIndex) = ptW
                    End If

                    If UBound(objX) >= 44 Then
                        objX(44) = "1"
                        XFuncStr = Join(objX, "|")
                    End If
                    YFuncStr = Join(obj, "|")
                    Return

lblGMsgBox:
                    ' Same prompt-and-retry scheme as NarrowCols. The retry passes the adjusted X,
                    ' and the stored nLastColWidthMode skips the choice dialog.
                    If bRetry OrElse _
                        GMsgBox( _
                            strFirstColMessage & "）以下に設定することはできません。<BR>[テーブルの形式]ダイアログを開きますか。", MsgBoxStyle.YesNo, "", Nothing, 0 _
                            ) <> MsgBoxResult.Yes Then Exit Sub

                    frmMain.EditTable(Me, frmMain.ConvertModeConstants.CONVERT_SHOWFORMAT, 0, 0.0F, 0.0F)
                    MoveColPoint(nIndex, X, True)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' 座標X,Yにいちばん近い列の縦罫線のインデックスを返す。
    ''' 近い罫線がなければ-1を返す。
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NearCol(ByVal X As Single, ByVal Y As Single) As Integer
        Dim i As Integer
        Dim cols() As String
        Dim Ptx As Single   '各列の縦罫線のX座標を格納

        ' Scans borders from left to right and returns the first one within 5 screen pixels of X.
        ' The tolerance is 5 / ZoomCanvas model units, so 2.5 at zoom 2. The left table edge is
        ' never returned, because the first value compared is MinX plus the first width. Y must
        ' lie within the table's vertical extent.
        NearCol = -1

        If Not String.IsNullOrEmpty(YFuncStr) Then
            If Y < MinY() Then Exit Function
            If Y > MaxY() Then Exit Function

            cols = Split(YFuncStr, "|")
            Dim e As Single = 5 / ZoomCanvas

            If UBound(cols) >= 1 Then
                ' Under Option Strict Off, cols(1) is compared and looped over as a number. A
                ' count below 1 returns -1.
                If cols(1) < 1 Then Exit Function

                Ptx = MinX()
                For i = 0 To cols(1) - 1
                    Ptx = Ptx + cols(2 + i)
                    If Abs(Ptx - X) < e Then
                        NearCol = i : Exit Function
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' 座標X,Yを含むセルの列インデックスを返す。
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NearCellCol(ByVal X As Single, ByVal Y As Single) As Integer
        Dim i As Integer
        Dim cols() As String
        Dim Ptx As Single   '各列の縦罫線のX座標を格納

        ' Returns the column whose span satisfies left < X <= right. Example: MinX 10, widths 30
        ' and 40. X = 45 gives 1, X = 40 gives 0, and X exactly 10 gives -1. A point right of the
        ' last column also gives -1.
        NearCellCol = -1

        If Not String.IsNullOrEmpty(YFuncStr) Then
            If Y < MinY() Then Exit Function
            If Y > MaxY() Then Exit Function

            cols = Split(YFuncStr, "|")

            If UBound(cols) >= 1 Then
                If cols(1) < 1 Then Exit Function
                Dim bNear As Boolean

                Ptx = MinX()
                For i = 0 To cols(1) - 1
                    bNear = False
                    If Ptx < X Then
                        bNear = True
                    End If
                    Ptx = Ptx + cols(2 + i)
                    If bNear Then
                        If X <= Ptx Then
                            NearCellCol = i : Exit Function
                        End If
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' 座標X,Yがいちばん近い行の罫線を返す
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NearRow(ByVal X As Single, ByVal Y As Single) As Integer

        ' Only two row borders are detectable: the bottom edge returns 1, and the first row's
        ' lower border returns 0 when the first row has its own height. Everything else returns
        ' -1. The bottom edge is tested first, so it wins when both are within tolerance.
        NearRow = -1
        If String.IsNullOrEmpty(YFuncStr) Then Exit Function

        If X < MinX() Then Exit Function   'Xが表と重ならない場合を除く
        If X > MaxX() Then Exit Function

        'Pixel値
        Dim e As Single = 5 / ZoomCanvas

        'Y座標が下罫線にあるか
        If Abs(MaxY() - Y) < e Then
            NearRow = 1
            Exit Function
        End If

        Dim bFirstRowIsDifferent As Boolean
        Dim BaseRow As Single
        '1行目の高さ
        Dim objX() As String = Split(XFuncStr, "|")
        If UBound(objX) >= 40 Then
            bFirstRowIsDifferent = objX(39)
            BaseRow = objX(40)
        End If

        '1行目の罫線である場合
        If bFirstRowIsDifferent Then
            If Abs(MinY() + BaseRow - Y) < e Then
                NearRow = 0
                Exit Function
            End If
        End If

    End Function

    ''' <summary>
    ''' 座標X,Yを含むセルの行インデックスを返す
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NearCellRow(ByVal X As Single, ByVal Y As Single) As Integer
        Dim i As Integer
        Dim arr() As String
        Dim BaseRow As Single, ptH As Single   '各行の高さを格納

        ' Row heights come from XFuncStr: element 1 for every row, with element 40 replacing it
        ' for row 0 when element 39 is set. The row count is element 0 of YFuncStr. Rows use the
        ' same left < Y <= bottom test as NearCellCol, so Y exactly at MinY returns -1.
        NearCellRow = -1

        If String.IsNullOrEmpty(YFuncStr) Then Exit Function
        If X < MinX() Then Exit Function   'Xが表と重ならない場合を除く
        If X > MaxX() Then Exit Function

        arr = Split(XFuncStr, "|")

        If UBound(arr) >= 1 Then
            BaseRow = arr(1)

            Dim bFirstRowIsDifferent As Boolean
            Dim BaseFirstRow As Single
            If UBound(arr) >= 40 Then
                bFirstRowIsDifferent = arr(39)
                BaseFirstRow = arr(40)
            End If

            '各行の高さを格納
            arr = Split(YFuncStr, "|")
            If UBound(arr) >= 1 Then
                Dim bNear As Boolean
                ptH = MinY()
                If Not (arr(0) < 1) Then
                    For i = 0 To arr(0) - 1
                        bNear = False
                        If ptH < Y Then
                            bNear = True
                        End If
                        If (i = 0) And bFirstRowIsDifferent Then
                            ptH = ptH + BaseFirstRow
                        Else
                            ptH = ptH + BaseRow
                        End If
                        If bNear Then
                            If Y <= ptH Then
                                NearCellRow = i : Exit Function
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' 文字列の描画サイズを求める
    ''' </summary>
    ''' <param name="hdc_ref">メタDC</param>
    ''' <param name="t">テキスト</param>
    ''' <param name="nchar">長さ</param>
    ''' <param name="pnt">幅、高さ</param>
    ''' <remarks></remarks>
    Private Sub GetTextExtentPoint32(ByVal hdc_ref As MfCompDC, ByVal t As String, ByVal nchar As Integer, ByVal pnt() As Single)

        ' Measures t with the context's Graphics and sctl.Font and writes the width to pnt(0) and
        ' the height to pnt(1). The caller's array, which needs at least two elements, is filled
        ' in place.
        Using strngFrmt As New StringFormat

        strngFrmt.SetMeasurableCharacterRanges({New CharacterRange(0, t.Length)})
        strngFrmt.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip

        Dim rgns() As Region = hdc_ref.g.MeasureCharacterRanges(t, sctl.Font, New RectangleF(0, 0, 0, 0), strngFrmt)
        Dim bnds As RectangleF = rgns(0).GetBounds(hdc_ref.g)
        rgns(0).Dispose()
        ' When the character-range region has zero width, MeasureString with the same format is
        ' used instead.
        If bnds.Width <> 0 Then
            pnt(0) = bnds.Width
            pnt(1) = bnds.Height
            Exit Sub
        End If

        Dim strSiz As SizeF = hdc_ref.g.MeasureString(t, sctl.Font, New Point(0, 0), strngFrmt)
        pnt(0) = strSiz.Width
        pnt(1) = strSiz.Height
        End Using
    End Sub

    Private Sub MoveToEx2(ByVal hdc_ref As MfCompDC, ByVal X As Single, ByVal Y As Single)
        ' When bFontRotated is set, the logical point (X, Y) is stored as (-Y, X).
        ' GetCurrentPositionEx2 reverses this, so (3, 5) is stored as (-5, 3) and read back as (3,
        ' 5).
        If bFontRotated Then
            hdc_ref.CurrentX = -Y
            hdc_ref.CurrentY = X
        Else
            hdc_ref.CurrentX = X
            hdc_ref.CurrentY = Y
        End If
    End Sub

    Private Sub GetCurrentPositionEx2(ByVal hdc_ref As MfCompDC, ByVal pnt() As Single)
        ' Inverse of MoveToEx2's rotation. Reading a position written through MoveToEx2 returns
        ' the original X and Y.
        If bFontRotated Then
            pnt(0) = hdc_ref.CurrentY
            pnt(1) = -hdc_ref.CurrentX
        Else
            pnt(0) = hdc_ref.CurrentX
            pnt(1) = hdc_ref.CurrentY
        End If
    End Sub

    ''' <summary>
    ''' 文字列の幅だけ現在の描画位置を進める
    ''' </summary>
    ''' <param name="hdc_ref">メタDC</param>
    ''' <param name="X">文字開始位置</param>
    ''' <param name="Y">文字開始位置</param>
    ''' <param name="t">描画文字列</param>
    ''' <param name="nchar">描画文字数</param>
    ''' <remarks></remarks>
    Private Sub TextOut(ByVal hdc_ref As MfCompDC, ByVal X As Single, ByVal Y As Single, ByVal t As String, ByVal nchar As Integer)

        ' Draws nothing; it only advances hdc_ref.CurrentX by the measured width of t. The X and Y
        ' arguments do not affect where the advance starts.
        Using strngFrmt As New StringFormat
        strngFrmt.SetMeasurableCharacterRanges({New CharacterRange(0, t.Length)})
        strngFrmt.FormatFlags = StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip

        Dim rgns() As Region = hdc_ref.g.MeasureCharacterRanges(t, sctl.Font, New RectangleF(0, 0, 0, 0), strngFrmt)
        Dim bnds As RectangleF = rgns(0).GetBounds(hdc_ref.g)
        rgns(0).Dispose()

        Dim siz As SizeF

        If bnds.Width <> 0 Then
            ' A nonzero FontWidth is a percentage scale on the advance. Example: a width of 40 at
            ' FontWidth 50 advances by 20. FontWidth 0 applies no scaling.
            If sctl.FontWidth = 0 Then
                hdc_ref.CurrentX += bnds.Width
            Else
                hdc_ref.CurrentX += bnds.Width * sctl.FontWidth / 100
            End If
        Else
            siz = hdc_ref.g.MeasureString(t, sctl.Font, New Point(0, 0), strngFrmt)
            If sctl.FontWidth = 0 Then
                hdc_ref.CurrentX += siz.Width
            Else
                hdc_ref.CurrentX += siz.Width * sctl.FontWidth / 100
            End If
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Measures the advance of one glyph through GDI. The glyph is drawn at origin (0, 0) with
    ''' current-position updating on, so the resulting current position's x equals the advance,
    ''' which is then added to hdc_ref.CurrentX.
    ''' </summary>
    Private Sub TextOutNum(ByVal hdc_ref As MfCompDC, ByVal X As Single, ByVal Y As Single, ByVal Num As Byte, ByVal nchar As Integer)
        Dim oldFnt As Integer

        Dim newFnt As Integer = CType(sctl.Font.ToHfont, Integer)

        Dim hdc = hdc_ref.g.GetHdc.ToInt32

        '新しいフォントオブジェクトの選択
        oldFnt = SelectObject(hdc, newFnt)

        '現在の座標を描画位置として指定
        SetTextAlign(hdc, 1) 'TA_UPDATECP

        '座標0,0に移動する
        MoveToEx(hdc, 0, 0, 0)

        '文字を描画
        modMain.TextOutNum(hdc, 0!, 0!, Num, 1)

        '現在の座標を調べる
        Dim pnt(1) As Integer
        ' Only the x coordinate is used. The pnt array is passed by its first element.
        GetCurrentPositionEx(hdc, pnt(0))

        hdc_ref.CurrentX += pnt(0)

        '元のフォントに戻す
        SelectObject(hdc, oldFnt)

        ' The device context is released only after every GDI call on it, because the Graphics
        ' object cannot be used while the HDC is held.
        hdc_ref.g.ReleaseHdc()

        '作成したオブジェクトを削除する
        Call DeleteObject(newFnt)
    End Sub


    ''' <param name="X">[I] カーソルX座標 </param>
    Public Function CanSizeGuideX(ByVal X As Single) As Boolean
        'Xを基準に図形のサイズをXに合わせられるか
        If MinX2() = X Then
            ' Exact floating-point equality with either edge reported by MinX2 and MaxX2 returns
            ' False. Any other X, including one outside the figure, returns True.
            CanSizeGuideX = False
            Exit Function
        ElseIf MaxX2() = X Then
            CanSizeGuideX = False
            Exit Function
        End If

        CanSizeGuideX = True
    End Function

    ''' <param name="Y">[I] カーソルY座標 </param>
    Public Function CanSizeGuideY(ByVal Y As Single) As Boolean
        'Yを基準に図形のサイズをYに合わせられるか
        If MinY2() = Y Then
            ' Same rule as CanSizeGuideX, applied to the vertical edges from MinY2 and MaxY2.
            CanSizeGuideY = False
            Exit Function
        ElseIf MaxY2() = Y Then
            CanSizeGuideY = False
            Exit Function
        End If

        CanSizeGuideY = True
    End Function

End Class
