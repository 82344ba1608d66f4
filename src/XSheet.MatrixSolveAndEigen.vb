' Evaluates matrix formula functions for the sheet: linear solving, joining, flipping and slicing
' matrices, eigenvalues by several methods, eigenvectors and identity matrices, plus a sort
' helper, a cell-width menu handler, a column-colour switch and a Single conversion. Each equ
' function takes the argument text and the calling cell's position and depth. It splits arguments
' with InStrComma2, evaluates scalars through CellEval and matrices through MVal, and returns a
' rendered matrix string or an error string at the first failed check. MVal also yields a Byte
' array per matrix. Functions that only rearrange elements move it with the values and render with
' MStr; computing ones render values alone with MStrFull.
Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    '列色設定用

    '＝MSolve[　; <↙> …] equ
    Private Function equMSolve(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim nLen As Integer
        Dim sArg As String
        Dim nCnt As Integer
        Dim A As Double(,)
        Dim b As Double(,)
        Dim X As Double(,)
        Dim aw As Byte(,)
        Dim Aw1 As Byte(,)
        Dim Bw1 As Byte(,)

        ' InStrComma2 gives a 1-based separator position or 0. With a separator, Substring(nLen)
        ' is the text after it and becomes the second argument, and Substring(0, nLen - 1) is the
        ' text before it, the first. So one or two arguments are accepted, never three.
        nLen = InStrComma2(1, t)
        If nLen > 0 Then
            sArg = t.Substring(nLen).Trim
            t = t.Substring(0, nLen - 1).Trim
            If InStrComma2(1, sArg) <> 0 Then
                equMSolve = PARAM_TOOMANY
                Exit Function
            End If

            Dim sErr As String
            sErr = MVal(t, nIndexC, nIndexR, nDepth, A, Aw1, True)
            If Not String.IsNullOrEmpty(sErr) Then
                equMSolve = sErr
                Exit Function
            End If
            sErr = MVal(sArg, nIndexC, nIndexR, nDepth, b, Bw1, True)
            If Not String.IsNullOrEmpty(sErr) Then
                equMSolve = sErr
                Exit Function
            End If

            ' Two-argument form: whichever argument has a single column (UBound(..., 2) = 0) is
            ' the vector, and the other must be square with matching size. Example: A 3×1 (nCnt =
            ' 2) with b 3×3 gives X(2, 3), a 3×4 augmented matrix with the vector in column 0 and
            ' b in columns 1..3. If both are single columns, only the 1×1 case passes the square
            ' check.
            If UBound(A, 2) = 0 Then
                nCnt = UBound(A, 1)
                If UBound(b, 1) <> nCnt OrElse UBound(b, 2) <> nCnt Then
                    equMSolve = PARAM_INVALID
                    Exit Function
                End If
                ReDim X(nCnt, nCnt + 1)
                Dim I As Integer        '行
                Dim J As Integer        '列
                For I = 0 To nCnt
                    X(I, 0) = A(I, 0)
                    For J = 0 To nCnt
                        X(I, J + 1) = b(I, J)
                    Next
                Next
            ElseIf UBound(b, 2) = 0 Then
                nCnt = UBound(b, 1)
                If UBound(A, 1) <> nCnt OrElse UBound(A, 2) <> nCnt Then
                    equMSolve = PARAM_INVALID
                    Exit Function
                End If
                ReDim X(nCnt, nCnt + 1)
                Dim I As Integer        '行
                Dim J As Integer        '列
                For I = 0 To nCnt
                    X(I, 0) = b(I, 0)
                    For J = 0 To nCnt
                        X(I, J + 1) = A(I, J)
                    Next
                Next
            Else
                ' Neither argument is a single column, so no augmented matrix can be built.
                equMSolve = PARAM_INVALID
                Exit Function
            End If
        Else
            Dim sErr As String
            ' Single-argument form: the argument itself must be the augmented matrix, with one
            ' more column than rows. For example, 3 rows (nCnt = 2) need UBound(X, 2) = 3, that is
            ' 4 columns.
            sErr = MVal(t, nIndexC, nIndexR, nDepth, X, aw, True)
            If Not String.IsNullOrEmpty(sErr) Then
                equMSolve = sErr
                Exit Function
            End If
            nCnt = UBound(X, 1)
            nLen = UBound(X, 2)
            If nCnt + 1 <> nLen Then
                equMSolve = PARAM_INVALID
                Exit Function
            End If
        End If

        ' Any nonzero return from MatSolve is reported as DIV_BYZERO. Otherwise the result is
        ' rendered from X after the call through MStrFull, and the Byte arrays from MVal are not
        ' used.
        If MatSolve(X) <> 0 Then
            equMSolve = DIV_BYZERO
            Exit Function
        End If
        equMSolve = MStrFull(X)
    End Function

    'MBindC[　<↓> …] equ
    Private Function equMBindC(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim K As Integer
        Dim n As Integer
        Dim nAdd As Integer
        Dim nOfs As Integer
        Dim A As Double(,)
        Dim b As Double(,)
        Dim C1 As Byte(,)
        Dim c As Byte(,)
        Dim q As Integer
        Dim p As Integer
        Dim p1 As Integer
        Dim Index As Integer
        Dim nLen As Integer
        Dim s As String
        Dim sErr As String

        ' n holds the 1-based position of the previous separator, which equals the 0-based index
        ' where the next argument starts. q counts the arguments processed so far.
        n = 0
        q = 0
        Do
            nLen = InStrComma2(n + 1, tt)
            ' With no further separator, the first pass means there is only one argument, which is
            ' rejected. On later passes the rest of the text is the last argument, and the loop
            ' then ends because nLen is 0.
            If nLen = 0 Then
                If q = 0 Then
                    equMBindC = PARAM_LACK
                    Exit Function
                Else
                    s = tt.Substring(n).Trim
                End If
            Else
                s = tt.Substring(n, nLen - n - 1).Trim
                n = nLen
            End If

            If q = 0 Then
                sErr = MVal(s, nIndexC, nIndexR, nDepth, A, C1, False)
                If Not String.IsNullOrEmpty(sErr) Then
                    equMBindC = sErr
                    Exit Function
                End If
                K = UBound(A, 1)
                p = UBound(A, 2)
            Else
                sErr = MVal(s, nIndexC, nIndexR, nDepth, b, c, False)
                If Not String.IsNullOrEmpty(sErr) Then
                    equMBindC = sErr
                    Exit Function
                End If
                p1 = UBound(b, 1)
                nAdd = UBound(b, 2)
                ' Columns are appended only when row counts match. Example: A 2×3 (K = 1, p = 2)
                ' joined with b 2×2 (nAdd = 1) gives B1(1, 4), a 2×5 matrix with b in columns 3
                ' and 4 (nOfs = 3). The Byte array is copied in step so MStr gets both aligned.
                If K = p1 Then
                    Dim B1 As Double(,)
                    Dim Bw1 As Byte(,)
                    nOfs = p + 1
                    ReDim B1(K, nOfs + nAdd)
                    ReDim Bw1(K, nOfs + nAdd)
                    For Index = 0 To K
                        Dim Col As Integer
                        For Col = 0 To p
                            B1(Index, Col) = A(Index, Col)
                            Bw1(Index, Col) = C1(Index, Col)
                        Next
                        For Col = 0 To nAdd
                            B1(Index, nOfs + Col) = b(Index, Col)
                            Bw1(Index, nOfs + Col) = c(Index, Col)
                        Next
                    Next
                    ' The joined arrays replace A and C1 and p is refreshed, so the next argument
                    ' is appended after every column joined so far.
                    A = B1
                    C1 = Bw1
                    p = UBound(A, 2)
                Else
                    equMBindC = PARAM_INVALID
                    Exit Function
                End If
            End If

            q = q + 1
        Loop While nLen > 0

        equMBindC = MStr(A, C1)
    End Function

    'MBindR[　<→> …] equ
    Private Function equMBindR(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim K As Integer
        Dim Index As Integer
        Dim Col As Integer
        Dim nAdd As Integer
        Dim nOfs As Integer
        Dim A As Double(,)
        Dim b As Double(,)
        Dim C1 As Byte(,)
        Dim c As Byte(,)
        Dim q As Integer
        Dim p As Integer
        Dim p1 As Integer
        Dim n As Integer
        Dim nLen As Integer
        Dim s As String
        Dim sErr As String

        ' Arguments are walked as in equMBindC, but rows are stacked instead of columns; a single
        ' argument is PARAM_LACK.
        n = 0
        q = 0
        Do
            nLen = InStrComma2(n + 1, tt)
            If nLen = 0 Then
                If q = 0 Then
                    equMBindR = PARAM_LACK
                    Exit Function
                Else
                    s = tt.Substring(n).Trim
                End If
            Else
                s = tt.Substring(n, nLen - n - 1).Trim
                n = nLen
            End If

            If q = 0 Then
                sErr = MVal(s, nIndexC, nIndexR, nDepth, A, C1, False)
                If Not String.IsNullOrEmpty(sErr) Then
                    equMBindR = sErr
                    Exit Function
                End If
                K = UBound(A, 1)
                p = UBound(A, 2)
            Else
                sErr = MVal(s, nIndexC, nIndexR, nDepth, b, c, False)
                If Not String.IsNullOrEmpty(sErr) Then
                    equMBindR = sErr
                    Exit Function
                End If
                p1 = UBound(b, 1)
                nAdd = UBound(b, 2)
                ' Rows are appended only when column counts match. Example: A 2×3 (K = 1, p = 2)
                ' with b 1×3 (p1 = 0) gives B1(2, 2), a 3×3 matrix with b in row 2 (nOfs = 2).
                If p = nAdd Then
                    Dim B1 As Double(,)
                    Dim Bw1 As Byte(,)
                    nOfs = K + 1
                    ReDim B1(nOfs + p1, p)
                    ReDim Bw1(nOfs + p1, p)
                    For Col = 0 To p
                        For Index = 0 To K
                            B1(Index, Col) = A(Index, Col)
                            Bw1(Index, Col) = C1(Index, Col)
                        Next
                        For Index = 0 To p1
                            B1(nOfs + Index, Col) = b(Index, Col)
                            Bw1(nOfs + Index, Col) = c(Index, Col)
                        Next
                    Next
                    A = B1
                    C1 = Bw1
                    ' K is refreshed so the next argument goes below every row joined so far; p,
                    ' the column count, stays fixed for all arguments.
                    K = UBound(A, 1)
                Else
                    equMBindR = PARAM_INVALID
                    Exit Function
                End If
            End If

            q = q + 1
        Loop While nLen > 0

        equMBindR = MStr(A, C1)
    End Function

    'MFlipLR[　<↑↓> …] equ
    Private Function equMFlipLR(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        ' Only the matrix argument is accepted; any separator is PARAM_TOOMANY.
        If InStrComma2(1, t) > 0 Then
            equMFlipLR = PARAM_TOOMANY
            Exit Function
        End If

        Dim A As Double(,)
        Dim X As Double(,)
        Dim aw As Byte(,)
        Dim xw As Byte(,)
        Dim sErr As String
        sErr = MVal(t, nIndexC, nIndexR, nDepth, A, aw, False)
        If Not String.IsNullOrEmpty(sErr) Then
            equMFlipLR = sErr
            Exit Function
        End If
        Dim Row As Integer
        Dim Col As Integer
        Row = UBound(A, 1)
        Col = UBound(A, 2)
        ReDim X(Row, Col)
        ReDim xw(Row, Col)
        System.Threading.Tasks.Parallel.For(0, Row + 1, Sub(I As Integer)
                                                            Dim J As Integer
                                                            For J = 0 To Col
                                                                X(I, J) = A(I, Col - J)
                                                                xw(I, J) = aw(I, Col - J)
                                                            Next
                                                        End Sub)
        equMFlipLR = MStr(X, xw)
    End Function

    'MFlipUD[　<↑↓> …] equ
    Private Function equMFlipUD(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        If InStrComma2(1, t) > 0 Then
            equMFlipUD = PARAM_TOOMANY
            Exit Function
        End If

        Dim A As Double(,)
        Dim aw As Byte(,)
        Dim sErr As String
        sErr = MVal(t, nIndexC, nIndexR, nDepth, A, aw, False)
        If Not String.IsNullOrEmpty(sErr) Then
            equMFlipUD = sErr
            Exit Function
        End If
        Dim Row As Integer
        Dim Col As Integer
        Row = UBound(A, 1)
        Col = UBound(A, 2)
        Dim X(Row, Col) As Double
        Dim xw(Row, Col) As Byte
        System.Threading.Tasks.Parallel.For(0, Row + 1, Sub(I As Integer)
                                                            Dim J As Integer
                                                            For J = 0 To Col
                                                                X(I, J) = A(Row - I, J)
                                                                xw(I, J) = aw(Row - I, J)
                                                            Next
                                                        End Sub)
        equMFlipUD = MStr(X, xw)
    End Function

    '＝MEigJ[　す;精度ε;最大繰り返し数 …] equ Jacobi法
    Private Function equMEigJ(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim nN As Integer
        Dim sArg As String
        Dim sArg2 As String
        Dim A As Double(,)
        Dim B As Double(,)
        Dim aw As Byte(,)
        Dim nEpsilon As Double
        Dim nRepeatNum As Integer

        ' Defaults apply when an optional argument is absent or empty. A list of matrix, an empty
        ' argument, then 50 keeps epsilon at 0.000001 and sets the limit to 50.
        nEpsilon = 0.000001 'Default値
        nRepeatNum = 100    'Default値

        ' Splits up to three arguments: matrix, epsilon and iteration limit. A further separator
        ' in the third gives PARAM_TOOMANY.
        nN = InStrComma2(1, t)
        If nN > 0 Then
            sArg = t.Substring(nN).Trim
            t = t.Substring(0, nN - 1).Trim
            nN = InStrComma2(1, sArg)
            If nN > 0 Then
                sArg2 = sArg.Substring(nN).Trim
                sArg = sArg.Substring(0, nN - 1).Trim
                If InStrComma2(1, sArg2) <> 0 Then
                    equMEigJ = PARAM_TOOMANY
                    Exit Function
                End If
            End If
        End If

        If Not String.IsNullOrEmpty(sArg) Then
            ' Scalar arguments are evaluated as formulas by prefixing "=". A result starting with
            ' an asterisk is an error text and is returned unchanged.
            sArg = CellEval("=" & sArg, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg) Then
                equMEigJ = sArg
                Exit Function
            End If
            ' The evaluated text is converted implicitly to Double. Epsilon below 1.0E-30,
            ' including zero and negatives, is rejected.
            nEpsilon = sArg
            If nEpsilon < 1.0E-30 Then
                equMEigJ = PARAM_INVALID
                Exit Function
            End If
        End If
        If Not String.IsNullOrEmpty(sArg2) Then
            sArg2 = CellEval("=" & sArg2, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg2) Then
                equMEigJ = sArg2
                Exit Function
            End If
            ' The iteration limit must lie between 10 and 10000 inclusive.
            nRepeatNum = CInt2(sArg2)
            If nRepeatNum < 10 OrElse nRepeatNum > 10000 Then
                equMEigJ = PARAM_INVALID
                Exit Function
            End If
        End If

        ' The matrix is read only after both scalars pass, so scalar errors are reported first.
        ' sArg is reused to hold MVal's error text.
        sArg = MVal(t, nIndexC, nIndexR, nDepth, A, aw, True)
        If Not String.IsNullOrEmpty(sArg) Then
            equMEigJ = sArg
            Exit Function
        End If

        Dim n As Integer
        n = UBound(A, 1)
        nN = UBound(A, 2)
        ' Only square matrices pass. UBound compares highest indices, so a 3×3 matrix gives 2 and
        ' 2.
        If n <> nN Then
            equMEigJ = PARAM_INVALID
            Exit Function
        End If

        ' EigenJacobi's return code picks the result: 1 gives NO_CONVERGE, 2 a fixed message, and
        ' anything else B rendered by MStrFull.
        nN = EigenJacobi(A, B, nEpsilon, nRepeatNum)
        If nN = 1 Then
            equMEigJ = NO_CONVERGE
            Exit Function
        ElseIf nN = 2 Then
            equMEigJ = "*行列が対称ではありません*"
            Exit Function
        End If

        equMEigJ = MStrFull(B)
    End Function

    '＝MEigPower[　す;精度ε;最大繰り返し数 …] equ べき法
    '＝MEig2Power[　す;精度ε;最大繰り返し数 …] equ 逆べき法
    'Flag:0=Power 1=Inverse
    Private Function equMEigPower(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer, ByVal nFlag As Integer) As String
        Dim nN As Integer
        Dim sArg As String
        Dim sArg2 As String
        Dim A As Double(,)
        Dim aw As Byte(,)
        Dim B As Double(,)
        Dim nEpsilon As Double
        Dim nRepeatNum As Integer

        nEpsilon = 0.000001 'Default値
        nRepeatNum = 100    'Default値

        ' Argument parsing and ranges match equMEigJ: matrix, optional epsilon (at least 1.0E-30,
        ' default 0.000001) and optional iteration limit (10 to 10000, default 100).
        nN = InStrComma2(1, t)
        If nN > 0 Then
            sArg = t.Substring(nN).Trim
            t = t.Substring(0, nN - 1).Trim
            nN = InStrComma2(1, sArg)
            If nN > 0 Then
                sArg2 = sArg.Substring(nN).Trim
                sArg = sArg.Substring(0, nN - 1).Trim
                If InStrComma2(1, sArg2) <> 0 Then
                    equMEigPower = PARAM_TOOMANY
                    Exit Function
                End If
            End If
        End If

        If Not String.IsNullOrEmpty(sArg) Then
            sArg = CellEval("=" & sArg, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg) Then
                equMEigPower = sArg
                Exit Function
            End If
            nEpsilon = sArg
            If nEpsilon < 1.0E-30 Then
                equMEigPower = PARAM_INVALID
                Exit Function
            End If
        End If
        If Not String.IsNullOrEmpty(sArg2) Then
            sArg2 = CellEval("=" & sArg2, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg2) Then
                equMEigPower = sArg2
                Exit Function
            End If
            nRepeatNum = CInt2(sArg2)
            If nRepeatNum < 10 OrElse nRepeatNum > 10000 Then
                equMEigPower = PARAM_INVALID
                Exit Function
            End If
        End If

        sArg = MVal(t, nIndexC, nIndexR, nDepth, A, aw, True)
        If Not String.IsNullOrEmpty(sArg) Then
            equMEigPower = sArg
            Exit Function
        End If

        Dim n As Integer
        n = UBound(A, 1)
        nN = UBound(A, 2)
        If n <> nN Then
            equMEigPower = PARAM_INVALID
            Exit Function
        End If

        ' nFlag goes unchanged to eigenvaluesPower. Return code 1 maps to NO_CONVERGE and 2 to a
        ' fixed message; otherwise B is rendered.
        nN = eigenvaluesPower(A, B, nEpsilon, nRepeatNum, nFlag)
        If nN = 1 Then
            equMEigPower = NO_CONVERGE
            Exit Function
        ElseIf nN = 2 Then
            equMEigPower = "*固有値が虚数です*"
            Exit Function
        End If

        equMEigPower = MStrFull(B)
    End Function

    '＝MEigQR[　す;精度ε;最大繰り返し数 …] equ QR法
    Private Function equMEigQR(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim nN As Integer
        Dim sArg As String
        Dim sArg2 As String
        Dim A As Double(,)
        Dim aw As Byte(,)
        Dim B As Double(,)
        Dim nEpsilon As Double
        Dim nRepeatNum As Integer

        nEpsilon = 0.000001 'Default値
        nRepeatNum = 100    'Default値

        ' Parsed and checked exactly as in equMEigJ and equMEigPower; only the routine called
        ' afterwards differs.
        nN = InStrComma2(1, t)
        If nN > 0 Then
            sArg = t.Substring(nN).Trim
            t = t.Substring(0, nN - 1).Trim
            nN = InStrComma2(1, sArg)
            If nN > 0 Then
                sArg2 = sArg.Substring(nN).Trim
                sArg = sArg.Substring(0, nN - 1).Trim
                If InStrComma2(1, sArg2) <> 0 Then
                    equMEigQR = PARAM_TOOMANY
                    Exit Function
                End If
            End If
        End If

        If Not String.IsNullOrEmpty(sArg) Then
            sArg = CellEval("=" & sArg, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg) Then
                equMEigQR = sArg
                Exit Function
            End If
            nEpsilon = sArg
            If nEpsilon < 1.0E-30 Then
                equMEigQR = PARAM_INVALID
                Exit Function
            End If
        End If
        If Not String.IsNullOrEmpty(sArg2) Then
            sArg2 = CellEval("=" & sArg2, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg2) Then
                equMEigQR = sArg2
                Exit Function
            End If
            nRepeatNum = CInt2(sArg2)
            If nRepeatNum < 10 OrElse nRepeatNum > 10000 Then
                equMEigQR = PARAM_INVALID
                Exit Function
            End If
        End If

        sArg = MVal(t, nIndexC, nIndexR, nDepth, A, aw, True)
        If Not String.IsNullOrEmpty(sArg) Then
            equMEigQR = sArg
            Exit Function
        End If

        Dim n As Integer
        n = UBound(A, 1)
        nN = UBound(A, 2)
        If n <> nN Then
            equMEigQR = PARAM_INVALID
            Exit Function
        End If

        ' eigenvaluesQR's codes map like eigenvaluesPower's: 1 to NO_CONVERGE and 2 to a fixed
        ' message.
        nN = eigenvaluesQR(A, B, nEpsilon, nRepeatNum)
        If nN = 1 Then
            equMEigQR = NO_CONVERGE
            Exit Function
        ElseIf nN = 2 Then
            equMEigQR = "*固有値が虚数です*"
            Exit Function
        End If

        equMEigQR = MStrFull(B)
    End Function

    '＝MEigVector[　t;EigenValue;精度ε;最大繰り返し数 …] equ 逆べき法
    Private Function equMEigVector(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim nN As Integer
        Dim sArg As String
        Dim sArg2 As String
        Dim sArg3 As String
        Dim ew As Byte(,)
        Dim A As Double(,)
        Dim aw As Byte(,)
        Dim EV As Double(,)
        Dim vEV As Double()
        Dim X As Double(,)
        Dim B As Double(,)
        Dim nEpsilon As Double
        Dim uB As Integer
        Dim uL As Integer
        Dim i As Integer
        Dim n As Integer
        Dim nCol As Integer
        Dim nRepeatNum As Integer

        nEpsilon = 0.000001 'Default値
        nRepeatNum = 100    'Default値

        ' At least two arguments are required, a matrix and its eigenvalues. Epsilon and iteration
        ' limit may follow, for at most four.
        nN = InStrComma2(1, t)
        If nN = 0 Then
            equMEigVector = PARAM_LACK
            Exit Function
        End If
        sArg = t.Substring(nN).Trim
        t = t.Substring(0, nN - 1).Trim
        nN = InStrComma2(1, sArg)
        If nN > 0 Then
            sArg2 = sArg.Substring(nN).Trim
            sArg = sArg.Substring(0, nN - 1).Trim
            nN = InStrComma2(1, sArg2)
            If nN > 0 Then
                sArg3 = sArg2.Substring(nN).Trim
                sArg2 = sArg2.Substring(0, nN - 1).Trim
                If InStrComma2(1, sArg3) <> 0 Then
                    equMEigVector = PARAM_TOOMANY
                    Exit Function
                End If
            End If
        End If

        ' Here epsilon and the iteration limit are the third and fourth arguments, with the same
        ' ranges and defaults as in equMEigJ.
        If Not String.IsNullOrEmpty(sArg2) Then
            sArg2 = CellEval("=" & sArg2, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg2) Then
                equMEigVector = sArg2
                Exit Function
            End If
            nEpsilon = sArg2
            If nEpsilon < 1.0E-30 Then
                equMEigVector = PARAM_INVALID
                Exit Function
            End If
        End If
        If Not String.IsNullOrEmpty(sArg3) Then
            sArg3 = CellEval("=" & sArg3, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg3) Then
                equMEigVector = sArg3
                Exit Function
            End If
            nRepeatNum = CInt2(sArg3)
            If nRepeatNum < 10 OrElse nRepeatNum > 10000 Then
                equMEigVector = PARAM_INVALID
                Exit Function
            End If
        End If

        ' The eigenvalue argument is read and sized before the matrix, so its errors are reported
        ' first.
        sArg = MVal(sArg, nIndexC, nIndexR, nDepth, EV, ew, True)
        If Not String.IsNullOrEmpty(sArg) Then
            equMEigVector = sArg
            Exit Function
        End If

        uB = UBound(EV, 1)
        uL = UBound(EV, 2)

        sArg = MVal(t, nIndexC, nIndexR, nDepth, A, aw, True)
        If Not String.IsNullOrEmpty(sArg) Then
            equMEigVector = sArg
            Exit Function
        End If

        n = UBound(A, 1)
        nCol = UBound(A, 2)

        ' The two arguments may come in either order. Whichever is square with more than one row
        ' is the matrix, and the other must be a single row or a single column of eigenvalues; any
        ' other shape is PARAM_INVALID. A 1×1 first argument falls to the second branch.
        If n = nCol AndAlso n > 0 Then
            ' Eigenvalues in one row: X gets a row per matrix row and a column per eigenvalue.
            ' Example: A 3×3 (n = 2) with EV 1×3 (uL = 2) gives X(2, 2), one eigenvector per
            ' column.
            If uB = 0 Then
                ReDim X(n, uL)
                For i = 0 To uL
                    ' Each eigenvalue works on its own Clone of A, so whatever eigenvector does to
                    ' B cannot carry into the next eigenvalue. Any nonzero return stops the whole
                    ' function with NO_CONVERGE.
                    B = A.Clone()
                    nN = eigenvector(B, EV(0, i), vEV, nEpsilon, nRepeatNum)
                    If nN <> 0 Then
                        equMEigVector = NO_CONVERGE
                        Exit Function
                    End If
                    For nN = 0 To n
                        X(nN, i) = vEV(nN)
                    Next
                Next
            ElseIf uL = 0 Then
                ReDim X(n, uB)
                For i = 0 To uB
                    B = A.Clone()
                    nN = eigenvector(B, EV(i, 0), vEV, nEpsilon, nRepeatNum)
                    If nN <> 0 Then
                        equMEigVector = NO_CONVERGE
                        Exit Function
                    End If
                    For nN = 0 To n
                        X(nN, i) = vEV(nN)
                    Next
                Next
            Else
                equMEigVector = PARAM_INVALID
                Exit Function
            End If
        ElseIf uB = uL AndAlso uB > 0 Then
            If n = 0 Then
                ReDim X(uB, nCol)
                For i = 0 To nCol
                    B = EV.Clone()
                    nN = eigenvector(B, A(0, i), vEV, nEpsilon, nRepeatNum)
                    If nN <> 0 Then
                        equMEigVector = NO_CONVERGE
                        Exit Function
                    End If
                    For nN = 0 To uB
                        X(nN, i) = vEV(nN)
                    Next
                Next
            ElseIf nCol = 0 Then
                ReDim X(uB, n)
                For i = 0 To n
                    B = EV.Clone()
                    nN = eigenvector(B, A(i, 0), vEV, nEpsilon, nRepeatNum)
                    If nN <> 0 Then
                        equMEigVector = NO_CONVERGE
                        Exit Function
                    End If
                    For nN = 0 To uB
                        X(nN, i) = vEV(nN)
                    Next
                Next
            Else
                equMEigVector = PARAM_INVALID
                Exit Function
            End If
        Else
            equMEigVector = PARAM_INVALID
            Exit Function
        End If

        equMEigVector = MStrFull(X)
    End Function

    'MCol[　;列番号;コピー数 …] equ
    Private Function equMCol(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim nN As Integer
        Dim sArg As String
        Dim sArg2 As String
        Dim A As Double(,)
        Dim aw As Byte(,)
        Dim B As Double(,)
        Dim bw As Byte(,)
        Dim nUB As Integer
        Dim uB As Integer
        Dim n As Integer
        Dim K As Integer
        Dim cIndex As Integer
        Dim nCol As Integer

        ' Requires the matrix and a 1-based column number; an optional third argument is the
        ' number of columns to copy, default 1.
        nN = InStrComma2(1, t)
        If nN = 0 Then
            equMCol = PARAM_LACK
            Exit Function
        End If

        sArg = t.Substring(nN).Trim
        t = t.Substring(0, nN - 1).Trim
        nN = InStrComma2(1, sArg)
        If nN > 0 Then
            sArg2 = sArg.Substring(nN).Trim
            sArg = sArg.Substring(0, nN - 1).Trim
            If InStrComma2(1, sArg2) <> 0 Then
                equMCol = PARAM_TOOMANY
                Exit Function
            End If
        End If

        If String.IsNullOrEmpty(sArg) Then
            equMCol = PARAM_LACK
            Exit Function
        End If

        '列番号取りだし
        sArg = CellEval("=" & sArg, nIndexC, nIndexR, nDepth)
        If IsStartWithAsterisk(sArg) Then
            equMCol = sArg
            Exit Function
        End If
        ' Made 0-based, so column 1 becomes cIndex 0.
        cIndex = CInt2(sArg) - 1

        '複製列数取り出し
        If String.IsNullOrEmpty(sArg2) Then
            nCol = 1
        Else
            sArg2 = CellEval("=" & sArg2, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg2) Then
                equMCol = sArg2
                Exit Function
            End If
            nCol = CInt2(sArg2)
            ' A count of 0 is rejected. A negative count passes here and is handled after the
            ' matrix is read.
            If nCol = 0 Then
                equMCol = PARAM_INVALID
                Exit Function
            End If
        End If

        '行列読込み
        sArg = MVal(t, nIndexC, nIndexR, nDepth, A, aw, False)
        If Not String.IsNullOrEmpty(sArg) Then
            equMCol = sArg
            Exit Function
        End If

        uB = UBound(A, 1)
        nUB = UBound(A, 2)
        ' The start column must exist; 5 columns give nUB = 4 and accept cIndex 0..4.
        If cIndex < 0 OrElse cIndex > nUB Then
            equMCol = PARAM_INVALID
            Exit Function
        End If
        ' A negative count, or one running past the last column, is clipped to the columns that
        ' remain. Example: 5 columns (nUB = 4), column 3 (cIndex = 2), count 10: 2 + 10 > 5, so
        ' nCol = 3 and columns 2..4 are copied.
        If nCol < 0 OrElse cIndex + nCol > nUB + 1 Then
            nCol = nUB - cIndex + 1
        End If

        ReDim B(uB, nCol - 1)
        ReDim bw(uB, nCol - 1)
        n = cIndex
        ' nUB is no longer needed as a bound and is reused as the row counter. K is the
        ' destination column, starting at 0.
        Do While n <= cIndex + nCol - 1
            K = n - cIndex
            For nUB = 0 To uB
                B(nUB, K) = A(nUB, n)
                bw(nUB, K) = aw(nUB, n)
            Next
            n = n + 1
        Loop

        equMCol = MStr(B, bw)
    End Function

    'MRow[　;行番号;コピー数 …] equ
    Private Function equMRow(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim nN As Integer
        Dim sArg As String
        Dim sArg2 As String
        Dim A As Double(,)
        Dim aw As Byte(,)
        Dim B As Double(,)
        Dim bw As Byte(,)
        Dim nUB As Integer
        Dim uB As Integer
        Dim n As Integer
        Dim K As Integer
        Dim r As Integer
        Dim nRow As Integer

        ' Mirrors equMCol for rows: matrix, 1-based row number and an optional row count, default
        ' 1.
        nN = InStrComma2(1, t)
        If nN = 0 Then
            equMRow = PARAM_LACK
            Exit Function
        End If

        sArg = t.Substring(nN).Trim
        t = t.Substring(0, nN - 1).Trim
        nN = InStrComma2(1, sArg)
        If nN > 0 Then
            sArg2 = sArg.Substring(nN).Trim
            sArg = sArg.Substring(0, nN - 1).Trim
            If InStrComma2(1, sArg2) <> 0 Then
                equMRow = PARAM_TOOMANY
                Exit Function
            End If
        End If

        If String.IsNullOrEmpty(sArg) Then
            equMRow = PARAM_LACK
            Exit Function
        End If

        '行番号取りだし
        sArg = CellEval("=" & sArg, nIndexC, nIndexR, nDepth)
        If IsStartWithAsterisk(sArg) Then
            equMRow = sArg
            Exit Function
        End If
        r = CInt2(sArg) - 1

        '複製行数取り出し
        If String.IsNullOrEmpty(sArg2) Then
            nRow = 1
        Else
            sArg2 = CellEval("=" & sArg2, nIndexC, nIndexR, nDepth)
            If IsStartWithAsterisk(sArg2) Then
                equMRow = sArg2
                Exit Function
            End If
            nRow = CInt2(sArg2)
            If nRow = 0 Then
                equMRow = PARAM_INVALID
                Exit Function
            End If
        End If

        '行列読込み
        sArg = MVal(t, nIndexC, nIndexR, nDepth, A, aw, False)
        If Not String.IsNullOrEmpty(sArg) Then
            equMRow = sArg
            Exit Function
        End If

        uB = UBound(A, 1)
        nUB = UBound(A, 2)
        If r < 0 OrElse r > uB Then
            equMRow = PARAM_INVALID
            Exit Function
        End If
        ' Clipped as in equMCol. For example, 4 rows (uB = 3), row 2 (r = 1) and count -1 give
        ' nRow = 3, copying rows 1..3.
        If nRow < 0 OrElse r + nRow > uB + 1 Then
            nRow = uB - r + 1
        End If

        ReDim B(nRow - 1, nUB)
        ReDim bw(nRow - 1, nUB)
        ' K walks the source rows and n is the destination row; nN is reused as the column
        ' counter.
        K = r
        Do While K <= r + nRow - 1
            n = K - r
            For nN = 0 To nUB
                B(n, nN) = A(K, nN)
                bw(n, nN) = aw(K, nN)
            Next
            K = K + 1
        Loop

        equMRow = MStr(B, bw)
    End Function

    '＝MIdentity[ n … ] equ
    Private Function equMIdentity(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim i As Integer
        Dim n As Integer
        Dim A As Double(,)
        Dim sArg As String

        If InStrComma2(1, t) > 0 Then
            equMIdentity = PARAM_TOOMANY
            Exit Function
        End If
        '次数
        sArg = CellEval("=" & t, nIndexC, nIndexR, nDepth)
        If IsStartWithAsterisk(sArg) Then
            'エラーの場合
            equMIdentity = sArg
        Else
            'エラーでない場合
            n = CInt2(sArg) - 1
            ' The size was lowered by one to a highest index, so size 3 gives n = 2 and A(2, 2);
            ' sizes below 1 are PARAM_INVALID.
            If n < 0 Then
                equMIdentity = PARAM_INVALID
            Else
                'A行列を作成
                ReDim A(n, n)
                ' ReDim fills the new array with zeros, so only the diagonal needs setting.
                For i = 0 To n
                    A(i, i) = 1
                Next
                'A行列を文字列化
                equMIdentity = MStrFull(A)
            End If
        End If
    End Function

    ''' <summary>
    ''' Sorts the first n elements of a ascending, in place, since the array is a reference. A
    ''' non-recursive quicksort leaves segments with m - l of 10 or less unpartitioned, and the
    ''' closing InsSort pass orders those short runs.
    ''' </summary>
    Private Sub QSort(ByVal a() As Double, ByVal n As Integer)
        ' Explicit stack of pending segments instead of recursion; sp is its depth and starts at
        ' 0.
        Dim Upper(32) As Integer
        Dim lower(32) As Integer
        Dim sp As Integer
        Dim l As Integer
        Dim m As Integer
        Dim v As Double
        Dim x As Double

        l = 0
        m = n - 1     'a()は０スタート
        Do
            ' A small segment is not partitioned: the next pending one is popped, or partitioning
            ' ends when none is left. Popped segments were pushed only when larger than 10, so
            ' they are partitioned at once.
            If (m - l) <= 10 Then
                If sp = 0 Then
                    Exit Do
                Else
                    sp = sp - 1
                    l = lower(sp)
                    m = Upper(sp)
                End If
            End If

            ' (l + m) / 2 is a Double, and the subscript rounds it to the nearest integer, ties to
            ' even. So l = 0, m = 15 gives 7.5 and index 8.
            v = a((l + m) / 2)
            Dim i As Integer
            Dim j As Integer
            i = l
            j = m

            ' Hoare partition: i stops at an element not less than the pivot and j at one not
            ' greater. The pivot value stops both scans inside the segment, and afterwards
            ' elements before i are at most v and after j at least v.
            Do While True
                Do While a(i) < v
                    i = i + 1
                Loop
                Do While v < a(j)
                    j = j - 1
                Loop
                If i >= j Then
                    Exit Do
                End If
                x = a(i)
                a(i) = a(j)
                a(j) = x
                i = i + 1
                j = j - 1
            Loop
            ' The larger side is pushed, if over 10, and the smaller side is handled next. This
            ' keeps stack depth logarithmic in n, well within the 33 slots.
            If (i - l) > (m - j) Then
                If (i - l) > 10 Then
                    lower(sp) = l
                    Upper(sp) = i - 1
                    sp = sp + 1
                End If
                l = j + 1
            Else
                If (m - j) > 10 Then
                    lower(sp) = j + 1
                    Upper(sp) = m
                    sp = sp + 1
                End If
                m = i - 1
            End If
        Loop

        ' Each element already lies within its final short segment, so insertion sort over the
        ' whole array moves items only a few places.
        InsSort(a, n)
    End Sub


    Private Sub InsSort(ByVal a() As Double, ByVal n As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim v As Double

        ' Straight insertion sort of a(0..n-1). The a(i) <= v test stops before equal keys, so
        ' equal values keep their order; with n = 0 nothing runs.
        For j = 0 To n - 1
            v = a(j)
            i = j - 1
            ' Shifts larger elements one place right until v's slot is found. When v is the
            ' smallest so far, i ends at -1 and a(0) receives it.
            Do While (i >= 0)
                If (a(i) <= v) Then Exit Do
                a(i + 1) = a(i)
                i = i - 1
            Loop

            a(i + 1) = v
        Next
    End Sub


    'メニュー⇒セル幅の設定
    Private Sub MenuSetColWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSetColWidth.Click
        Dim s_Renamed As String
        Dim swidth As String
        Dim W_Renamed As Integer

        s_Renamed = "セル幅をピクセル単位で入力してください。"
        ' In table mode the prompt gets an extra <BR>-separated note.
        If bTableMode Then
            s_Renamed = s_Renamed & "<BR>この設定は編集時のセル幅に適用されます。<BR>テーブルオブジェクトのセル幅を設定するには[書式]メニューの[テーブルの様式]コマンドを実行してください。"
        End If
        ' Prompts again until a width from 20 to 200 pixels is given, offering the current
        ' nCellWidth as default. An empty answer leaves without changing anything.
        Do
            swidth = GInputBox(Nothing, s_Renamed, "セル幅の設定", CStr(nCellWidth), "", "", False)
            swidth = Narrow(swidth)
            If Len(swidth) = 0 Then Exit Sub
            ' The real part of Eval's result is rounded by CInt, which rounds ties to even.
            W_Renamed = CInt(Eval(swidth).Real)
            If 20 <= W_Renamed AndAlso W_Renamed <= 200 Then
                Exit Do
            Else
                GMsgBox("セル幅は20～200の範囲で入力してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            End If
        Loop
        ' The accepted width is stored, saved with SaveSetting under FormSettings so later
        ' sessions read it, and the sheet is redrawn.
        nCellWidth = W_Renamed
        SaveSetting("メタファイル コンポーザ", "FormSettings", "CellWidth", CStr(W_Renamed))
        UpdateSheet()

    End Sub

    Public Property UseColColor() As Boolean
        Get
            UseColColor = bUseColColor
        End Get
        Set(ByVal UseX As Boolean)
            ' Enabling allocates cColColor with one entry per column. ReDim without Preserve
            ' discards earlier colours even if already enabled, while disabling keeps the array.
            bUseColColor = UseX
            If UseX Then
                ReDim cColColor(nColCount - 1)
            End If
        End Set
    End Property

    '値が大きすぎてCSngできない時は元の値を返す
    Private Function CSngEx(ByVal v As Object) As String
        ' With On Error Resume Next, a failing CSng, such as a value beyond Single range, skips
        ' the second assignment. The function then returns v as a String; otherwise the
        ' Single-rounded text replaces it.
        On Error Resume Next
        CSngEx = v
        CSngEx = CStr(CSng(v))
    End Function


End Class
