' Builds a Japanese display label for a figure, trims or extends its vertex polyline against a GDI
' region, applies affine transforms, and answers shape queries used when splitting, matching or
' resampling figures. Most geometry methods edit the shared vertex arrays dx/dy and the count dn,
' then call CalcPoints so derived data follows the new points. FreeTransform, TrimByRegion and
' CalcPointsAll also act on the figure's MfPrev/MfNext chain, and several predicates walk Children
' or the MfParent chain. The label logic reads only FigType, FundType, children and a few flags,
' and changes no state.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class MfMake
	
	
	
	
	''' <summary>
	''' Picks a base label from FigType and FundType, refines plain groups by checking whether all
	''' children share one type, then appends suffixes for clipping, empty groups, the object name
	''' and hidden state.
	''' </summary>
	Public Overloads Function GetNameJ() As String
		Dim typ1 As modMain.FigTypeConstants
		Dim str2 As String
		Dim same As Boolean
		Dim diff As Boolean
		' Any runtime error jumps to L25, so the caller gets whatever label had been built by
		' then, at least the empty string.
		On Error GoTo L25
		
		GetNameJ = ""
		With Me
			Select Case .FigType
				Case modMain.FigTypeConstants.FIG_POINTER
					GetNameJ = ""
				Case modMain.FigTypeConstants.FIG_LINE
					' A two-point line gets the plain label; with dn = 5 the result is "直線:頂点数5".
					If dn > 2 Then
						GetNameJ = "直線:頂点数" & dn
					Else
						GetNameJ = "直線"
					End If
				Case modMain.FigTypeConstants.FIG_CURVE
					GetNameJ = "曲線:頂点数" & dn
					
				Case modMain.FigTypeConstants.FIG_FUNDAMENTAL
                    Select Case .FundType
                        Case "table"
                            GetNameJ = "テーブル"
                        Case "rectarea"
                            GetNameJ = "領域指定"
                        Case "pagearea"
                            GetNameJ = "ページ [" & .PageName & "]"
                        Case Else
                            If VB.Len(.Caption) <> 0 Then
                                GetNameJ = "基本図形(文字列)"
                            ElseIf VB.Len(.PictureName) <> 0 Then 
                                GetNameJ = "基本図形(ピクチャー)"
                            Else 
                                GetNameJ = "基本図形"
                            End If
                    End Select
				Case modMain.FigTypeConstants.FIG_FUNC1
					GetNameJ = "関数1"
				Case modMain.FigTypeConstants.FIG_FUNC2
					GetNameJ = "関数2"
				Case modMain.FigTypeConstants.FIG_GROUP
					Select Case .FundType
						Case "bargraph"
							GetNameJ = "棒グラフ"
						Case "bunpu"
							GetNameJ = "分布グラフ"
						Case "axis"
							GetNameJ = "座標軸"
						Case "parenthesis"
							GetNameJ = "括弧"
						Case "threed"
							GetNameJ = "3Dプロット"
						Case "implicit"
							GetNameJ = "陰関数"
                        Case "draw"
                            GetNameJ = "コマンドプロット"
                        Case Else
							' グループの中身を見て決定する
							
							Dim its As MfMake
							
							' same works as a "first child seen" flag: the first child's FigType
							' and FundType become the reference, and diff is raised at the first
							' child that differs in either. With no children diff stays False.
							same = False
							With Me.Children
								For	Each its In Children
									If Not same Then
										typ1 = its.FigType
										str2 = its.FundType
										same = True
									Else
										If its.FigType <> typ1 Then
											diff = True
											Exit For
										End If
										If its.FundType <> str2 Then
											diff = True
											Exit For
										End If
									End If
								Next its
							End With
							
							If diff Then
								GetNameJ = "グループ"
							Else
								Select Case typ1
									Case modMain.FigTypeConstants.FIG_LINE
										'データ数が最小の頂点数、最大の頂点数を決定する
										Dim nMin, nMax As Integer
										Dim n As Integer
										' Children is indexed from 1 here; the first child's
										' DataCount seeds both the minimum and the maximum before
										' the scan.
										nMin = Me.Children.Item(1).DataCount
										nMax = nMin
										For	Each its In Children
											n = its.DataCount
											If n < nMin Then
												nMin = n
											End If
											If n > nMax Then
												nMax = n
											End If
										Next its
										' Children with 4, 4 and 4 points give ":頂点数4"; children
										' with 2 and 5 points give ":頂点数2-5"; if every child has
										' two points there is no count suffix.
										If nMin = nMax Then
											If nMin > 2 Then
												GetNameJ = "直線のグループ:頂点数" & nMin
											Else
												GetNameJ = "直線のグループ"
											End If
										Else
											GetNameJ = "直線のグループ:頂点数" & nMin & "-" & nMax
										End If
										
									Case modMain.FigTypeConstants.FIG_CURVE
										'データ数が最小の頂点数、最大の頂点数を決定する
										Dim nMin, nMax As Integer
										Dim n As Integer
										nMin = Me.Children.Item(1).DataCount
										nMax = nMin
										For	Each its In Children
											n = its.DataCount
											If n < nMin Then
												nMin = n
											End If
											If n > nMax Then
												nMax = n
											End If
										Next its
										If nMin = nMax Then
											GetNameJ = "曲線のグループ:頂点数" & nMin
										Else
											GetNameJ = "曲線のグループ:頂点数" & nMin & "-" & nMax
										End If
										
									Case modMain.FigTypeConstants.FIG_FUNDAMENTAL
										GetNameJ = "基本図形のグループ"
									Case modMain.FigTypeConstants.FIG_FUNC1
										GetNameJ = "関数1のグループ"
									Case modMain.FigTypeConstants.FIG_FUNC2
										GetNameJ = "関数2のグループ"
									Case Else
										' Uniform children of any other FigType are named by their
										' shared FundType, with a generic group label as the
										' fallback.
										Select Case str2
											Case "axis"
												GetNameJ = "座標軸のグループ"
											Case "bargraph"
												GetNameJ = "棒グラフのグループ"
											Case "bunpu"
												GetNameJ = "分布グラフのグループ"
											Case "parenthesis"
												GetNameJ = "括弧のグループ"
											Case "threed"
												GetNameJ = "3Dプロットのグループ"
											Case "implicit"
												GetNameJ = "陰関数のグループ"
                                            Case Else
                                                GetNameJ = "グループ"
                                        End Select
                                End Select
                            End If
						
						' The clipping suffix is added only for groups that have no special
						' FundType.
						If AutoRange Then
							GetNameJ = GetNameJ & ", クリッピングあり"
						End If
				End Select
				
				' This check sits inside the group case, so any group with zero children, whatever
				' its FundType, is marked as an error.
				If .ChildrenCount = 0 Then
					GetNameJ = GetNameJ & "(エラー)"
				End If
			End Select
			
			' These two suffixes apply to every figure type, giving for example "直線 [A](非表示)".
			If VB.Len(.ObjectName) <> 0 Then
				GetNameJ = GetNameJ & " [" & .ObjectName & "]"
			End If
			If .Invisible Then
				GetNameJ = GetNameJ & "(非表示)"
			End If
			
		End With
L25: 
	End Function
	
	''' <summary>
	''' Points are scaled by kzoom before each PtInRegion test. If the last vertex is inside hrgn,
	''' the polyline is cut where it first enters the region; otherwise it is cut where it first
	''' leaves. Returns True only when a cut was made.
	''' </summary>
	Public Function TrimByRegion(ByVal hrgn As Integer, ByVal kzoom As Single) As Boolean
		Dim i As Integer
		Dim not_found As Boolean
		Dim xx, yy, s1, s2, s, t As Double
		
		If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
		
        If PtInRegion(hrgn, kzoom * dx(dn - 1), kzoom * dy(dn - 1)) <> 0 Then
            'まだ終点がおさまっている場合
            For i = 1 To dn - 1
                ' Vertex i is the first one from index 1 that lies inside; segment i-1 to i is
                ' bisected, with s2 kept on the inside end and s1 on the outside end.
                If PtInRegion(hrgn, kzoom * dx(i), kzoom * dy(i)) <> 0 Then
                    'あるオブジェクトの頂点の中に hrgn にはいるものを発見
                    '内部まで伸ばす
                    s1 = 0 : s2 = 1
                    Do
                        ' s keeps the previous midpoint, so the loop stops once halving no longer
                        ' changes t in Double precision, leaving xx, yy on the boundary.
                        s = t : t = (s1 + s2) / 2
                        If t = s Then
                            Exit Do
                        End If
                        xx = (1 - t) * dx(i - 1) + (t * dx(i))
                        yy = (1 - t) * dy(i - 1) + (t * dy(i))
                        If PtInRegion(hrgn, kzoom * xx, kzoom * yy) <> 0 Then
                            s2 = t
                        Else
                            s1 = t
                        End If
                    Loop
                    Dim loopContinue As Boolean
                    If dn > 2 Then
                        loopContinue = True
                    Else
                        ' Length is converted to Boolean, so a two-point line is kept only when
                        ' the new end differs from dx(0), dy(0).
                        loopContinue = Length(xx - dx(0), yy - dy(0))
                    End If
                    If loopContinue Then
                        dx(i) = xx
                        dy(i) = yy
                        ' Keeps vertices 0 to i, with i moved onto the boundary; for example dn =
                        ' 5 and i = 2 leave dn = 3.
                        dn = i + 1
                        TrimByRegion = True
                    Else
                        'dn=2の時でベクトルが0の時に
                        'Xなどにするとコントロールポイントに戻ってエラーに
                    End If
                    Exit For
                End If
            Next i
        Else
            '終点がおさまっていない場合
            For i = 1 To dn - 1
                ' In this branch the search is for the first vertex outside, and the bisection
                ' keeps s1 on the inside side.
                If PtInRegion(hrgn, kzoom * dx(i), kzoom * dy(i)) = 0 Then
                    'あるオブジェクトの頂点の中に hrgn にはいっていないものを発見
                    '内部まで伸ばす
                    s1 = 0 : s2 = 1
                    Do
                        s = t : t = (s1 + s2) / 2
                        If t = s Then
                            Exit Do
                        End If
                        xx = (1 - t) * dx(i - 1) + (t * dx(i))
                        yy = (1 - t) * dy(i - 1) + (t * dy(i))
                        If PtInRegion(hrgn, kzoom * xx, kzoom * yy) <> 0 Then
                            ' Raised once any probe lands inside the region; without it the
                            ' segment has no inside point to cut at, and the search moves to the
                            ' next vertex.
                            not_found = True
                            s1 = t
                        Else
                            s2 = t
                        End If
                    Loop
                    If not_found Then
                        dx(i) = xx
                        dy(i) = yy
                        dn = i + 1
                        TrimByRegion = True
                        Exit For
                    End If
                End If
            Next i
        End If

        ' A trimmed figure drops the rest of its chain: both directions of the link to MfNext are
        ' cleared before the points are recomputed.
        If TrimByRegion Then
            '後にデータが無いかもしれない
            '後のデータを破棄
            If MfNext IsNot Nothing Then
                MfNext.MfPrev = Nothing
                MfNext = Nothing
            End If

            CalcPoints(False)
        End If
    End Function
	
	''' <summary>
	''' Works only when the last vertex is inside hrgn. It projects the last segment's direction
	''' about 10000 units past the end, then bisects between the end and that far point to move the
	''' end onto the region boundary. Needs dn of at least 2.
	''' </summary>
	Public Function ExtendByRegion(ByVal hrgn As Integer, ByVal kzoom As Single) As Boolean
		Dim x1, y1, xx, yy, s1, s2, s, t As Double
		
		If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Function
		
        If PtInRegion(hrgn, kzoom * dx(dn - 1), kzoom * dy(dn - 1)) <> 0 Then
            '終点がおさまっている場合
            '外まで伸ばす
            x1 = dx(dn - 1) : y1 = dy(dn - 1)
            If dx(dn - 2) = dx(dn - 1) Then
                ' For a vertical last segment, s1 keeps the end's x and s2 is set to plus or minus
                ' 10000 as the far y, with the sign taken from the segment's direction.
                s1 = dx(dn - 1) : If dy(dn - 1) > dy(dn - 2) Then s2 = 10000.0# Else s2 = -10000.0#
            ElseIf Math.Abs(dx(dn - 1) - dx(dn - 2)) > Math.Abs(dy(dn - 1) - dy(dn - 2)) Then
                If dx(dn - 1) > dx(dn - 2) Then
                    s1 = dx(dn - 1) + 10000.0F
                    ' The step is 10000 along the dominant axis, and the other axis is scaled by
                    ' the slope. With end (0,0) and previous point (-1,-0.5), the far point is
                    ' (10000, 5000).
                    s2 = dy(dn - 1) + 10000.0F * (dy(dn - 1) - dy(dn - 2)) / (dx(dn - 1) - dx(dn - 2))
                Else
                    s1 = dx(dn - 1) - 10000.0F
                    s2 = dy(dn - 1) - 10000.0F * (dy(dn - 1) - dy(dn - 2)) / (dx(dn - 1) - dx(dn - 2))
                End If
            Else
                If dy(dn - 1) > dy(dn - 2) Then
                    s1 = dx(dn - 1) + 10000.0F * (dx(dn - 1) - dx(dn - 2)) / (dy(dn - 1) - dy(dn - 2))
                    s2 = dy(dn - 1) + 10000.0F
                Else
                    s1 = dx(dn - 1) - 10000.0F * (dx(dn - 1) - dx(dn - 2)) / (dy(dn - 1) - dy(dn - 2))
                    s2 = dy(dn - 1) - 10000.0F
                End If
            End If
            ' x1, y1 stay on the inside end and s1, s2 on the far end; s and t are reused to hold
            ' the previous midpoint, and the loop stops when both coordinates stop changing.
            Do
                '内部まで伸ばす
                xx = (s1 + x1) / 2
                yy = (s2 + y1) / 2
                If xx = s And yy = t Then
                    Exit Do
                End If
                s = xx : t = yy
                If PtInRegion(hrgn, kzoom * xx, kzoom * yy) <> 0 Then
                    x1 = xx
                    y1 = yy
                Else
                    s1 = xx
                    s2 = yy
                End If
            Loop
            dx(dn - 1) = xx
            dy(dn - 1) = yy

            CalcPoints(False)
            ExtendByRegion = True
        End If

    End Function
	
	''' <summary>
	''' Walks from MfHead along MfNext and recomputes each element. The loop body runs before the
	''' test, so MfHead must not be Nothing.
	''' </summary>
	Public Sub CalcPointsAll()
        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        Dim m As MfMake = Me.MfHead
        Do
            m.CalcPoints(False)
            m = m.MfNext
        Loop While m IsNot Nothing
    End Sub
	
	''' <summary>
	''' Applies x' = a1*x + b1*y + d1 and y' = a2*x + b2*y + d2 to this figure, its children and its
	''' whole chain. Operated stops re-entry when a neighbour calls back, and it stays True
	''' afterwards, so a later call exits at once until the flag is cleared.
	''' </summary>
	Public Sub FreeTransform(ByVal a1 As Single, ByVal b1 As Single, ByVal d1 As Single, ByVal a2 As Single, ByVal b2 As Single, ByVal d2 As Single)
		Dim i As Integer
		Dim x As Single
		Dim y As Single
		
		Dim mp As MfMake
		Dim xmax, xmin, ymax, ymin As Single
		
		Dim l, m As Single
		
        If Operated Then Exit Sub
        ' The flag is set before the data-source exit, so data sources are marked as visited too.
        Operated = True
        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Sub
        If ChildrenCount() <> 0 Then
            '座標変換する
            For	Each mp In Children
                mp.FreeTransform(a1, b1, d1, a2, b2, d2)
            Next mp
        End If
        For i = 0 To dn - 1
            ' For example a1=1, b1=0, d1=10, a2=0, b2=1, d2=0 moves every vertex 10 units along x.
            x = a1 * dx(i) + b1 * dy(i) + d1
            y = a2 * dx(i) + b2 * dy(i) + d2
            dx(i) = x
            dy(i) = y
        Next i
        Select Case FigType
            Case modMain.FigTypeConstants.FIG_CURVE
                If FundType = "bezier" Then
                    'ベジェ曲線
                    l = StartVecLength * Math.Cos(-StartVector * (Math.PI / 180))
                    m = StartVecLength * Math.Sin(-StartVector * (Math.PI / 180))
                    x = a1 * l + b1 * m
                    y = a2 * l + b2 * m
                    StartVecLength = Math.Sqrt(x * x + y * y)
                    StartVector = -Math.Atan2(y, x) * (180 / Math.PI)

                    l = EndVecLength * Math.Cos(-EndVector * (Math.PI / 180))
                    m = EndVecLength * Math.Sin(-EndVector * (Math.PI / 180))
                    x = a1 * l + b1 * m
                    y = a2 * l + b2 * m
                    EndVecLength = Math.Sqrt(x * x + y * y)
                    EndVector = -Math.Atan2(y, x) * (180 / Math.PI)
                End If
            Case modMain.FigTypeConstants.FIG_GROUP
                'グループの再配置は一切できなくなった
                '全子供のMAXMINを求める
                xmax = -1.0E+33F
                xmin = 1.0E+33F
                ymax = -1.0E+33F
                ymin = 1.0E+33F

                For	Each mp In Children
                    If xmin > mp.MinX Then
                        xmin = mp.MinX
                    End If
                    If xmax < mp.MaxX Then
                        xmax = mp.MaxX
                    End If
                    If ymin > mp.MinY Then
                        ymin = mp.MinY
                    End If
                    If ymax < mp.MaxY Then
                        ymax = mp.MaxY
                    End If
                Next mp
                dx(0) = xmin : dy(0) = ymin
                dx(1) = xmax : dy(1) = ymin
                dx(2) = xmax : dy(2) = ymax
                dx(3) = xmin : dy(3) = ymax
        End Select

        CalcPoints(True)

        ' Each neighbour recurses along the chain in turn; the Operated flag on figures already
        ' visited ends the recursion.
        If MfPrev IsNot Nothing Then MfPrev.FreeTransform(a1, b1, d1, a2, b2, d2)
        If MfNext IsNot Nothing Then MfNext.FreeTransform(a1, b1, d1, a2, b2, d2)
    End Sub
	
	Public Sub SaveSelectedFlag()
        ' m_Selected holds the flag so RestoreSelectedFlag can put it back after selection
        ' changes.
        m_Selected = Selected
    End Sub

    Public Sub RestoreSelectedFlag()
        Selected = m_Selected
    End Sub

    ''' <summary>
    ''' Sets dxmin..dymax to the union of the children's MinX2/MaxX2/MinY2/MaxY2 and writes that box
    ''' into dx/dy. Errors are skipped one statement at a time, and with no children the extremes
    ''' stay at plus or minus 1e33.
    ''' </summary>
    Public Sub GetChildrenRange()
        'Abstractのときだけ意味がある
        On Error Resume Next

        If FigType = modMain.FigTypeConstants.FIG_DATASOURCE Then Exit Sub

        dxmin = 1.0E+33F
        dxmax = -1.0E+33F
        dymin = 1.0E+33F
        dymax = -1.0E+33F

        For Each mp As MfMake In Children
            With mp
                If .MinX2 < dxmin Then dxmin = .MinX2
                If .MaxX2 > dxmax Then dxmax = .MaxX2
                If .MinY2 < dymin Then dymin = .MinY2
                If .MaxY2 > dymax Then dymax = .MaxY2
            End With
        Next mp

        'Abstract特有
        '仮
        If dn = 0 Then ReDim dx(BIN100 - 1), dy(BIN100 - 1) : dn = 4
        dx(0) = dxmin : dy(0) = dymin
        dx(1) = dxmax : dy(1) = dymin
        dx(2) = dxmax : dy(2) = dymax
        dx(3) = dxmin : dy(3) = dymax
        '座標位置
        dx(4) = (dxmin + dxmax) / 2 : dy(4) = dymin
        dx(5) = (dxmin + dxmax) / 2 : dy(5) = dymax
        dx(6) = dxmin : dy(6) = (dymin + dymax) / 2
        dx(7) = dxmax : dy(7) = (dymin + dymax) / 2
    End Sub

    ''' <summary>
    ''' Maps the chooser's index 0, 1 or 2 to Yes (all drawn points), No (vertices only) or Cancel;
    ''' any other index returns the function's default value.
    ''' </summary>
    Private Function CurveOutputMsgBox() As MsgBoxResult
        Select Case modMain.ChooseBox("曲線ﾃﾞｰﾀの出力",
            "曲線オブジェクトの描画点すべてを出力(&A)*",
            "曲線オブジェクトの頂点を出力(&V)",
            "キャンセル#")
            Case 0
                Return MsgBoxResult.Yes
            Case 1
                Return MsgBoxResult.No
            Case 2
                Return MsgBoxResult.Cancel
        End Select
    End Function

    ''' <summary>
    ''' Only string fundamentals qualify; the search climbs MfParent until it finds an "axis"
    ''' ancestor or reaches the top, and returns False otherwise.
    ''' </summary>
    Public Function IsStringInAxis() As Boolean
        If FigType = modMain.FigTypeConstants.FIG_FUNDAMENTAL AndAlso FundType = "string" Then
            Dim m As MfMake
            m = MfParent
            Do While (m IsNot Nothing)
                If m.FundType = "axis" Then
                    Return True
                End If
                m = m.MfParent
            Loop
        End If
    End Function

    ''' <summary>
    ''' Same ancestor walk as IsStringInAxis, looking for a "threed" parent.
    ''' </summary>
    Public Function IsStringIn3DPlot() As Boolean
        If FigType = modMain.FigTypeConstants.FIG_FUNDAMENTAL AndAlso FundType = "string" Then
            Dim m As MfMake
            m = MfParent
            Do While (m IsNot Nothing)
                If m.FundType = "threed" Then
                    Return True
                End If
                m = m.MfParent
            Loop
        End If
    End Function

    ''' <summary>
    ''' Same ancestor walk, looking for a "bargraph" parent.
    ''' </summary>
    Public Function IsStringInBarGraph() As Boolean
        If FigType = modMain.FigTypeConstants.FIG_FUNDAMENTAL AndAlso FundType = "string" Then
            Dim m As MfMake
            m = MfParent
            Do While (m IsNot Nothing)
                If m.FundType = "bargraph" Then
                    Return True
                End If
                m = m.MfParent
            Loop
        End If
    End Function

    Public Function CanDivGuideUpDown() As Boolean
        ' ガイドラインを境に上下に分割できる図形か？
        If IsGroupLine() Then
            '解説２６９
            Return (MaxY - modMain.pubGuideY) * (MinY - modMain.pubGuideY) < 0
        ElseIf (FigType <= modMain.FigTypeConstants.FIG_CURVE) AndAlso (MfPrev Is Nothing And MfNext Is Nothing) Then
            ' The product is negative only when the guide lies strictly between MinY and MaxY.
            ' MinY=2, MaxY=8 and guide 5 give 3 * -3 < 0; a guide at 2 gives 0, so no split.
            ' Single figures qualify only when they are not chained.
            Return (MaxY - modMain.pubGuideY) * (MinY - modMain.pubGuideY) < 0
        End If
    End Function

    Public Function CanDivGuideLeftRight() As Boolean
        ' ガイドラインを境に左右に分割できる図形か？
        If IsGroupLine() Then
            '解説２７０
            Return (MaxX - modMain.pubGuideX) * (MinX - modMain.pubGuideX) < 0
        ElseIf (FigType <= modMain.FigTypeConstants.FIG_CURVE) AndAlso (MfPrev Is Nothing And MfNext Is Nothing) Then
            ' Same strict-between test on the x range against the vertical guide.
            Return (MaxX - modMain.pubGuideX) * (MinX - modMain.pubGuideX) < 0
        End If
    End Function

    Public Function CanSeparateAt(ByVal nIndex As Integer) As Boolean
        ' Only interior vertices 1 to dn-2 can be split points; out-of-range indices return False
        ' without a message.
        If nIndex >= 1 AndAlso nIndex < dn - 1 Then
            ' On a Bezier curve only indices that are multiples of 3 are anchors, so 3 is
            ' accepted, while 4 shows the message and sets the global error flag.
            If FundType = "bezier" AndAlso nIndex Mod 3 > 0 Then
                Call modMain.GMsgBox("ベジェ曲線の制御点では分離できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                modMain.pubErrorOccurred = True
                Return False
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' True for a line whose x values never decrease or never increase; equal neighbours are
    ''' allowed. x = 1,3,2 gives False and 3,3,1 gives True. Other figure types return False.
    ''' </summary>
    Public Function IsMonotonousX() As Boolean
        Dim i As Integer
        Dim b As Boolean, f As Boolean
        If FigType = modMain.FigTypeConstants.FIG_LINE Then
            For i = 0 To dn - 2
                If dx(i + 1) < dx(i) Then
                    f = True
                    Exit For
                End If
            Next i
            If f Then
                f = False
                For i = 0 To dn - 2
                    If dx(i + 1) > dx(i) Then
                        f = True
                        Exit For
                    End If
                Next i
            End If
            If Not f Then
                b = True
            End If

            Return b
        End If
    End Function

    ''' <summary>
    ''' Spaces the vertices evenly across the current x range and keeps each y. With dxmin=0,
    ''' dxmax=10 and dn=5, x becomes 0, 2.5, 5, 7.5, 10.
    ''' </summary>
    Public Sub IsoIntervalX()
        Dim i As Integer
        Dim x1 As Single, x2 As Single
        Dim x3 As Single
        If FigType <> modMain.FigTypeConstants.FIG_DATASOURCE Then
            If dxmin < dxmax Then
                x1 = dxmin
                x2 = dxmax
            Else
                x1 = dxmax
                x2 = dxmin
            End If

            x3 = (x2 - x1) / (dn - 1)
            For i = 0 To dn - 1
                dx(i) = x1 + (i * x3)
            Next i

            CalcPoints(False)
        End If
    End Sub

    ''' <summary>
    ''' Resamples to nNewPoints evenly spaced x values and linearly interpolates y from the old
    ''' points, which are copied first because dx/dy are reallocated. The range comes from
    ''' dxmin/dxmax as they stand on entry.
    ''' </summary>
    Public Sub IsoIntervalX2(ByVal nNewPoints As Integer)
        Dim i As Integer
        Dim x1 As Single, x2 As Single
        Dim x3 As Single
        Dim j As Integer
        If FigType <> modMain.FigTypeConstants.FIG_DATASOURCE Then
            Dim tmpDx((dn + 1) - 1) As Single
            Dim tmpDy((dn + 1) - 1) As Single
            Dim nOldPoints As Integer
            nOldPoints = dn
            'UPGRADE_WARNING: オブジェクト RtlMoveMemory() について詳細を調査してください。
            RtlMoveMemorySS(tmpDx(0), dx(0), 4 * nOldPoints)
            'UPGRADE_WARNING: オブジェクト RtlMoveMemory() について詳細を調査してください。
            RtlMoveMemorySS(tmpDy(0), dy(0), 4 * nOldPoints)
            '再配置
            dn = nNewPoints
            ' Capacity is rounded up to a whole hundred: dn = 250 gives upper bound 299, which is
            ' 300 elements.
            j = 100 * Int(dn / 100) + 99
            ReDim dx(j), dy(j)
            If dxmin < dxmax Then
                x1 = dxmin
                x2 = dxmax
            Else
                x1 = dxmax
                x2 = dxmin
            End If
            x3 = (x2 - x1) / (dn - 1)
            j = 0
            For i = 0 To dn - 1
                dx(i) = x1 + (i * x3)
                ' j advances to the first old point whose x exceeds the new x; j is not reset, so
                ' this search relies on old x values in ascending order.
                Do While j < nOldPoints
                    If tmpDx(j) > dx(i) Then
                        Exit Do
                    End If
                    j = j + 1
                Loop
                If j < nOldPoints Then
                    If j = 0 Then
                        dy(i) = tmpDy(0)
                    Else
                        ' Linear interpolation between old points j-1 and j. With old points (0,0)
                        ' and (10,20) and new x 2.5, j = 1 and y = 5; before the first old point y
                        ' is tmpDy(0), and past the last it is the last y.
                        dy(i) = (tmpDy(j - 1) * (tmpDx(j) - dx(i)) + tmpDy(j) * (dx(i) - tmpDx(j - 1))) / (tmpDx(j) - tmpDx(j - 1))
                    End If
                Else
                    dy(i) = tmpDy(j - 1)
                End If
            Next i

            CalcPoints(False)
        End If
    End Sub

    Public Function PosSizeMatch(ByVal uxmin As Single, ByVal uymin As Single, ByVal uxmax As Single, ByVal uymax As Single, Optional ByVal bMatchOnlyY As Boolean = False) As Boolean
        If bMatchOnlyY Then
            ' Uses a tolerance of 0.0001. In Y-only mode the y extents must match, and the
            ' figure's x range need only lie inside uxmin..uxmax.
            If Math.Abs(uymin - dymin) > 0.0001 Then Return False
            If Math.Abs(uymax - dymax) > 0.0001 Then Return False
            If dxmin < uxmin Then Return False
            If dxmax > uxmax Then Return False
        Else
            If Math.Abs(uxmin - dxmin) > 0.0001 Then Return False
            If Math.Abs(uymin - dymin) > 0.0001 Then Return False
            If Math.Abs(uxmax - dxmax) > 0.0001 Then Return False
            If Math.Abs(uymax - dymax) > 0.0001 Then Return False
        End If
        Return True
    End Function

    Public Function LimitMatch(ByVal limX1 As String, ByVal limY1 As String, ByVal limX2 As String, ByVal limY2 As String, ByVal bLogX As Boolean, ByVal bLogY As Boolean) As Boolean
        ' With ExchangeXY the stored X limits and log flag are compared against the passed Y ones,
        ' and the Y ones against the X ones; limit strings must match exactly.
        If ExchangeXY Then
            If limX1 <> LimY1Str Then Return False
            If limY1 <> LimX1Str Then Return False
            If limX2 <> LimY2Str Then Return False
            If limY2 <> LimX2Str Then Return False
            If LogX <> bLogY Then Return False
            If LogY <> bLogX Then Return False
        Else
            If limX1 <> LimX1Str Then Return False
            If limY1 <> LimY1Str Then Return False
            If limX2 <> LimX2Str Then Return False
            If limY2 <> LimY2Str Then Return False
            If LogX <> bLogX Then Return False
            If LogY <> bLogY Then Return False
        End If
        Return True
    End Function

    Public Function CenterX() As Single
        Return 0.5# * (dxmin + dxmax)
    End Function

    Public Function CenterY() As Single
        Return 0.5# * (dymin + dymax)
    End Function

    Public Function DataMidX(ByVal nIndex As Integer) As Single
        ' Midpoint of segment nIndex to nIndex+1; an index at or past the last vertex returns 0.
        If nIndex < dn - 1 Then
            Return 0.5# * (dx(nIndex) + dx(nIndex + 1))
        End If
    End Function

    Public Function DataMidY(ByVal nIndex As Integer) As Single
        If nIndex < dn - 1 Then
            Return 0.5# * (dy(nIndex) + dy(nIndex + 1))
        End If
    End Function

    Public Function IsGroupLineOrCurve() As Boolean
        Dim m As MfMake
        ' Only plain groups (empty FundType) qualify. A group with no children returns True
        ' because the loop never rejects anything.
        If FigType = modMain.FigTypeConstants.FIG_GROUP AndAlso FundType = "" Then
            For Each m In Children
                Select Case m.FigType
                    Case Is <= modMain.FigTypeConstants.FIG_CURVE
                    Case Else
                        Exit Function
                End Select
            Next m
            Return True
        End If
    End Function

    Public Function IsGroupLineOrCurveOrError() As Boolean
        Dim m As MfMake
        If FigType = modMain.FigTypeConstants.FIG_GROUP AndAlso FundType = "" Then
            For Each m In Children
                ' Like IsGroupLineOrCurve, but children that are error-bar groups are also
                ' accepted.
                If m.FigType <= modMain.FigTypeConstants.FIG_CURVE OrElse m.IsErrorBarGroup Then
                Else
                    Exit Function
                End If
            Next m
            Return True
        End If
    End Function

End Class
