Option Strict Off
Option Explicit On

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "テーブルの編集"
    '----------------------------------------------------------------------
    '  テーブルオブジェクトの編集
    '  入力：ma        テーブルオブジェクト（FundType = "table"）
    '        nMode     CONVERT_NEW        新しいテーブル（様式とデータをダイアログで入力）
    '                  CONVERT_SHOWDIALOG ワークシートで編集
    '                  CONVERT_NODIALOG   ダイアログなしで作り直す（様式・列幅・揃えの変更後）
    '                  CONVERT_SHOWFORMAT [テーブルの形式] ダイアログだけを開いて作り直す
    '        nAlignMenu 1: 左揃え, 2: 中央揃え, 3: 右揃え, それ以外: セルの揃えのまま
    '        kx, ky    CONVERT_NODIALOG でテーブルを拡大・縮小したときの倍率（0 なら倍率なし）
    '  出力：テーブルを作り直したとき True
    '----------------------------------------------------------------------
    Public Function EditTable(ByVal ma As MfMake, ByVal nMode As ConvertModeConstants, Optional ByVal nAlignMenu As Integer = 0, Optional ByVal kx As Single = 0, Optional ByVal ky As Single = 0) As Boolean
        Dim nRows, nCols As Integer
        If ma Is Nothing Then Return False

        ' This mode rebuilds straight from the stored strings and returns before the linked-line
        ' update at the end, so it neither adjusts linked lines nor sets bEditFlag.
        If nMode = ConvertModeConstants.CONVERT_NODIALOG Then
            ' 拡大・縮小：最小列幅・行の高さ（XFuncStr の 0, 1 番目）と各列の幅（YFuncStr の 2 番目から）
            If kx > 0 AndAlso ky > 0 AndAlso (kx <> 1 OrElse ky <> 1) Then
                ' XFuncStr fields 0 and 1 are scaled by kx and ky, and a string with fewer than
                ' two fields is left as it is. For example "20|5|..." with kx 2 and ky 0.5 becomes
                ' "40|2.5|...".
                Dim xf() As String = Split(ma.XFuncStr, "|")
                If UBound(xf) >= 1 Then
                    xf(0) = CStr(Val(xf(0)) * kx) : xf(1) = CStr(Val(xf(1)) * ky)
                    ma.XFuncStr = Join(xf, "|")
                End If
                Dim yf() As String = Split(ma.YFuncStr, "|")
                If UBound(yf) >= 1 Then
                    ' yf(1) holds the column count, so the widths sit at indexes 2 to 1 + count.
                    ' The bound is capped at UBound so a short string cannot overrun. For example
                    ' yf(1) = "3" scales indexes 2, 3 and 4 by kx.
                    For i As Integer = 2 To Math.Min(UBound(yf), 1 + CInt2(Val(yf(1))))
                        yf(i) = CStr(Val(yf(i)) * kx)
                    Next i
                    ma.YFuncStr = Join(yf, "|")
                End If
            End If
            ' 共有の作業シートに読み込んで、その内容で作り直す。Undo は呼び出し側が取る
            With frmSheet.xs
                .TableMode = True
                ' GetTableData fills nRows and nCols, and a zero in either means there is no table
                ' to rebuild.
                GetTableData(ma, nRows, nCols, frmSheet.xs)
                If nRows = 0 OrElse nCols = 0 Then Return False
                ' The final True matches what the CONVERT_NEW path passes.
                RestoreTableSub(ma, ma.XFuncStr, ma.YFuncStr, frmSheet.xs, nAlignMenu, True)
            End With
            Return True
        End If

        ' The copy is taken before any change to ma and is handed to LinkUpdate for each linked
        ' line after the rebuild.
        Dim mBak As New MfMake
        ma.CopyObject(mBak, False, False)
        Dim frm As New frmSheet
        With frm
            .TableMode = True
            ' The form is disposed explicitly on every exit below, only after its XFuncStr,
            ' YFuncStr and sheet have been read.
            .UnloadOnClose = False
            .Text = "テーブルの編集"
            .XSheet1.TableMode = True
            If nMode = ConvertModeConstants.CONVERT_NEW Then
                ' 新しいテーブル：行数・列数と様式を先に決める
                .XFuncStr = ""
                .YFuncStr = ""
                ' A new table starts from a 3 by 3 sheet. If XFuncStr is still empty after
                ' DoTableFormat, no table is created and the function returns False.
                .XSheet1.Clear(3, 3, False)
                .DoTableFormat(True)
                If Len(.XFuncStr) = 0 Then
                    frm.Dispose()
                    Return False
                End If
            Else
                .XFuncStr = ma.XFuncStr
                .YFuncStr = ma.YFuncStr
                GetTableData(ma, nRows, nCols, .XSheet1)
            End If
            If nMode = ConvertModeConstants.CONVERT_SHOWFORMAT Then
                ' 様式だけを変える
                Dim sBefore As String = .XFuncStr & vbTab & .YFuncStr & vbTab & .XSheet1.RowCount & vbTab & .XSheet1.ColCount
                .DoTableFormat(False)
                If sBefore = .XFuncStr & vbTab & .YFuncStr & vbTab & .XSheet1.RowCount & vbTab & .XSheet1.ColCount Then
                    frm.Dispose()
                    Return False
                End If
            Else
                ' Canceled is reset first so that a value left over from an earlier use cannot
                ' cancel this edit.
                .Canceled = False
                .ShowDialog(Me)
                If .Canceled Then
                    frm.Dispose()
                    Return False
                End If
            End If
            ' The final argument is True only when the table is new.
            RestoreTableSub(ma, .XFuncStr, .YFuncStr, .XSheet1, nAlignMenu, nMode = ConvertModeConstants.CONVERT_NEW)
        End With
        frm.Dispose()

        ' このテーブルにリンクしている直線を新しいセルの値に合わせる
        If nMode <> ConvertModeConstants.CONVERT_NEW AndAlso Len(ma.ObjectName) > 0 Then
            Dim bUnlinked As Boolean
            For Each m As MfMake In MfCollection(MfPage)
                If m.FigType = FigTypeConstants.FIG_LINE AndAlso UCase(m.LinkSource) = UCase(ma.ObjectName) Then
                    ' A True result means that line was unlinked. The message below is shown once,
                    ' however many lines were affected.
                    If m.LinkUpdate(MfPage, Nothing, mBak) Then bUnlinked = True
                End If
            Next m
            If bUnlinked Then
                Call GMsgBox("リンクされた直線オブジェクトにテーブルの編集結果を反映できないものがありました。<BR>直線オブジェクトの現在の頂点座標を維持するためにリンクを解除しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            End If
        End If
        bEditFlag = True
        Return True
    End Function
#End Region

#Region "2つの直線オブジェクトのデータのコピー"
    ' 直線グループ g の最初の直線の頂点を座標軸の値で読む
    Private Function ReadAxisData(ByVal g As MfMake, ByRef x() As Single, ByRef y() As Single) As Integer
        ' A result of 0 means there are no points or the X and Y counts differ, and every caller
        ' treats 0 as failure.
        Dim nx As Integer = GetLineDataX(g, x)
        Dim ny As Integer = GetLineDataY(g, y)
        If nx = 0 OrElse nx <> ny Then Return 0
        Return nx
    End Function

    ' 表の形のテキスト（タブ区切り、行は改行区切り）をクリップボードに置く
    Private Function PutTable(ByVal cols As List(Of Single()), ByVal nRows As Integer) As Integer
        Dim sb As New System.Text.StringBuilder
        For r As Integer = 0 To nRows - 1
            For c As Integer = 0 To cols.Count - 1
                If c > 0 Then sb.Append(vbTab)
                If r <= UBound(cols(c)) Then sb.Append(CStr(cols(c)(r)))
            Next c
            sb.Append(vbCrLf)
        Next r
        ' The builder is empty only when nRows is zero or less, because each row adds a line
        ' break.
        If sb.Length = 0 Then Return 0
        Clipboard.SetText(sb.ToString)
        Return 1
    End Function

    ' Y1, Y2（bX = True なら X1, X2）。bMeanDiff なら (Y1+Y2)/2, Y2-Y1
    Private Function CopyXYData(ByVal g1 As MfMake, ByVal g2 As MfMake, ByVal bX As Boolean, ByVal bMeanDiff As Boolean) As Integer
        Dim x1(), y1(), x2(), y2() As Single
        Dim n As Integer = ReadAxisData(g1, x1, y1)
        ' Both objects must have the same number of points, and otherwise nothing is copied.
        If n = 0 OrElse ReadAxisData(g2, x2, y2) <> n Then Return 0
        Dim cols As New List(Of Single())
        If bMeanDiff Then
            Dim a(n - 1), d(n - 1) As Single
            For i As Integer = 0 To n - 1
                ' For example Y1 = 2 and Y2 = 6 give a mean of 4 and a difference of 4.
                a(i) = (y1(i) + y2(i)) / 2 : d(i) = y2(i) - y1(i)
            Next i
            cols.Add(a) : cols.Add(d)
        ElseIf bX Then
            cols.Add(x1) : cols.Add(x2)
        Else
            cols.Add(y1) : cols.Add(y2)
        End If
        Return PutTable(cols, n)
    End Function

    ' X1, Y2
    Private Function CopyX1Y2(ByVal g1 As MfMake, ByVal g2 As MfMake) As Integer
        Dim x1(), y1(), x2(), y2() As Single
        Dim n As Integer = ReadAxisData(g1, x1, y1)
        If n = 0 OrElse ReadAxisData(g2, x2, y2) <> n Then Return 0
        Return PutTable(New List(Of Single()) From {x1, y2}, n)
    End Function

    ' Y1 と Y2 の演算（sOp が空なら式 f(Y1,Y2) を入力する）。bWithX なら X2 を付ける
    Private Function CopyOpnY2(ByVal g1 As MfMake, ByVal g2 As MfMake, ByVal bWithX As Boolean, ByVal sOp As String) As Integer
        ' Static keeps the last formula entered across calls, and it is offered as the default in
        ' the input box.
        Static sLastOp As String = "Y2-Y1"
        Dim x1(), y1(), x2(), y2() As Single
        Dim n As Integer = ReadAxisData(g1, x1, y1)
        If n = 0 OrElse ReadAxisData(g2, x2, y2) <> n Then Return 0
        If Len(sOp) = 0 Then
            sOp = Trim(GInputBox(Nothing, "Y1とY2の演算式を入力してください。<BR>（例）Y2/Y1", pubDialogTitle, sLastOp, "", "", False))
            ' An empty answer returns 1 without touching the clipboard.
            If Len(sOp) = 0 Then Return 1
            sLastOp = sOp
        End If
        Dim v(n - 1) As Single
        For i As Integer = 0 To n - 1
            ' All four variables are set for the current point before Eval. Any evaluation error
            ' returns 0 and leaves the clipboard unchanged.
            NumSet("Y1", y1(i)) : NumSet("Y2", y2(i))
            NumSet("X1", x1(i)) : NumSet("X2", x2(i))
            v(i) = CSng(Eval(sOp).Real)
            If EvalError() <> 0 Then Return 0
        Next i
        Dim cols As New List(Of Single())
        If bWithX Then cols.Add(x2)
        cols.Add(v)
        Return PutTable(cols, n)
    End Function

    ' 2つのオブジェクトのデータを続けて並べる。bInterleave = False: [X1 X2], [Y1 Y2]（2列）,
    ' True: X1, Y1, X2, Y2（4列）
    Private Function CopyAppend(ByVal g1 As MfMake, ByVal g2 As MfMake, ByVal bInterleave As Boolean) As Integer
        Dim x1(), y1(), x2(), y2() As Single
        Dim n1 As Integer = ReadAxisData(g1, x1, y1)
        Dim n2 As Integer = ReadAxisData(g2, x2, y2)
        ' Unlike the other copies, the two point counts may differ here.
        If n1 = 0 OrElse n2 = 0 Then Return 0
        If bInterleave Then
            ' The row count is the longer of the two objects, and PutTable pads the shorter
            ' columns with empty cells.
            Return PutTable(New List(Of Single()) From {x1, y1, x2, y2}, Math.Max(n1, n2))
        End If
        ' For example, n1 = 3 and n2 = 2 give five rows, with the second object's points starting
        ' at row 4.
        Dim xa(n1 + n2 - 1), ya(n1 + n2 - 1) As Single
        Array.Copy(x1, xa, n1) : Array.Copy(x2, 0, xa, n1, n2)
        Array.Copy(y1, ya, n1) : Array.Copy(y2, 0, ya, n1, n2)
        Return PutTable(New List(Of Single()) From {xa, ya}, n1 + n2)
    End Function

    ' 3つ以上のオブジェクトのデータを gs の順に X, Y の列の組で並べる
    Private Function CopyAppend2(ByVal gs As MfPageObj) As Integer
        Dim cols As New List(Of Single())
        Dim nMax As Integer
        For Each g As MfMake In gs
            Dim x(), y() As Single
            Dim n As Integer = ReadAxisData(g, x, y)
            ' Objects with no readable data are skipped, so the error below appears only when none
            ' can be read.
            If n = 0 Then Continue For
            cols.Add(x) : cols.Add(y)
            nMax = Math.Max(nMax, n)
        Next g
        If cols.Count = 0 Then
            GMsgBox("演算エラーが発生しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Return 0
        End If
        Return PutTable(cols, nMax)
    End Function

    '----------------------------------------------------------------------
    '  複数のオブジェクトの並び方
    '  出力：2  すべて同じ位置
    '        1  縦1列か横1行に並んでいる（処理の順が方向によらない）
    '        0  それ以外（縦方向・横方向のどちらで処理するか選ぶ）
    '----------------------------------------------------------------------
    Private Function CheckPositions(ByVal gs As MfPageObj) As Integer
        Dim bSameX As Boolean = True, bSameY As Boolean = True
        Dim x0, y0 As Integer
        Dim bFirst As Boolean = True
        For Each g As MfMake In gs
            ' Positions are multiplied by 10 and converted with CInt2 before comparison, so only
            ' differences that survive that conversion count.
            Dim x As Integer = CInt2(10 * g.MinX), y As Integer = CInt2(10 * g.MinY)
            If bFirst Then
                x0 = x : y0 = y : bFirst = False
            Else
                If x <> x0 Then bSameX = False
                If y <> y0 Then bSameY = False
            End If
        Next g
        ' An empty gs or a single object also returns 2, because both flags stay True.
        If bSameX AndAlso bSameY Then Return 2
        If bSameX OrElse bSameY Then Return 1
        Return 0
    End Function
#End Region

End Class
