' Evaluates spreadsheet functions for the XSheet control that reduce lists of cells, arrays and
' expressions to one number, or work element by element on arrays. Results come back as strings,
' and error strings from nested evaluation are passed back unchanged. equOneRangeFuncs walks its
' comma-separated arguments and flattens them into one list of numbers. It expands ranges through
' CellEval on the dt grid and arrays through MVal, then applies the statistic or left-to-right
' arithmetic chain chosen by nFuncIndex. equMElPow and equMELFunc load arrays through MVal as a
' value array plus a parallel flag array, broadcast 1-by-1 arguments against larger ones, and
' format the result with MStr. rank2 gives the tie-averaged descending rank of a value within an
' array.
Partial Class XSheet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Collects every numeric value named by the arguments in tt into ta, with the count in _cnt,
    ''' then reduces them according to nFuncIndex. nIndexC and nIndexR are the calling cell, used
    ''' for relative references and the self-reference check. A blank item returns "" at once when
    ''' bExitBlank is set and is otherwise skipped. The Double result is converted to String on
    ''' return.
    ''' </summary>
    Private Function equOneRangeFuncs(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer,
        ByVal nFuncIndex As OneRangeFuncs, ByVal bHasOption As Boolean, ByVal bExitBlank As Boolean) As String
        Dim cc As Integer
        Dim ta() As Double
        Dim ma(,) As Double
        Dim mp(,) As Byte
        Dim ipar As Integer
        Dim _r1 As Integer
        Dim _c1 As Integer
        Dim _r2 As Integer
        Dim _c2 As Integer
        Dim dblBuff As Double
        Dim tv2 As String
        Dim s As String
        Dim _cnt As Integer
        Dim r As Integer
        Dim c As Integer
        Dim v1 As Double
        Dim dblCov As Double
        Dim dblm2 As Double
        Dim dblm3 As Double
        Dim dblm4 As Double
        Dim pdblSkew As Double
        Dim pdblKurt As Double
        ' ============================================================================
        Do
            ' FindComma gives a 1-based position, so the first cc - 1 characters are the current
            ' argument and Substring(cc) is the rest; 0 marks the last argument and ends the loop.
            cc = FindComma(tt)
            If cc Then
                tv2 = tt.Substring(0, cc - 1).Trim()
                tt = tt.Substring(cc).Trim()
            Else
                tv2 = tt
            End If
            ' セル/レンジ?
            If tv2 Like "R*C*:R*C*" Then   ' セル/レンジ   ------------------------
                ' ipar is the 1-based position of the colon, so Substring(0, ipar - 1) is the
                ' first corner and Substring(ipar) the second; "R1C1:R3C2" gives ipar 5.
                ipar = tv2.IndexOf(":", StringComparison.Ordinal) + 1
                ' GetRowColIndex yields True on failure, so both corners must parse to reach the
                ' range body; otherwise PARAM_INVALID is returned.
                If Not (GetRowColIndex(tv2.Substring(0, ipar - 1).Trim(), nIndexC, nIndexR, _c1, _r1) OrElse
                            GetRowColIndex(tv2.Substring(ipar).Trim(), nIndexC, nIndexR, _c2, _r2)) Then
                    ' A product of offsets that is zero or negative means the calling cell lies
                    ' between the two corners on that axis, so the range holds the formula's own
                    ' cell. The test does not depend on corner order, so it can run before the
                    ' swap. Example: caller column 3, range columns 1 to 5, gives (1-3)*(5-3) =
                    ' -4.
                    If (_c1 - nIndexC) * (_c2 - nIndexC) <= 0 AndAlso (_r1 - nIndexR) * (_r2 - nIndexR) <= 0 Then
                        Return PARAM_SELFREF
                    End If
                    ' 座標値小は左上に変更
                    If _r2 < _r1 Then
                        lswap(_r1, _r2)
                    End If
                    If _c2 < _c1 Then
                        lswap(_c1, _c2)
                    End If
                    ' Columns are outer and rows inner, so values enter ta column by column; this
                    ' order only changes the result for fnSub, fnDiv and fnPow.
                    For c = _c1 To _c2
                        For r = _r1 To _r2
                            If Not String.IsNullOrEmpty(dt(c, r)) Then
                                s = CellEval(dt(c, r), c, r, nDepth)
                                ' A result starting with an asterisk is an error from the
                                ' evaluated cell and stops the whole function.
                                If modMain.IsStartWithAsterisk(s) Then _
                                    Return s
                                If Not String.IsNullOrEmpty(s) Then
                                    ' int
                                    If _cnt Mod 100 = 0 Then _
                                            ReDim Preserve ta(_cnt + 99)
                                    ' ta grows in blocks of 100: when _cnt is 0, 100, 200 and so
                                    ' on, ReDim Preserve sets the upper bound to _cnt + 99. The
                                    ' string result is converted to Double on assignment.
                                    ta(_cnt) = s
                                    _cnt += 1
                                ElseIf bExitBlank Then
                                    Return ""
                                End If
                            ElseIf bExitBlank Then
                                Return ""
                            End If
                        Next r
                    Next c
                Else
                    Return PARAM_INVALID
                End If
            ElseIf tv2 Like "M*(*)" OrElse modMain.IsBraced(tv2) Then ' 配列変数?            ------------------------
                ' MVal fills ma with values and mp with per-element flags, and returns a non-empty
                ' string only when it fails.
                s = MVal(tv2, nIndexC, nIndexR, nDepth, ma, mp, False)
                ' < 配列変数チェックのあと、配列値の演算 >
                If Not String.IsNullOrEmpty(s) Then Return s
                ' The first dimension of ma is rows and the second columns; an element whose mp
                ' flag is zero counts as blank.
                _r1 = UBound(ma, 1)
                _c1 = UBound(ma, 2)
                For r = 0 To _r1
                    For c = 0 To _c1
                        If mp(r, c) Then
                            If _cnt Mod 100 = 0 Then _
                                ReDim Preserve ta(_cnt + 99)
                            ta(_cnt) = ma(r, c)
                            _cnt += 1
                        ElseIf bExitBlank Then
                            Return ""
                        End If
                    Next c
                Next r
            Else      '         ------------------------
                ' Any other argument is evaluated as a formula by prefixing "=", so a plain number
                ' or expression contributes one value.
                s = CellEval("=" & tv2, nIndexC, nIndexR, nDepth)
                If modMain.IsStartWithAsterisk(s) Then Return s
                If Not String.IsNullOrEmpty(s) Then
                    ' int
                    If _cnt Mod 100 = 0 Then _
                            ReDim Preserve ta(_cnt + 99)
                    ta(_cnt) = s
                    _cnt += 1
                ElseIf bExitBlank Then
                    Return ""
                End If
            End If
        Loop While cc <> 0

        ' From here on _cnt is at least 1, so every case below may read ta(0). With nothing
        ' collected, the result is PARAM_INVALID or "0", depending on pubReturnInvalid.
        If _cnt = 0 Then
            If pubReturnInvalid Then
                Return PARAM_INVALID
            Else
                Return 0
            End If
        End If
        ' 関数形式   ------------------------
        Select Case nFuncIndex
            Case OneRangeFuncs.fnMean  ' 平均     ---------------------------------------
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                Return dblBuff / _cnt

            Case OneRangeFuncs.fnSum  ' 合計     ---------------------------------------
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                Return dblBuff

            Case OneRangeFuncs.fnMin  ' 最小     ---------------------------------------
                dblBuff = ta(0)
                For r = 0 To _cnt - 1
                    If ta(r) < dblBuff Then _
                            dblBuff = ta(r)
                Next r
                Return dblBuff

            Case OneRangeFuncs.fnMax  ' 最大     ---------------------------------------

                dblBuff = ta(0)
                For r = 0 To _cnt - 1
                    If ta(r) > dblBuff Then _
                            dblBuff = ta(r)
                Next r
                Return dblBuff

            Case OneRangeFuncs.fnSumSq   ' 平方和 --------------------------------------
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r) * ta(r)
                Next r
                Return dblBuff

            Case OneRangeFuncs.fnSumSqDev   ' 偏差平方和 ----------------------------------
                ' 平均
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                dblBuff = dblBuff / _cnt
                ' 偏差平方和
                dblCov = 0.0#
                For r = 0 To _cnt - 1
                    dblCov += (ta(r) - dblBuff) * (ta(r) - dblBuff)
                Next r
                Return dblCov

            Case OneRangeFuncs.fnVar  ' 不偏分散     ---------------------------------------
                ' Sample variance divides by n - 1, so a single value gives DIV_BYZERO. Example:
                ' 2, 4, 6 have mean 4 and squared deviations summing to 8, giving 8 / 2 = 4.
                If _cnt = 1 Then Return DIV_BYZERO
                ' 平均
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                dblBuff = dblBuff / _cnt
                ' 偏差平方和
                dblCov = 0.0#
                For r = 0 To _cnt - 1
                    dblCov += (ta(r) - dblBuff) * (ta(r) - dblBuff)
                Next r
                ' 不偏分散
                Return dblCov / (_cnt - 1)

            Case OneRangeFuncs.fnVarP  ' 標本分散     ---------------------------------------
                ' 平均
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                dblBuff = dblBuff / _cnt
                ' 偏差平方和
                dblCov = 0.0#
                For r = 0 To _cnt - 1
                    dblCov += (ta(r) - dblBuff) * (ta(r) - dblBuff)
                Next r
                ' Population variance divides by n, so the same 2, 4, 6 give 8 / 3.
                Return dblCov / (_cnt)

            Case OneRangeFuncs.fnMeanSq   ' 二乗平均 --------------------------------------
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r) * ta(r)
                Next r
                Return dblBuff / _cnt

            Case OneRangeFuncs.fnMedian  ' 中央値     -------------------------------------
                ' Once QSort has ordered the first _cnt values, an odd count takes the middle
                ' element and an even count averages the two middle ones: _cnt 5 uses index 2, and
                ' _cnt 4 uses indices 2 and 1.
                QSort(ta, _cnt)
                ' _cnt Mod 2 is nonzero, and so True, only for odd counts.
                If _cnt Mod 2 Then
                    Return ta(CInt((_cnt - 1) / 2))
                Else
                    Return (ta(CInt(_cnt / 2)) + ta(CInt(_cnt / 2 - 1))) / 2
                End If

            Case OneRangeFuncs.fnSem  ' 標準誤差     -------------------------------------
                If _cnt = 1 Then Return DIV_BYZERO
                ' 平均
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                dblBuff = dblBuff / _cnt
                ' 偏差平方和
                dblCov = 0.0#
                For r = 0 To _cnt - 1
                    dblCov += (ta(r) - dblBuff) * (ta(r) - dblBuff)
                Next r
                '  SQR(誤差平方和/(n*(n-1))=SQR(不偏分散/n)
                Return Math.Sqrt(dblCov / (_cnt - 1)) / Math.Sqrt(_cnt)

            ' Gives the same sum as fnSum.
            Case OneRangeFuncs.fnAdd  ' 加算 -------------------------------------
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                Return dblBuff

            Case OneRangeFuncs.fnSub  ' 減算 -------------------------------------
                ' fnSub, fnDiv and fnPow fold left from the first value. For 10, 3, 2, fnSub gives
                ' 10-3-2 = 5 and fnDiv gives 10/3/2 ≈ 1.667. fnPow gives (10^3)^2 = 1,000,000, not
                ' 10^(3^2). A single value is returned unchanged.
                dblBuff = ta(0)
                If _cnt > 1 Then
                    For r = 1 To _cnt - 1
                        dblBuff -= ta(r)
                    Next r
                End If
                Return dblBuff

            Case OneRangeFuncs.fnMul  ' 乗算 -------------------------------------
                ' The product starts from 1, so one value returns itself.
                dblBuff = 1.0#
                For r = 0 To _cnt - 1
                    dblBuff *= ta(r)
                Next r
                Return dblBuff

            Case OneRangeFuncs.fnDiv  ' 徐算 -------------------------------------
                dblBuff = ta(0)
                If _cnt > 1 Then
                    For r = 1 To _cnt - 1
                        dblBuff /= ta(r)
                    Next r
                End If
                Return dblBuff

            Case OneRangeFuncs.fnPow  ' べき乗 -------------------------------------
                dblBuff = ta(0)
                If _cnt > 1 Then
                    For r = 1 To _cnt - 1
                        dblBuff ^= ta(r)
                    Next r
                End If
                Return dblBuff

            Case OneRangeFuncs.fnSkew, OneRangeFuncs.fnSkewP  ' 歪度 -------------------------------------
                ' 平均
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                dblBuff = dblBuff / _cnt
                ' 偏差平方和・偏差3乗和
                dblm2 = 0.0#
                dblm3 = 0.0#
                For r = 0 To _cnt - 1
                    v1 = ta(r) - dblBuff
                    dblm2 += v1 * v1
                    dblm3 += v1 * v1 * v1
                Next r
                ' 歪度
                pdblSkew = dblm3 / _cnt / (Math.Sqrt(dblm2 / _cnt) ^ 3)
                If nFuncIndex = OneRangeFuncs.fnSkewP Then
                    Return pdblSkew
                Else
                    ' The sample form scales the population value by sqrt(n(n-1))/(n-2), so it
                    ' needs at least three values; for n = 3 the factor is sqrt(6) ≈ 2.449.
                    If _cnt <= 2 Then Return DIV_BYZERO
                    Return pdblSkew * Math.Sqrt(_cnt * (_cnt - 1)) / (_cnt - 2)
                End If

            Case OneRangeFuncs.fnKurt, OneRangeFuncs.fnKurtP
                ' 尖度 -------------------------------------
                ' 平均
                dblBuff = 0.0#
                For r = 0 To _cnt - 1
                    dblBuff += ta(r)
                Next r
                dblBuff = dblBuff / _cnt
                ' 偏差平方和・偏差4乗和
                dblm2 = 0.0#
                dblm4 = 0.0#
                For r = 0 To _cnt - 1
                    v1 = ta(r) - dblBuff
                    dblm2 += v1 * v1
                    dblm4 += v1 * v1 * v1 * v1
                Next r
                ' Population kurtosis (m4/n)/(m2/n)^2 is not reduced by 3. For 1, 2, 3, 4: m2 = 5
                ' and m4 = 10.25, giving 2.5625 / 1.5625 = 1.64.
                pdblKurt = dblm4 / _cnt / ((dblm2 / _cnt) ^ 2)
                If nFuncIndex = OneRangeFuncs.fnKurtP Then
                    Return pdblKurt
                Else
                    If _cnt <= 3 Then
                        Return DIV_BYZERO
                    Else
                        ' The first term is the bias-corrected excess kurtosis, and adding 3 puts
                        ' it on the same scale as the population value; it needs n of 4 or more.
                        ' For 1, 2, 3, 4: 3/(2*1) * (5*1.64 - 9) = -1.2, plus 3 gives 1.8.
                        Return (_cnt - 1) / ((_cnt - 2) * (_cnt - 3)) * ((_cnt + 1) * pdblKurt - 3 * (_cnt - 1)) + 3
                    End If
                End If
        End Select
        ' Reached only when nFuncIndex matches no case above.
        Return ""
    End Function
    ''' <summary>
    ''' Combines the first array argument with each later argument in turn, using the row methods of
    ''' one shared MElPowState. That state holds both operands, their flag arrays and a scalar v1;
    ''' its m1 and mp1 are what MStr formats as the result.
    ''' </summary>
    Private Function equMElPow(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim cc As Integer
        Dim c2 As Integer
        Dim cp As Integer
        Dim s As String
        Dim s2 As String
        Dim i1 As Integer
        Dim i2 As Integer
        Dim j2 As Integer
        Dim dblTemp As New MElPowState(Nothing)


        ' 検索
        Do
            ' InStrComma2 searches from 1-based position c2 + 1. The previous comma position c2 is
            ' also the 0-based start of the next argument. For "a,b,c": cc = 2 gives "a"; the next
            ' search finds 4, and Substring(2, 1) gives "b".
            cc = InStrComma2(c2 + 1, tt)
            If cc Then
                s = tt.Substring(c2, cc - c2 - 1).Trim()
                c2 = cc
            Else
                ' If the first argument has no comma after it, only one argument was given.
                If cp = 0 Then
                    Return PARAM_LACK
                End If
                s = tt.Substring(c2).Trim()
            End If
            ' 第一引数-------------------
            If cp = 0 Then  ' 第一引数
                s2 = MVal(s, nIndexC, nIndexR, nDepth, dblTemp.m1, dblTemp.mp1, False)
                If Not String.IsNullOrEmpty(s2) Then Return s2
                ' These are upper bounds, so a 1-by-1 array has i1 + j1 = 0. j1 is kept on
                ' dblTemp, while i1 stays local.
                i1 = UBound(dblTemp.m1, 1)
                dblTemp.j1 = UBound(dblTemp.m1, 2)
            Else   ' 第二引数以降
                s2 = MVal(s, nIndexC, nIndexR, nDepth, dblTemp.m2, dblTemp.mp2, False)
                If Not String.IsNullOrEmpty(s2) Then Return s2
                i2 = UBound(dblTemp.m2, 1)
                j2 = UBound(dblTemp.m2, 2)
                ' A scalar first operand must be flagged present. Its value moves to v1, and m1
                ' and mp1 are reallocated zero-filled to the shape of m2. i1 and j1 take that
                ' shape, so later arguments must match it. Parallel.For runs one iteration per
                ' row, 0 to i1.
                If i1 + dblTemp.j1 = 0 Then
                    If dblTemp.mp1(0, 0) = 0 Then Return PARAM_INVALID
                    dblTemp.v1 = dblTemp.m1(0, 0)
                    i1 = i2
                    dblTemp.j1 = j2
                    ReDim dblTemp.m1(i1, dblTemp.j1), dblTemp.mp1(i1, dblTemp.j1)
                    Parallel.For(0, i1 + 1, AddressOf dblTemp.equMElPow_Single_MultiRandC)
                ElseIf i2 + j2 = 0 Then
                    If dblTemp.mp2(0, 0) = 0 Then Return PARAM_INVALID
                    dblTemp.v1 = dblTemp.m2(0, 0)
                    Parallel.For(0, i1 + 1, AddressOf dblTemp.equMElPow_Multi_SingleRandC)
                ElseIf i1 = i2 AndAlso dblTemp.j1 = j2 Then
                    Parallel.For(0, i1 + 1, AddressOf dblTemp.equMElPow_Multi_MultiSameRandC)
                Else
                    Return PARAM_INVALID
                End If
            End If
            ' cp counts the arguments handled, so only the first is loaded into m1 directly.
            cp += 1
        Loop While cc > 0
        Return MStr(dblTemp.m1, dblTemp.mp1)
    End Function

    ''' <summary>
    ''' Applies the function named before the first comma in tt to each element of one to three
    ''' array arguments, building text such as "name(1.5,2)" for Eval. A flag of 1 marks a usable
    ''' number. An Eval error, a nonzero imaginary part, or an element where only some arguments are
    ''' present is flagged DT_TABSTOP. Elements where no argument is present keep their flag.
    ''' </summary>
    Private Function equMELFunc(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim s As String
        Dim s2 As String
        Dim cc As Integer
        Dim c2 As Integer
        Dim ma1(,) As Double
        Dim mp1(,) As Byte
        Dim ma2(,) As Double
        Dim mp2(,) As Byte
        Dim ma3(,) As Double
        Dim mp3(,) As Byte
        Dim i1 As Integer
        Dim j1 As Integer
        Dim i2 As Integer
        Dim j2 As Integer
        Dim i3 As Integer
        Dim j3 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim n1 As Double
        Dim n2 As Double
        Dim n3 As Double
        Dim c As Complex
        Dim s1 As String
        Dim s3 As String
        Dim cp As Integer
        ' The first comma separates the function name from its arguments; without one, PARAM_LACK
        ' is returned.
        cc = InStrComma2(1, tt)
        If cc = 0 Then Return PARAM_LACK
        s3 = tt.Substring(cc).Trim()
        tt = tt.Substring(0, cc - 1).Trim()

        ' s3 first holds all argument text; s1 is always set, and s2 and s3 are split off after a
        ' second and third comma. A further comma in s3 means four or more arguments, giving
        ' PARAM_TOOMANY.
        cp = 1
        s1 = s3
        c2 = InStrComma2(1, s1)
        If c2 > 0 Then
            cp = 2
            s2 = s1.Substring(c2).Trim()
            s1 = s1.Substring(0, c2 - 1).Trim()
            c2 = InStrComma2(1, s2)
            If c2 > 0 Then
                cp = 3
                s3 = s2.Substring(c2).Trim()
                s2 = s2.Substring(0, c2 - 1).Trim()
                If InStrComma2(1, s3) Then Return PARAM_TOOMANY
            End If
        End If


        ' cp is at least 1 here, so the first argument is always loaded.
        If cp >= 1 Then
            s = MVal(s1, nIndexC, nIndexR, nDepth, ma1, mp1, False)
            If Not String.IsNullOrEmpty(s) Then Return s
            i1 = UBound(ma1, 1)
            j1 = UBound(ma1, 2)
        End If
        If cp >= 2 Then
            s = MVal(s2, nIndexC, nIndexR, nDepth, ma2, mp2, False)
            If Not String.IsNullOrEmpty(s) Then Return s
            i2 = UBound(ma2, 1)
            j2 = UBound(ma2, 2)
        End If
        If cp >= 3 Then
            s = MVal(s3, nIndexC, nIndexR, nDepth, ma3, mp3, False)
            If Not String.IsNullOrEmpty(s) Then Return s
            i3 = UBound(ma3, 1)
            j3 = UBound(ma3, 2)
        End If

        Select Case cp
            Case 1
                For i = 0 To i1
                    For j = 0 To j1

                        If mp1(i, j) = 1 Then
                            ' Only elements flagged 1 are evaluated; others keep their value and
                            ' flag. Numbers enter the text through CStr.
                            c = Eval(tt & "(" & CStr(ma1(i, j)) & ")")
                            ma1(i, j) = c.Real
                            ' The real part is stored before the check, so an element flagged
                            ' DT_TABSTOP still holds c.Real.
                            If EvalError() <> 0 OrElse c.Imag <> 0 Then
                                mp1(i, j) = DT_TABSTOP
                            End If
                        End If
                    Next j
                Next i
            Case 2
                ' A one-element second argument is broadcast over the first, but only if it is
                ' flagged present.
                If i2 + j2 = 0 Then
                    If mp2(0, 0) = 0 Then Return PARAM_INVALID
                    n2 = ma2(0, 0)
                    For i = 0 To i1
                        For j = 0 To j1
                            If mp1(i, j) = 1 Then
                                c = Eval(tt & "(" & CStr(ma1(i, j)) & "," & CStr(n2) & ")")
                                ma1(i, j) = c.Real
                                If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                            End If
                        Next j
                    Next i
                ElseIf i1 + j1 = 0 Then
                    ' A one-element first argument makes ma1 and mp1 take the second argument's
                    ' shape. ReDim zeroes them, so elements absent in ma2 stay flagged 0, and
                    ' present ones are set to 1 before the error check.
                    If mp1(0, 0) = 0 Then Return PARAM_INVALID
                    n1 = ma1(0, 0)
                    ReDim ma1(i2, j2), mp1(i2, j2)
                    For i = 0 To i2
                        For j = 0 To j2
                            If mp2(i, j) = 1 Then
                                c = Eval(tt & "(" & CStr(n1) & "," & CStr(ma2(i, j)) & ")")
                                ma1(i, j) = c.Real
                                mp1(i, j) = 1
                                If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                            End If
                        Next j
                    Next i
                ElseIf i1 = i2 AndAlso j1 = j2 Then
                    For i = 0 To i1
                        For j = 0 To j1
                            ' A sum of 2 is taken as both flags being 1. Any other nonzero sum
                            ' marks the element DT_TABSTOP, because only one side holds a number.
                            If mp1(i, j) + mp2(i, j) = 2 Then
                                c = Eval(tt & "(" & CStr(ma1(i, j)) & "," & CStr(ma2(i, j)) & ")")
                                ma1(i, j) = c.Real
                                If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                            ElseIf mp1(i, j) + mp2(i, j) > 0 Then
                                mp1(i, j) = DT_TABSTOP
                            End If
                        Next j
                    Next i
                Else
                    Return PARAM_INVALID
                End If
            Case 3
                ' With three arguments, each one-element argument is read once into n1, n2 or n3,
                ' and the remaining arrays must share one shape. The third is tested first, then
                ' the second, then the first.
                If i3 + j3 = 0 Then
                    If mp3(0, 0) = 0 Then Return PARAM_INVALID
                    n3 = ma3(0, 0)
                    If i2 + j2 = 0 Then
                        If mp2(0, 0) = 0 Then Return PARAM_INVALID
                        n2 = ma2(0, 0)
                        For i = 0 To i1
                            For j = 0 To j1
                                If mp1(i, j) = 1 Then
                                    c = Eval(tt & "(" & CStr(ma1(i, j)) & "," & CStr(n2) & "," & CStr(n3) & ")")
                                    ma1(i, j) = c.Real
                                    If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                                End If
                            Next j
                        Next i
                    ElseIf i1 + j1 = 0 Then
                        If mp1(0, 0) = 0 Then Return PARAM_INVALID
                        n1 = ma1(0, 0)
                        ReDim ma1(i2, j2), mp1(i2, j2)
                        For i = 0 To i2
                            For j = 0 To j2
                                If mp2(i, j) = 1 Then
                                    c = Eval(tt & "(" & CStr(n1) & "," & CStr(ma2(i, j)) & "," & CStr(n3) & ")")
                                    ma1(i, j) = c.Real
                                    mp1(i, j) = 1
                                    If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                                End If
                            Next j
                        Next i
                    ElseIf i1 = i2 AndAlso j1 = j2 Then
                        For i = 0 To i1
                            For j = 0 To j1
                                If mp1(i, j) + mp2(i, j) = 2 Then
                                    c = Eval(tt & "(" & CStr(ma1(i, j)) & "," & CStr(ma2(i, j)) & "," & CStr(n3) & ")")
                                    ma1(i, j) = c.Real
                                    If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                                ElseIf mp1(i, j) + mp2(i, j) > 0 Then
                                    mp1(i, j) = DT_TABSTOP
                                End If
                            Next j
                        Next i
                    Else
                        Return PARAM_INVALID
                    End If
                ElseIf i2 + j2 = 0 Then
                    If mp2(0, 0) = 0 Then Return PARAM_INVALID
                    n2 = ma2(0, 0)
                    If i1 + j1 = 0 Then
                        If mp1(0, 0) = 0 Then Return PARAM_INVALID
                        n1 = ma1(0, 0)
                        ' First and second are both single values, so the result takes the shape
                        ' of the third argument.
                        ReDim ma1(i3, j3), mp1(i3, j3)
                        For i = 0 To i3
                            For j = 0 To j3
                                If mp3(i, j) = 1 Then
                                    c = Eval(tt & "(" & CStr(n1) & "," & CStr(n2) & "," & CStr(ma3(i, j)) & ")")
                                    ma1(i, j) = c.Real
                                    mp1(i, j) = 1
                                    If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                                End If
                            Next j
                        Next i
                    ElseIf i1 = i3 AndAlso j1 = j3 Then
                        For i = 0 To i1
                            For j = 0 To j1
                                If mp1(i, j) + mp3(i, j) = 2 Then
                                    c = Eval(tt & "(" & CStr(ma1(i, j)) & "," & CStr(n2) & "," & CStr(ma3(i, j)) & ")")
                                    ma1(i, j) = c.Real
                                    If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                                ElseIf mp1(i, j) + mp3(i, j) > 0 Then
                                    mp1(i, j) = DT_TABSTOP
                                End If
                            Next j
                        Next i
                    Else
                        Return PARAM_INVALID
                    End If
                ElseIf i1 + j1 = 0 Then
                    If mp1(0, 0) = 0 Then Return PARAM_INVALID
                    n1 = ma1(0, 0)
                    If i2 = i3 AndAlso j2 = j3 Then
                        ' Only the first is a single value, so the result takes the shape shared
                        ' by the second and third.
                        ReDim ma1(i2, j2), mp1(i2, j2)
                        For i = 0 To i2
                            For j = 0 To j2
                                If mp2(i, j) + mp3(i, j) = 2 Then
                                    c = Eval(tt & "(" & CStr(n1) & "," & CStr(ma2(i, j)) & "," & CStr(ma3(i, j)) & ")")
                                    ma1(i, j) = c.Real
                                    mp1(i, j) = 1
                                    If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                                ElseIf mp2(i, j) + mp3(i, j) > 0 Then
                                    mp1(i, j) = DT_TABSTOP
                                End If
                            Next j
                        Next i
                    Else
                        Return PARAM_INVALID
                    End If

                Else
                    ' 第1・第2第3全て配列
                    If i1 = i2 AndAlso j1 = j2 AndAlso i1 = i3 AndAlso j1 = j3 Then
                        ' All three are arrays here and must have identical shapes.
                        For i = 0 To i1
                            For j = 0 To j1
                                If mp1(i, j) + mp2(i, j) + mp3(i, j) = 3 Then
                                    c = Eval(tt & "(" & CStr(ma1(i, j)) & "," & CStr(ma2(i, j)) & "," & CStr(ma3(i, j)) & ")")
                                    ma1(i, j) = c.Real
                                    If EvalError() <> 0 OrElse c.Imag <> 0 Then mp1(i, j) = DT_TABSTOP
                                ElseIf mp1(i, j) + mp2(i, j) + mp3(i, j) > 0 Then
                                    mp1(i, j) = DT_TABSTOP
                                End If
                            Next j
                        Next i
                    Else
                        Return PARAM_INVALID
                    End If

                End If


        End Select

        Return (MStr(ma1, mp1))
    End Function

    ''' <summary>
    ''' Returns the tie-averaged rank of d among a(0) to a(n - 1), with the largest value ranked 1.
    ''' Each larger element adds 2 to cmp and each equal one adds 1, including d itself, then (cmp +
    ''' 1) is halved. For a = 5, 3, 3, 1 and d = 3, cmp = 4, giving rank 2.5, the mean of ranks 2
    ''' and 3. n = 0 gives 0.5.
    ''' </summary>
    Private Function rank2(ByVal d As Double, ByRef a As Double(), ByVal n As Integer) As Double
        Dim i As Integer, cmp As Double
        With Me
            For i = 0 To n - 1
                If d < a(i) Then
                    cmp += 2.0#
                ElseIf d = a(i) Then
                    cmp += 1.0#
                End If
            Next i
        End With
        Return (cmp + 1) * 0.5
    End Function


End Class
