' Helper routines for the drawing editor's module. They pick between two values, read and strip
' pipe-separated parameters from a string, and find where a horizontal plane crosses the edges of
' a 3-D quadrilateral. They also read and change error-bar groups, show one-time notices, convert
' colours between names, integers and text, swap values, and blend two colours. Error-bar groups
' are MfMake groups whose children are lines of at most two data points. ChangeErrorBarStyle first
' reads the current style through GetErrorBarStyle, then rewrites only the children whose two
' points share an X (vertical bars) or a Y (horizontal bars). Module fields hold state across
' calls: the alert flags remember a ticked "don't show again" box, and ColorInterp caches the
' channels of the last two colours. Option Strict Off permits the implicit conversions used below,
' such as Integer tested as Boolean and Double stored into Single.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Partial Module modMain
    ''' <summary>
    ''' Pi to double precision, used by the eased gradation curves in ColorInterp.
    ''' </summary>
    Public Const C_PI As Double = 3.141592653589793
    '-------------------------------------------------------------------------------------------------
    '    「Val」関数
    '-------------------------------------------------------------------------------------------------
    ' If関数の代わり。
    ' ifの結果がTrueの時、vTrueを返し、Falseの時、vFalseを返す
    ' e.g.) a = ValIf(2<3, 1.2, 3.4) → a = 1.2
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Function ValIf(bBool As Boolean, vTrue As Double, vFalse As Double) As Double
        ' Both vTrue and vFalse are evaluated by the caller before the call, unlike the If
        ' operator, so neither argument should be an expression with side effects or one that
        ' fails when unused.
        If bBool Then Return vTrue Else Return vFalse
    End Function

    ' ValIfの整数版
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Function ValIfLng(bBool As Boolean, lTrue As Integer, lFalse As Integer) As Integer
        If bBool Then Return lTrue Else Return lFalse
    End Function

    '-------------------------------------------------------------------------------------------------
    '    文字列の一部を取り出す
    '      Function GetParamLng(ByRef s As String) As Integer
    '      Function GetParamSng(ByRef s As String) As Single
    '      Function GetParam(ByRef s As String) As String
    '-------------------------------------------------------------------------------------------------
    ' 文字列sの先頭のパラメータを返し, sから取り除く. sの書式は"数1|数2|数3|...".
    ' この場合, 関数GetParamLng()は文字列"数1"を数1に変換して返し, sは"数2|数3|..."となる.
    Function GetParamLng(ByRef s As String) As Integer
        ' A Nothing or empty string yields 0 and leaves s unchanged, so repeated calls on an
        ' exhausted string keep returning 0.
        If String.IsNullOrEmpty(s) Then
            Return 0
        End If
        ' IndexOf is zero-based and returns -1 when absent, so i is the one-based position of the
        ' first "|" and is 0 only when no separator is present.
        Dim i As Integer = 1 + s.IndexOf("|", StringComparison.Ordinal)
        If i = 0 Then
            ' Val reads the leading number and stops at the first character it cannot parse, so a
            ' non-numeric token gives 0 and "12abc" gives 12; CInt then rounds, with halves going
            ' to the even integer.
            GetParamLng = CInt(Val(s))
            s = ""
        Else
            ' Example: s = "12|3.5|x" gives i = 3, returns 12 from "12", and leaves s = "3.5|x".
            ' An empty token as in "|5" returns 0.
            GetParamLng = CInt(Val(s.Substring(0, i - 1)))
            s = s.Substring(i)
        End If
    End Function

    Function GetParamSng(ByRef s As String) As Single
        If String.IsNullOrEmpty(s) Then
            Return 0.0F
        End If
        ' Same one-based separator position as in GetParamLng; the token is converted to Single
        ' instead of Integer, so "3.5|x" returns 3.5 and leaves "x".
        Dim i As Integer = 1 + s.IndexOf("|", StringComparison.Ordinal)
        If i = 0 Then
            GetParamSng = CSng(Val(s))
            s = ""
        Else
            GetParamSng = CSng(Val(s.Substring(0, i - 1)))
            s = s.Substring(i)
        End If
    End Function

    ''' <summary>
    ''' The token is returned as raw text with no trimming or conversion. "a||b" gives "a", then "",
    ''' then "b" on three calls.
    ''' </summary>
    Function GetParam(ByRef s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return ""
        End If
        Dim i As Integer = 1 + s.IndexOf("|", StringComparison.Ordinal)
        If i = 0 Then
            GetParam = s
            s = ""
        Else
            GetParam = s.Substring(0, i - 1)
            s = s.Substring(i)
        End If
    End Function

    '-------------------------------------------------------------------------------------------------
    '    最大最小
    '      Function Smaller(a As Single, b As Single) As Single     ' a<b なら a, それ以外は b
    '      Function Greater(a As Single, b As Single) As Single     ' a>b なら a, それ以外は b
    '      Function GreaterL(a As Integer, b As Integer) As Integer ' a>b なら a, それ以外は b
    '-------------------------------------------------------------------------------------------------
    Function Smaller(a As Single, b As Single) As Single
        ' On a tie, b is returned, as it also is when a comparison with NaN is false.
        If a < b Then Return a Else Return b
    End Function

    Function Greater(a As Single, b As Single) As Single
        If a > b Then Return a Else Return b
    End Function

    Function GreaterL(a As Integer, b As Integer) As Integer
        If a > b Then Return a Else Return b
    End Function

    Private Function LogIf(ByVal X As Single, ByVal bLog As Boolean) As Single
        ' Natural logarithm for log-scaled axes; Math.Log gives negative infinity for 0 and NaN
        ' for negative input, and either is carried into the Single result.
        If bLog Then Return CSng(Math.Log(X))
        Return X
    End Function

    '=================================================================================================
    'Method  ： 平面の等高線描画
    '-------------------------------------------------------------------------------------------------
    'Input   ： vt1-vt4 : 四角形の第１、第２、第３、第４３次元頂点座標
    '           zpln   : 図面（図を含む平面）ｚ軸座標
    'Output  ： vcon1 : 四角形と平面の交点１ｘｙ軸座標
    '           vcon2 : 四角形と平面の交点２ｘｙ軸座標
    '           pzmin, pzmax : 頂点のｚ軸座標の最小値、最大値
    '           vt1-vt4 : ｚ成分の最も小さい点から始まるように整列される
    'Return  ： 交点のある辺のビット和（1:1-2, 2:2-3, 4:3-4, 8:4-1）
    '           交点が２つ見つからない場合 0
    '-------------------------------------------------------------------------------------------------
    Private Function ContourRect(ByRef vt1 As VERTEX3D, ByRef vt2 As VERTEX3D, ByRef vt3 As VERTEX3D, ByRef vt4 As VERTEX3D, ByRef vcon1 As VERTEX3D, ByRef vcon2 As VERTEX3D, ByVal zpln As Single, ByRef pzmin As Single, ByRef pzmax As Single) As Integer
        ' The four corners are copied into an array so that they can be indexed cyclically when
        ' the quad is rotated to start at its lowest corner.
        Dim i As Integer
        Dim i0 As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim tc As Single
        Dim tn As Single
        Dim vc As VERTEX3D
        Dim v(3) As VERTEX3D

        v(0) = vt1
        v(1) = vt2
        v(2) = vt3
        v(3) = vt4        '四角形の頂点第１-第４
        i0 = 0
        i1 = 0
        ' Strict comparisons keep the first index on ties, so with equal heights the earliest
        ' corner becomes both the minimum and the maximum.
        For i = 1 To 3         'ｚ成分の最も小さい点と最も大きい点の設定
            If v(i).z < v(i0).z Then
                i0 = i            'ｚ成分の最も小さい点
            End If
            If v(i).z > v(i1).z Then
                i1 = i            'ｚ成分の最も大きい点
            End If
        Next i
        pzmin = v(i0).z
        pzmax = v(i1).z
        ' The corners are rotated, not sorted: the lowest corner moves to vt1 and the others
        ' follow in their original cyclic order, so the edges keep their adjacency and the bit
        ' values below refer to the rotated order.
        vt1 = v(i0)
        vt2 = v(((i0 + 1) Mod 4))
        vt3 = v(((i0 + 2) Mod 4))
        vt4 = v(((i0 + 3) Mod 4))   'ｚ成分の最も小さい点を始めに整列

        ' i2 records whether the first crossing is already stored in vcon1; the second crossing
        ' goes to vcon2 and ends the function.
        i2 = 0
        tc = vt2.z - zpln
        tn = zpln - vt1.z                  '1-2頂点（頂点2のｚ軸座標-平面ｚ軸座標 - 平面ｚ軸座標-頂点1のｚ軸座標 ）
        ' An edge lying wholly in the plane (tc=tn=0) is skipped; its corners are found on the
        ' neighbouring edges.
        ' tc*tn is not negative exactly when zpln lies between the two end heights, ends included,
        ' so a plane through a corner counts for both edges that meet there. Example: z1=0, z2=4,
        ' zpln=1 gives tc=3, tn=1.
        If tc * tn >= 0 AndAlso tc + tn <> 0 Then             '平面が辺をまたいでいる
            ' Linear interpolation weighted by the height gaps: with z1=0, z2=4 and zpln=1 (tc=3,
            ' tn=1), X = (3·X1 + X2)/4, a quarter of the way from vertex 1 to vertex 2, matching
            ' the quarter of the height. The z of vc is not set.
            vc.X = (vt1.X * tc + vt2.X * tn) / (tc + tn)      '交点座標を計算
            vc.Y = (vt1.Y * tc + vt2.Y * tn) / (tc + tn)
            vcon1 = vc
            ContourRect = 1
            i2 = 1
        End If
        tc = vt3.z - zpln
        tn = zpln - vt2.z                    '2-3頂点（頂点3のｚ軸座標-平面ｚ軸座標 - 平面ｚ軸座標-頂点2のｚ軸座標 ）
        If tc * tn >= 0 AndAlso tc + tn <> 0 Then               '平面が辺をまたいでいる
            vc.X = (vt2.X * tc + vt3.X * tn) / (tc + tn)        '交点座標を計算
            vc.Y = (vt2.Y * tc + vt3.Y * tn) / (tc + tn)
            ContourRect = ContourRect Or 2
            ' A second crossing returns at once with both edge bits set, so later edges are not
            ' examined. Example: crossings on edges 1-2 and 2-3 return 1 Or 2 = 3.
            If i2 Then
                vcon2 = vc
                Exit Function
            Else
                vcon1 = vc
                i2 = 1
            End If
        End If
        tc = vt4.z - zpln
        tn = zpln - vt3.z                    '3-4頂点（頂点4のｚ軸座標-平面ｚ軸座標 - 平面ｚ軸座標-頂点3のｚ軸座標 ）
        If tc * tn >= 0 AndAlso tc + tn <> 0 Then               '平面が辺をまたいでいる
            vc.X = (vt3.X * tc + vt4.X * tn) / (tc + tn)        '交点座標を計算
            vc.Y = (vt3.Y * tc + vt4.Y * tn) / (tc + tn)
            ContourRect = ContourRect Or 4
            If i2 Then
                vcon2 = vc
                Exit Function
            Else
                vcon1 = vc
                i2 = 1
            End If
        End If
        ' The closing edge from vertex 4 back to vertex 1 can only supply the second point; if it
        ' is the first crossing found, it is not stored and the function still reaches the zero
        ' return below.
        tc = vt1.z - zpln
        tn = zpln - vt4.z                    '4-1頂点（頂点1のｚ軸座標-平面ｚ軸座標 - 平面ｚ軸座標-頂点4のｚ軸座標 ）
        If tc * tn >= 0 AndAlso tc + tn <> 0 Then               '平面が辺をまたいでいる
            vc.X = (vt4.X * tc + vt1.X * tn) / (tc + tn)        '交点座標を計算
            vc.Y = (vt4.Y * tc + vt1.Y * tn) / (tc + tn)
            ContourRect = ContourRect Or 8
            If i2 Then
                vcon2 = vc
                Exit Function
            End If
        End If
        ' Reached when fewer than two crossings were found, for example when the plane is below
        ' pzmin or above pzmax. The result is reset to 0 even though edge bits and vcon1 may have
        ' been set, so callers must test the return value before using vcon1 or vcon2.
        ContourRect = 0
    End Function

    '-------------------------------------------------------------------------------------------------
    '    条件付き比較
    '      IfLT(a, b, True) は a<b,  IfLT(a, b, False) は b<a
    '      IfLE(a, b, True) は a≦b, IfLE(a, b, False) は b≦a
    '      IfGT(a, b, True) は a>b,  IfGT(a, b, False) は b>a
    '      IfGE(a, b, True) は a≧b, IfGE(a, b, False) は b≧a
    '-------------------------------------------------------------------------------------------------

    Private Function IfLT(ByVal a As Double, ByVal b As Double, ByVal bFlag As Boolean) As Boolean
        ' The flag selects the comparison direction by swapping operands, so one call site can
        ' test against either an ascending or a descending order; the strict and non-strict forms
        ' differ only at equality.
        If bFlag Then Return (a < b) Else Return (b < a)
    End Function
    Private Function IfLE(ByVal a As Double, ByVal b As Double, ByVal bFlag As Boolean) As Boolean
        If bFlag Then Return (a <= b) Else Return (b <= a)
    End Function
    Private Function IfGT(ByVal a As Double, ByVal b As Double, ByVal bFlag As Boolean) As Boolean
        If bFlag Then Return (a > b) Else Return (b > a)
    End Function
    Private Function IfGE(ByVal a As Double, ByVal b As Double, ByVal bFlag As Boolean) As Boolean
        If bFlag Then Return (a >= b) Else Return (b >= a)
    End Function

    ' フォントサイズsz を整数または n+0.5 に丸める
    Public Function RoundFontSize(sz As Single) As Single
        ' Int rounds toward negative infinity, so d is the fractional part in [0, 1) for negative
        ' sizes as well; that keeps the snapping symmetric, as the examples below show.
        Dim d As Single = sz - Int(sz)
        ' Sizes within 0.02 of an integer snap to it, and all others snap to the half, so 12.49
        ' becomes 12.5 and 12.53 becomes 13.
        If d < 0.48F Then
            Return Int(sz)                      ' +300.47 -> +300, -300.53 -> -301
        ElseIf d > 0.52F Then
            Return Int(sz) + 1.0F               ' +300.53 -> +301, -300.47 -> -300
        Else
            Return Int(sz) + 0.5R               ' +300.5 -> +300.5, -300.5 -> -300.5
        End If
    End Function

    Function GetErrorBarStyle(ByRef mm As MfMake) As Integer
        Dim nStyle As Integer, mt As MfMake
        ' Exit Function returns the default 0, which callers read as "not an error-bar group".
        ' Returning early keeps any partly built nStyle from escaping.
        If mm.FigType <> FigTypeConstants.FIG_GROUP Then Exit Function
        If mm.ChildrenCount() = 0 Then Exit Function
        ' Every child must be a line of at most two points, or the whole group is rejected with 0.
        ' Children with fewer than two points are skipped without adding to the style.
        For Each mt In mm.Children
            With mt
                If .FigType <> FigTypeConstants.FIG_LINE Then
                    Exit Function
                ' nStyle collects bits: 1 and 2 are the two single-sided vertical forms, 3 is a
                ' two-sided vertical bar, 4 and 8 are the single-sided horizontal forms, and 12 is
                ' two-sided. Vertical and horizontal bits can both be present.
                ElseIf .DataCount() > 2 Then
                    Exit Function
                ElseIf .DataCount() = 2 Then
                    ' A child whose start and end share an X counts as vertical; a child with
                    ' neither X nor Y equal adds nothing, and neither does an arrow style other
                    ' than both ends or stop at end.
                    If .StartX = .TermX Then
                        '垂直横棒
                        If .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH Then
                            nStyle = nStyle Or &H3
                        ElseIf .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END Then
                            ' The direction of a one-sided vertical bar comes from comparing start
                            ' and end Y, with start above end in Y giving bit 1. Mixed directions
                            ' among the children OR together to 3.
                            If .StartY > .TermY Then nStyle = nStyle Or &H1 Else nStyle = nStyle Or &H2
                        End If
                    ElseIf .StartY = .TermY Then
                        '水平横棒
                        If .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH Then
                            nStyle = nStyle Or &HC
                        ElseIf .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END Then
                            If .StartX > .TermX Then nStyle = nStyle Or &H4 Else nStyle = nStyle Or &H8
                        End If
                    End If
                End If
            End With
        Next
        ' Because bits are ORed, the result reports the union of the children's forms rather than
        ' a single agreed style.
        GetErrorBarStyle = nStyle
    End Function

    Function GetErrorBarSize(ByRef mm As MfMake) As Single
        Dim mt As MfMake
        ' The same group and child checks as in GetErrorBarStyle apply. The first two-point line
        ' supplies the value, and a failed check or a group with no two-point child returns 0.
        If mm.FigType <> FigTypeConstants.FIG_GROUP Then Exit Function
        If mm.ChildrenCount() = 0 Then Exit Function
        For Each mt In mm.Children
            With mt
                If .FigType <> FigTypeConstants.FIG_LINE Then
                    Exit Function
                ElseIf .DataCount() > 2 Then
                    Exit Function
                ElseIf .DataCount() = 2 Then
                    ' Only the first two-point child is consulted; the other bars are assumed to
                    ' share its arrow length.
                    Return .ArrowLength
                End If
            End With
        Next
    End Function

    Function GetErrorBarLWidth(ByRef mm As MfMake) As Single
        Dim mt As MfMake
        ' The same scan as GetErrorBarSize, returning the line width of the first two-point child,
        ' or 0.
        If mm.FigType <> FigTypeConstants.FIG_GROUP Then Exit Function
        If mm.ChildrenCount() = 0 Then Exit Function
        For Each mt In mm.Children
            With mt
                If .FigType <> FigTypeConstants.FIG_LINE Then
                    Exit Function
                ElseIf .DataCount() > 2 Then
                    Exit Function
                ElseIf .DataCount() = 2 Then
                    Return .LineWidth
                End If
            End With
        Next
    End Function

    Function GetErrorBarLColor(mm As MfMake) As Integer
        Dim mt As MfMake
        ' The same scan, returning the line colour of the first two-point child. A rejected group
        ' also returns 0, which reads as black.
        If mm.FigType <> FigTypeConstants.FIG_GROUP Then Exit Function
        If mm.ChildrenCount() = 0 Then Exit Function
        For Each mt In mm.Children
            With mt
                If .FigType <> FigTypeConstants.FIG_LINE Then
                    Exit Function
                ElseIf .DataCount() > 2 Then
                    Exit Function
                ElseIf .DataCount() = 2 Then
                    Return .LineColor
                End If
            End With
        Next
    End Function

    Sub ChangeErrorBarSize(ByRef mm As MfMake, vNewSize As Single)
        Dim mt As MfMake
        If mm.FigType <> FigTypeConstants.FIG_GROUP Then Exit Sub
        ' Unlike the getters, this changes every child with exactly two points, without checking
        ' the child's figure type and even when the group is empty.
        For Each mt In mm.Children
            If mt.DataCount() = 2 Then
                mt.ArrowLength = vNewSize
            End If
        Next
    End Sub

    Sub ChangeErrorBarStyle(ByRef mm As MfMake, nNewStyle As Integer)
        Dim nStyleY0 As Integer
        Dim nSubStyleY0 As Integer, nSubStyleY1 As Integer, nSubStyleX0 As Integer, nSubStyleX1 As Integer
        Dim v1 As Single, mt As MfMake
        If mm.FigType <> FigTypeConstants.FIG_GROUP Then Exit Sub
        ' Style 0 means no bars, so a request for 0 changes nothing. A group whose current style
        ' is 0 or already equals the request also returns without edits.
        If nNewStyle = 0 Then Exit Sub
        nStyleY0 = GetErrorBarStyle(mm)
        If (nStyleY0 = 0) Or (nStyleY0 = nNewStyle) Then Exit Sub
        ' The style splits into a vertical part (bits 1, 2, 3) and a horizontal part (bits 4, 8,
        ' 12), and each part is converted independently. Pairs not listed below, such as a
        ' vertical part going from 0 to 3 or from 1 to 0, leave those bars as they are.
        nSubStyleY0 = (nStyleY0 And &H3)
        nSubStyleX0 = (nStyleY0 And &HC)
        nSubStyleY1 = (nNewStyle And &H3)
        nSubStyleX1 = (nNewStyle And &HC)

        If nSubStyleY0 Then
            If ((nSubStyleY0 = 1) And (nSubStyleY1 = 2)) Or ((nSubStyleY0 = 2) And (nSubStyleY1 = 1)) Then
                For Each mt In mm.Children
                    With mt
                        If .DataCount() = 2 Then
                            If .DataX(0) = .DataX(1) Then
                                ' Changing between 1 and 2 reflects the end point through the
                                ' start point. Example: DataY(0)=5, DataY(1)=8 gives DataY(1)=2;
                                ' the bar keeps its length and start but points the other way.
                                .DataY(1) = 2 * .DataY(0) - .DataY(1)
                                .CalcPoints(False)
                            End If
                        End If
                    End With
                Next
            ElseIf ((nSubStyleY0 = 1) And (nSubStyleY1 = 3)) Or ((nSubStyleY0 = 2) And (nSubStyleY1 = 3)) Then
                For Each mt In mm.Children
                    With mt
                        If .DataCount() = 2 Then
                            If .DataX(0) = .DataX(1) Then
                                ' Changing from one-sided to two-sided reflects the start instead:
                                ' 5 and 8 become 2 and 8, so the old start 5 becomes the centre of
                                ' a bar spanning both sides. The arrow style then marks both ends.
                                .DataY(0) = 2 * .DataY(0) - .DataY(1)
                                .CalcPoints(False)
                                .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
                            End If
                        End If
                    End With
                Next
            ElseIf ((nSubStyleY0 = 3) And (nSubStyleY1 = 1)) Then
                For Each mt In mm.Children
                    With mt
                        If .DataCount() = 2 Then
                            If .DataX(0) = .DataX(1) Then
                                ' Before halving, the points are ordered so that DataY(0) holds
                                ' the larger value. The midpoint then becomes the new start, and
                                ' the end keeps the smaller value.
                                If .DataY(1) > .DataY(0) Then
                                    v1 = .DataY(1)
                                    .DataY(1) = .DataY(0)
                                    .DataY(0) = v1
                                End If
                                ' Example: 2 and 8 are ordered to 8 and 2, then the start becomes
                                ' 5, leaving a one-sided bar from 5 to 2, half the original span.
                                .DataY(0) = 0.5 * (.DataY(0) + .DataY(1))
                                .CalcPoints(False)
                                .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
                            End If
                        End If
                    End With
                Next
            ElseIf ((nSubStyleY0 = 3) And (nSubStyleY1 = 2)) Then
                For Each mt In mm.Children
                    With mt
                        If .DataCount() = 2 Then
                            If .DataX(0) = .DataX(1) Then
                                ' This is the mirror of the case above: the points are ordered so
                                ' that DataY(0) is the smaller value. Then 2 and 8 become a start
                                ' of 5 and an end of 8.
                                If .DataY(1) < .DataY(0) Then
                                    v1 = .DataY(1)
                                    .DataY(1) = .DataY(0)
                                    .DataY(0) = v1
                                End If
                                .DataY(0) = 0.5 * (.DataY(0) + .DataY(1))
                                .CalcPoints(False)
                                .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
                            End If
                        End If
                    End With
                Next
            End If
        End If

        ' Horizontal bars repeat the vertical rules with X and Y exchanged; a child counts as
        ' horizontal when both of its points share a Y.
        If nSubStyleX0 Then
            If ((nSubStyleX0 = 4) And (nSubStyleX1 = 8)) Or ((nSubStyleX0 = 8) And (nSubStyleX1 = 4)) Then
                For Each mt In mm.Children
                    With mt
                        If .DataCount() = 2 Then
                            If .DataY(0) = .DataY(1) Then
                                ' Changing between 4 and 8 reflects the end X through the start X:
                                ' 5 and 8 become 5 and 2.
                                .DataX(1) = 2 * .DataX(0) - .DataX(1)
                                .CalcPoints(False)
                            End If
                        End If
                    End With
                Next
            ElseIf ((nSubStyleX0 = 4) And (nSubStyleX1 = 12)) Or ((nSubStyleX0 = 8) And (nSubStyleX1 = 12)) Then
                For Each mt In mm.Children
                    With mt
                        If .DataCount() = 2 Then
                            If .DataY(0) = .DataY(1) Then
                                ' Changing from 4 or 8 to 12 reflects the start X, so the old
                                ' start becomes the centre: 5 and 8 become 2 and 8.
                                .DataX(0) = 2 * .DataX(0) - .DataX(1)
                                .CalcPoints(False)
                                .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
                            End If
                        End If
                    End With
                Next
            ElseIf ((nSubStyleX0 = 12) And (nSubStyleX1 = 8)) Then
                For Each mt In mm.Children
                    With mt
                        If .DataCount() = 2 Then
                            If .DataY(0) = .DataY(1) Then
                                ' For 12 to 8, the points are ordered so that DataX(1) is the
                                ' larger value; the start moves to the midpoint and the end keeps
                                ' the larger X, so 2 and 8 become 5 and 8.
                                If .DataX(1) < .DataX(0) Then
                                    v1 = .DataX(1)
                                    .DataX(1) = .DataX(0)
                                    .DataX(0) = v1
                                End If
                                .DataX(0) = 0.5 * (.DataX(0) + .DataX(1))
                                .CalcPoints(False)
                                .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
                            End If
                        End If
                    End With
                Next
            ElseIf ((nSubStyleX0 = 12) And (nSubStyleX1 = 4)) Then
                For Each mt In mm.Children
                    With mt
                        If .DataCount() = 2 Then
                            If .DataY(0) = .DataY(1) Then
                                ' For 12 to 4, the order is reversed so that the end keeps the
                                ' smaller X: 2 and 8 become 5 and 2.
                                If .DataX(1) > .DataX(0) Then
                                    v1 = .DataX(1)
                                    .DataX(1) = .DataX(0)
                                    .DataX(0) = v1
                                End If
                                .DataX(0) = 0.5 * (.DataX(0) + .DataX(1))
                                .CalcPoints(False)
                                .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_STOP_END
                            End If
                        End If
                    End With
                Next
            End If
        End If
    End Sub

    Public Function LimitAngle(a As Single) As Single
        ' The angle is normalised to [0, 360) by whole turns: -30 gives 330 and 725 gives 5. Each
        ' loop pass removes one turn, so very large magnitudes take many passes.
        While a < 0
            a += 360.0F
        End While
        While a >= 360
            a -= 360.0F
        End While
        Return a
    End Function

    Public Function Narrow(s As String) As String
        ' 全角→半角, 前後の空白削除
        Return Trim(StrConv(s, VbStrConv.Narrow))
    End Function

    '-------------------------------------------------------------------------------------------------
    '    注意メッセージ（チェックされた後は表示しない）
    '-------------------------------------------------------------------------------------------------
    Private bNoConfTableFormat As Boolean
    Private bNoConfPitch As Boolean
    Private bNoConfTableIgnored As Boolean
    Private bNoConfStringAlone As Boolean
    Private bNoConfSWBorder As Boolean
    Private bNoConfLineStyle As Boolean
    ''' <summary>
    ''' Each alert shows its message only while its flag is False. The flag takes the dialog's check
    ''' box state after GMsgBox returns, so ticking the box suppresses that message for as long as
    ''' these module fields live, and each message has its own flag.
    ''' </summary>
    Public Sub AlertTable(s As String)
        If bNoConfTableFormat = False Then
            ' The help topic and the feedback option are set on frmMsgBox before GMsgBox is
            ' called, because they configure the dialog that the call shows.
            frmMsgBox.SetHtmlHelp("tooltable#format")
            frmMsgBox.SetFeedback()
            GMsgBox("テーブルオブジェクトの" & s & "を変更するには、テーブルオブジェクトをダブルクリックして<Blue>[テーブルの編集]</Col>ウィンドウを開き、<Blue>[書式]</Col>メニューの<Blue>[テーブルの様式]</Col>を実行してください。", vbInformation, "", Nothing, 0)
            bNoConfTableFormat = frmMsgBox.Checked()
        End If
    End Sub
    Public Sub AlertPitch()
        If bNoConfPitch = False Then
            frmMsgBox.SetFeedback()
            GMsgBox("線幅が" & "0のオブジェクトでは、点線のピッチは変更できません。<BR>点線のピッチを有効にするには、線幅に" & "0" & "よりも大きい値を設定してください。", vbInformation, "", Nothing, 0)
            bNoConfPitch = frmMsgBox.Checked()
        End If
    End Sub
    Public Sub AlertTable2(s As String)
        If bNoConfTableIgnored = False Then
            frmMsgBox.SetFeedback()
            GMsgBox("テーブルオブジェクトでは、" & s & "は無視されます。", vbInformation, "", Nothing, 0)
            bNoConfTableIgnored = frmMsgBox.Checked
        End If
    End Sub
    Public Sub AlertStringAlone(s As String)
        If bNoConfStringAlone = False Then
            frmMsgBox.SetFeedback()
            GMsgBox("図形の種類が<Blue>[文字列のみ]</Col>に設定されている基本図形オブジェクトでは、" & s & "は無視されます。", vbInformation, "", Nothing, 0)
            bNoConfStringAlone = frmMsgBox.Checked
        End If
    End Sub
    Public Sub AlertSWBorder()
        If bNoConfSWBorder = False Then
            frmMsgBox.SetFeedback()
            GMsgBox("<Blue>[設定]</Col>メニューの<Blue>[メタファイルのオプション]→[拡張スタイルで点線を描く]</Col>がチェックされていません。<BR>輪郭線に拡張スタイルを許すときは、<Blue>[拡張スタイルで点線を描く]</Col>をチェックしてください。", vbOKOnly, "", Nothing, 0)
            bNoConfSWBorder = frmMsgBox.Checked
        End If
    End Sub
    Public Sub AlertLineStyle()
        If bNoConfLineStyle = False Then
            frmMsgBox.SetFeedback()
            GMsgBox("<Blue>[設定]</Col>メニューの<Blue>[メタファイルのオプション]→[拡張スタイルで点線を描く]</Col>がチェックされていません。<BR>線の太さが1よりも大きいときに、点線などのスタイルを有効にするには、<Blue>[拡張スタイルで点線を描く]</Col>をチェックしてください。", vbOKOnly, "", Nothing, 0)
            bNoConfLineStyle = frmMsgBox.Checked
        End If
    End Sub

    '-------------------------------------------------------------------------------------------------
    '色を整数値に変換
    '   <関数>
    '      Function ColorByName(s As String) As Integer   ' 色の名前を整数値に変換
    '      Function ColorText(c As Integer) As String     ' 色の整数値をカンマ区切りの文字列に.
    '      Function ColorToName(c As Integer) As String   ' 整数値を色の名前に変換
    '-------------------------------------------------------------------------------------------------
    Public Function ColorByName(s As String) As Integer
        ' Text with a comma is treated as a component list and handed to ToColor, so names are
        ' checked only for comma-free input.
        If VB.InStr(s, ",") > 0 Then
            Return ToColor(s)
        End If
        ' The "COL0X" prefix is matched case-insensitively, and the hex digits after its five
        ' characters are parsed. For example, "col0xFF00" gives &HFF00 = 65280, the form that
        ' ColorToName writes for unnamed colours.
        If UCase(s) Like "COL0X*" Then
            Return CInt(Val("&H" & Mid(s, 6) & "&"))
        End If
        ' Values use the layout of the RGB function, with red in the low byte and blue in the high
        ' byte, which is why "BLUE" is &HFF0000.
        Select Case UCase(s)
            Case "RED" : Return &HFF                    ' 255
            Case "GREEN" : Return &H8000                ' 32768
            Case "BLUE" : Return &HFF0000               ' 16711680
            Case "GRAY" : Return RGB(128, 128, 128)     ' 8421504
            Case "YELLOW" : Return &HFFFF               ' 65535
            Case "CYAN" : Return &HFFFF00               ' 16776960
            Case "MAGENTA" : Return &HFF00FF            ' 16711935
            Case "WHITE" : Return &HFFFFFF              ' 16777215
            Case "LGRAY" : Return RGB(192, 192, 192)    ' 12632256
            Case "DGRAY" : Return RGB(64, 64, 64)       ' 4210752
            Case "LGREEN" : Return RGB(0, 255, 0)       ' 65280
            ' Unknown names, including "BLACK", return 0, which is black.
            Case Else : Return 0
        End Select
    End Function

    Public Function ColorText(c As Integer, Optional sDelim As String = ",") As String    ' 色の整数値を区切り文字で区切った文字列に変換
        ' The channels are split from the low byte up. Example: &HFF8000 gives r=0, g=128 and
        ' b=255, so the text is "0,128,255". Bits above the blue byte are ignored.
        Dim r As Integer = (c And &HFF)
        Dim g As Integer = (c And &HFF00&) \ &H100&
        Dim b As Integer = (c And &HFF0000) \ &H10000
        Return r & sDelim & g & sDelim & b
    End Function

    Public Function ColorToName(c As Integer) As String   ' 整数値を色の名前に変換
        ' The cases mirror ColorByName, so a named colour converts back to the same integer, and 0
        ' maps to "BLACK".
        Select Case c
            Case 0 : Return "BLACK"
            Case &HFF : Return "RED"                  ' 255
            Case &H8000 : Return "GREEN"              ' 32768
            Case &HFF0000 : Return "BLUE"             ' 16711680
            Case RGB(128, 128, 128) : Return "GRAY"   ' 8421504
            Case &HFFFF : Return "YELLOW"             ' 65535
            Case &HFFFF00 : Return "CYAN"             ' 16776960
            Case &HFF00FF : Return "MAGENTA"          ' 16711935
            Case &HFFFFFF : Return "WHITE"            ' 16777215
            Case RGB(192, 192, 192) : Return "LGRAY"  ' 12632256
            Case RGB(64, 64, 64) : Return "DGRAY"     ' 4210752
            Case &HFF00 : Return "LGREEN"             ' 65280
            ' Any other value becomes "COL0X" plus its hex digits, which ColorByName parses back
            ' to the same value.
            Case Else : Return "COL0X" & Hex(c)
        End Select
    End Function

    ''' <summary>
    ''' Each swap exchanges two variables in place through ByRef, with one routine per type.
    ''' </summary>
    Sub DSwap(ByRef a As Double, ByRef b As Double)
        Dim v As Double
        v = a
        a = b
        b = v
    End Sub

    Sub FSwap(ByRef a As Single, ByRef b As Single)
        Dim v As Single
        v = a
        a = b
        b = v
    End Sub

    Sub ISwap(ByRef a As Short, ByRef b As Short)
        Dim v As Short
        v = a
        a = b
        b = v
    End Sub

    Sub LSwap(ByRef a As Integer, ByRef b As Integer)
        Dim v As Integer
        v = a
        a = b
        b = v
    End Sub

    Sub SSwap(ByRef a As String, ByRef b As String)
        Dim v As String
        v = a
        a = b
        b = v
    End Sub

    Sub BSwap(ByRef a As Boolean, ByRef b As Boolean)
        Dim v As Boolean
        v = a
        a = b
        b = v
    End Sub

    ''' <summary>
    ''' These fields cache the last two colours and their channels between ColorInterp calls,
    ''' together with the working values. They start at 0, which matches black's channels, so a
    ''' first call with colour 0 is already correct.
    ''' </summary>
    Dim interpCol1 As Integer, interpCol2 As Integer
    Dim interpR1 As Integer, interpG1 As Integer, interpB1 As Integer
    Dim interpR2 As Integer, interpG2 As Integer, interpB2 As Integer
    Dim interpR As Integer, interpG As Integer, interpB As Integer
    Dim interpOneMinusT As Double, interpT As Double, interpPos As Double, interpSpan As Double
    Public Function ColorInterp(Col1 As Integer, Col2 As Integer, i0 As Integer, i1 As Integer, i As Integer, Optional nMode As GradationConstants = GradationConstants.Linear) As Integer
        ' The channels are recomputed only when a colour differs from the cached one, which saves
        ' work when a gradient calls this many times with the same end colours.
        If interpCol1 <> Col1 Then
            interpCol1 = Col1
            interpR1 = interpCol1 And &HFF
            interpG1 = (interpCol1 And &HFF00&) \ &H100&
            interpB1 = (interpCol1 And &HFF0000) \ &H10000
        End If
        If interpCol2 <> Col2 Then
            interpCol2 = Col2
            interpR2 = interpCol2 And &HFF
            interpG2 = (interpCol2 And &HFF00&) \ &H100&
            interpB2 = (interpCol2 And &HFF0000) \ &H10000
        End If
        interpSpan = i1 - i0
        interpPos = i - i0
        ' t is the fraction of the way from i0 to i1; i0=0, i1=10, i=5 gives 0.5. When i equals
        ' i0, t is 0 without dividing, so i0 = i1 = i yields Col1.
        If interpPos = 0 Then interpT = 0 Else interpT = interpPos / interpSpan
        If nMode = GradationConstants.NonLinear1 Then
            ' NonLinear1 applies a cosine ease that starts and ends slowly: t=0.25 becomes 0.5·(1
            ' − cos(π/4)) ≈ 0.146. The ends 0 and 1 are left as they are.
            If 0 < interpT AndAlso interpT < 1 Then interpT = 0.5 * (1 - Math.Cos(interpT * C_PI))
        ElseIf nMode = GradationConstants.NonLinear2 Then
            If 0 < interpT AndAlso interpT < 1 Then
                interpT = 1 - 2 * interpT
                ' NonLinear2 maps u = 1 − 2t through an arctangent: t=0.25 gives u=0.5 and 0.5 −
                ' atan(0.5/0.75)/π ≈ 0.313. Inside (0, 1), |u| < 1 keeps the denominator positive,
                ' and t=0.5 stays 0.5.
                interpT = 0.5 - Math.Atan(interpT / (1 - interpT * interpT)) / (C_PI)
            End If
        End If
        ' Clamping holds the blend between the two colours when i lies outside i0..i1.
        If interpT < 0 Then interpT = 0
        If interpT > 1 Then interpT = 1
        interpOneMinusT = 1 - interpT
        ' Each channel is a weighted mean stored into an Integer, which rounds halves to even. Red
        ' &HFF to blue &HFF0000 at t=0.5 gives R=127.5 → 128 and B=128, so the result is RGB(128,
        ' 0, 128).
        interpR = interpOneMinusT * interpR1 + interpT * interpR2
        interpG = interpOneMinusT * interpG1 + interpT * interpG2
        interpB = interpOneMinusT * interpB1 + interpT * interpB2
        Return RGB(interpR, interpG, interpB)
    End Function
End Module
