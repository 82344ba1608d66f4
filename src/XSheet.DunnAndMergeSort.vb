' Adds statistics and sorting helpers to the sheet control: post-hoc rank tests, a sphericity
' correction, a matrix rank, and formula handlers that read comma-separated arguments. The
' pairwise tests (Conover on pooled ranks, Durbin–Conover on ranks within blocks) return a
' symmetric p-value matrix with 1 on the diagonal. Each p-value comes from sheet state: the
' statistic and degrees of freedom are stored with NumSet, then "p_t(...)" is evaluated with Eval
' and doubled. The formula handlers split their argument text with FindComma and evaluate each
' piece through CellEval. They return PARAM_* or DATA_LACK strings on bad input, and equDunn
' passes reshaped data on to the Dunn routines. A double-click handler fills text beside a
' neighbour column or row, and merge sorts order DoubleLong arrays in the direction set by
' bSortInv.
Partial Class XSheet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Ranks every cell flagged in fData (nonzero Byte) across all groups together, using mid-ranks
    ''' for ties, and gives a kGroups×kGroups matrix of two-sided p-values. It returns the 1×1
    ''' matrix {{-1}} when there are fewer than two groups or fewer than three valid values. A pair
    ''' that includes an empty group gets -1 in both cells.
    ''' </summary>
    Private Function ConoverPValues(ByVal dData(,) As Double, ByVal fData(,) As Byte, ByVal kGroups As Integer, ByVal mMax As Integer) As Double(,)
        Dim i As Integer, j As Integer
        Dim nCount As Integer, dAllData() As Double, nGroupIdx() As Integer, nIdx As Integer, dRanks() As Double, dSumInGroup As Double, dSumRanksSq As Double, dTieSum As Double
        Dim s As Integer, nTieSize As Integer, dAvgRank As Double
        Dim nGroupSize() As Integer, dGroupRankSum() As Double, nGroupId As Integer, dKRuskal As Double, dCorrection As Double
        Dim dDiffRank As Double, df As Double, dVariance As Double, dScale As Double, t As Double, pVal As Double
        Dim matrixPVals(,) As Double

        ' 有効データ件数を数える
        nCount = 0
        For i = 0 To kGroups - 1
            For j = 0 To mMax - 1
                If fData(i, j) Then nCount += 1
            Next
        Next
        ' This sentinel matrix has a different shape from the normal result, so callers must check
        ' its size before indexing pairs.
        If kGroups < 2 OrElse nCount < 3 Then Return New Double(,) {{-1.0}}

        ' 全データを 1 次元配列に格納し nGroupIdx() には各要素のグループインデックスを記録
        ReDim dAllData(nCount - 1), nGroupIdx(nCount - 1)
        nIdx = 0
        For i = 0 To kGroups - 1
            For j = 0 To mMax - 1
                If fData(i, j) Then
                    dAllData(nIdx) = dData(i, j)
                    nGroupIdx(nIdx) = i
                    nIdx += 1
                End If
            Next
        Next

        ' 昇順ソート
        Array.Sort(dAllData, nGroupIdx)

        ' 順位付け (平均ランク) & 結び目の和を計算
        ReDim dRanks(nCount - 1)
        ' At this point Array.Sort has reordered nGroupIdx in step with the values, so each rank
        ' still maps to its group. dSumInGroup collects the sum of squared ranks over all values,
        ' and dTieSum collects Σ(t³−t) over tie blocks.
        dSumInGroup = 0
        dTieSum = 0
        i = 0
        Do While i < nCount
            j = i
            ' Equal values are adjacent after sorting, so a tie block grows while the next value
            ' equals the block's first value.
            Do While j + 1 < nCount AndAlso dAllData(j + 1) = dAllData(i)
                j += 1
            Loop
            nTieSize = j - i + 1
            ' Example: sorted 5,7,7,9 gives a block of 7s at i=1, j=2, so each gets rank
            ' (2+3)/2=2.5 and the block adds 2³−2=6 to dTieSum.
            dAvgRank = ((i + 1) + (j + 1)) / 2.0
            ' 結び目補正用に Σ(t^3 - t) を計算
            If nTieSize > 1 Then dTieSum += (nTieSize * nTieSize * nTieSize - nTieSize)
            ' 同順位には平均ランクを割り当て、ランク二乗和を計算
            For s = i To j
                dRanks(s) = dAvgRank
                dSumInGroup += dAvgRank * dAvgRank
            Next
            i = j + 1
        Loop

        ' 各グループのサイズとランク和を取得
        ReDim nGroupSize(kGroups - 1), dGroupRankSum(kGroups - 1)
        ' Group sizes and rank sums are rebuilt from the labels that travelled with the sorted
        ' values.
        For i = 0 To nCount - 1
            nGroupId = nGroupIdx(i)
            nGroupSize(nGroupId) += 1
            dGroupRankSum(nGroupId) = dGroupRankSum(nGroupId) + dRanks(i)
        Next

        ' Kruskal–Wallis 統計量 (H) の計算
        dKRuskal = 0
        For i = 0 To kGroups - 1
            If nGroupSize(i) > 0 Then
                dKRuskal += dGroupRankSum(i) * dGroupRankSum(i) / nGroupSize(i) 'n_i*meanRank_i*meanRank_i
            End If
        Next
        ' H = 12/(N(N+1))·ΣR_i²/n_i − 3(N+1).
        dKRuskal = 12.0 * dKRuskal / (nCount * (nCount + 1.0)) - 3 * (nCount + 1.0)
        If dTieSum > 0 Then
            ' The correction is 1 − Σ(t³−t)/(N³−N), computed in Double. When every value ties it
            ' equals 0 and H is left uncorrected.
            dCorrection = 1.0 - dTieSum / (CDbl(nCount) * CDbl(nCount) * nCount - nCount)
            If dCorrection > 0 Then dKRuskal = dKRuskal / dCorrection
        End If

        ' 分散推定値 S^2 の計算
        dSumRanksSq = (nCount * (nCount + 1.0) * (nCount + 1.0)) / 4.0
        dVariance = (dSumInGroup - dSumRanksSq) / (nCount - 1.0)
        ' Degrees of freedom for the t reference are N−k.
        df = nCount - kGroups

        ' ペアごとの p 値行列を作成
        ReDim matrixPVals(kGroups - 1, kGroups - 1)
        For i = 0 To kGroups - 1
            matrixPVals(i, i) = 1.0
        Next
        For i = 0 To kGroups - 2
            If nGroupSize(i) = 0 Then
                For j = i + 1 To kGroups - 1
                    matrixPVals(i, j) = -1.0
                    matrixPVals(j, i) = -1.0
                Next
            Else
                For j = i + 1 To kGroups - 1
                    If nGroupSize(j) = 0 Then
                        matrixPVals(i, j) = -1.0
                        matrixPVals(j, i) = -1.0
                    Else
                        dDiffRank = (dGroupRankSum(i) / nGroupSize(i)) - (dGroupRankSum(j) / nGroupSize(j))
                        ' t = |mean-rank difference| / √(S²·(N−1−H)/(N−k)·(1/n_i+1/n_j)).
                        dScale = (nCount - 1.0 - dKRuskal) / (CDbl(nCount) - kGroups)
                        t = Math.Abs(dDiffRank / Math.Sqrt(dVariance * dScale * ((1.0 / nGroupSize(i)) + (1.0 / nGroupSize(j)))))

                        ' The statistic reaches p_t only through the sheet variables T and DF, so
                        ' these names are overwritten on every pair.
                        NumSet("T", t)
                        NumSet("DF", df)
                        pVal = Eval("p_t(T,DF)").Real
                        ' The variable t is reused here to hold the doubled, two-sided p-value.
                        t = 2 * pVal
                        matrixPVals(i, j) = t
                        matrixPVals(j, i) = t
                    End If
                Next
            End If
        Next
        Return matrixPVals

    End Function

    ''' <summary>
    ''' Reads dData as k treatments by m blocks, ranks the k values within each block, and compares
    ''' mean ranks per treatment. Every path returns a k×k matrix with 1 on the diagonal. When
    ''' k&lt;2 or m&lt;2 only the diagonal is filled.
    ''' </summary>
    Private Function DurbinConoverPValues(ByRef dData(,) As Double, ByVal kGroups As Integer, ByVal mMax As Integer) As Double(,)
        Dim k As Integer = kGroups
        Dim m As Integer = mMax
        Dim idx As Integer, j As Integer
        Dim i As Integer

        Dim pValues(k - 1, k - 1) As Double
        Dim sumRank(k - 1) As Double
        Dim tempRank(k - 1) As Double
        Dim rankValues(k - 1) As Double
        Dim tieCorrection As Double
        Dim A_squared As Double, D_squared As Double
        Dim decisionVal As Double
        Dim SE As Double
        Dim DF As Double

        ' The diagonal is set before the early returns so that every returned matrix carries it.
        For i = 0 To k - 1
            For j = 0 To k - 1
                If i = j Then pValues(i, j) = 1
            Next
        Next

        ' 1) k<2 または m<2 のときは計算しない
        If k < 2 OrElse m < 2 Then Return pValues

        For idx = 0 To m - 1
            For j = 0 To k - 1
                tempRank(j) = dData(j, idx)
            Next
            ' Each column idx is one block. tieCorrection is passed ByRef and keeps adding over
            ' all blocks, so it ends as the total Σ(t³−t).
            RankWithTies0(tempRank, rankValues, k, tieCorrection)
            For j = 0 To k - 1
                sumRank(j) = sumRank(j) + rankValues(j)
            Next
        Next

        ' 3) 平均順位を算出
        Dim meanRank(k - 1) As Double
        For j = 0 To k - 1
            meanRank(j) = sumRank(j) / m
        Next

        ' 4) A_squared を Conoverの式で計算 (同順位補正tieCorrection使用)
        A_squared = 1.0 - tieCorrection / (m * (Math.Pow(k, 3) - k))
        If A_squared <= 0 Then A_squared = 1.0

        ' 5) D_squared (標準化用の分散相当)
        D_squared = Math.Sqrt((k * (k + 1.0) / (6.0 * m)) * A_squared)

        ' D_squaredが0以下(不正)だと計算できないので対角のみ 1 の行列を返す
        If D_squared <= 0 Then Return pValues

        ' 6) 自由度 (m-1)*(k-1)
        DF = CDbl(m - 1) * CDbl(k - 1)

        ' The df is (m−1)(k−1); e.g. k=3, m=4 gives 6.
        For i = 0 To k - 2
            For j = i + 1 To k - 1
                ' t検定統計量
                NumSet("t", Math.Abs(meanRank(i) - meanRank(j)) / D_squared)
                ' The same NumSet/Eval route as the Conover test, here with the lowercase names t
                ' and df.
                NumSet("df", DF)
                decisionVal = Eval("p_t(t,df)").Real
                SE = 2.0 * decisionVal
                ' The doubled one-tail value is capped so that it stays a probability.
                If SE > 1.0 Then SE = 1.0
                pValues(i, j) = SE
                pValues(j, i) = SE
            Next
        Next
        Return pValues
    End Function


    ''' <summary>
    ''' 値を順位に並び替え（タイを中間順位にする）
    ''' ranks() に中間順位を格納し、tieSum にタイの補正項を加算
    ''' </summary>
    Private Sub RankWithTies0(ByRef vals() As Double, ByRef ranks() As Double, ByVal k As Integer, ByRef tieSum As Double)
        Dim i As Integer, m As Integer, start As Integer, count As Integer
        ' rank2 starts as 0..k−1 and is sorted by value, so vals is left unchanged. Ranks are
        ' written back through rank2 to the original positions. tieSum is only added to; the
        ' caller must zero it.
        Dim rank2(k - 1) As Integer
        For i = 0 To k - 1
            rank2(i) = i
        Next

        ' 今回の定義は昇順
        ' 添字配列 rank2 を vals の値でソートする（クイックソート）
        QuickSortIdxByVals0(vals, rank2, 0, k - 1)

        ' タイブロックの処理
        i = 0
        Do While i <= k - 1
            start = i
            ' Extends the block while the next value in sorted order equals the block's first
            ' value.
            Do While start < k - 1
                If vals(rank2(start + 1)) <> vals(rank2(i)) Then Exit Do
                start += 1
            Loop
            ' The average of 1-based positions i+1..start+1 is (i+start+2)/2. Example: vals
            ' 3,1,3,2 sort to indices 1,3,0,2; the 3s at positions 2–3 both get 3.5 and tieSum
            ' gains 6.
            count = start - i + 1

            ' 順位の平均値を計算
            Dim avgRank As Double = (CDbl(i) + CDbl(start) + 2.0) / 2.0

            ' 同じ値に対して平均順位を与える
            For m = i To start
                ranks(rank2(m)) = avgRank
            Next

            ' タイブロックが2以上の場合、タイの補正項を加算
            If count >= 2 Then
                tieSum += (Math.Pow(count, 3) - count)
            End If
            i = start + 1
        Loop
    End Sub

    ''' <summary>
    ''' Sorts idx(lo..hi) in place so that vals(idx(·)) ascends, using the middle element's value as
    ''' pivot. Equal values may end in any order, which does not change the mid-ranks.
    ''' </summary>
    Private Sub QuickSortIdxByVals0(ByRef vals() As Double, ByRef idx() As Integer, ByVal lo As Integer, ByVal hi As Integer)
        Dim i As Integer = lo
        Dim j As Integer = hi
        Dim pivot As Double
        Dim tmp As Integer

        pivot = vals(idx((lo + hi) \ 2))

        ' Both scans stop at values equal to the pivot, so i and j halt inside the range. After
        ' the loop j<i splits the range into two parts.
        While i <= j
            Do While vals(idx(i)) < pivot
                i += 1
            Loop
            Do While vals(idx(j)) > pivot
                j -= 1
            Loop

            If i <= j Then
                tmp = idx(i)
                idx(i) = idx(j)
                idx(j) = tmp
                i += 1
                j -= 1
            End If
        End While

        ' Recurses only into parts with more than one element.
        If lo < j Then QuickSortIdxByVals0(vals, idx, lo, j)
        If i < hi Then QuickSortIdxByVals0(vals, idx, i, hi)
    End Sub

    ''' <summary>
    ''' Greenhouse–Geisser の補正係数イプシロンを算出する関数
    ''' </summary>
    ''' <param name="cov">処理数 k の共分散行列 (k×k)</param>
    ''' <returns>補正係数イプシロン (0 < epsilon ≤ 1)</returns>
    Private Function GG_Epsilon(cov(,) As Double) As Double
        ' Returns -1 for a null or non-square matrix, for k<2, and when tr(M²) is zero. Otherwise
        ' it returns ε in [1/(k−1), 1].
        If cov Is Nothing Then
            Return -1.0
        End If

        Dim k As Integer = cov.GetLength(0)
        If k <> cov.GetLength(1) OrElse k < 2 Then
            Return -1.0
        End If

        ' 正規化定数 c = 1/k
        Dim c As Double = 1.0 / k

        ' 直交対比行列の構築 (k×k):
        '   i == j の場合 : 1 - 1/k
        '   i != j の場合 : -(1/k)
        '
        Dim contrast(k - 1, k - 1) As Double
        Dim i As Integer, j As Integer, m As Integer
        ' C = I − J/k removes row and column means. Example: k=2 gives [[0.5,−0.5],[−0.5,0.5]].
        For i = 0 To k - 1
            For j = 0 To k - 1
                If i = j Then
                    contrast(i, j) = 1 - c
                Else
                    contrast(i, j) = -c
                End If
            Next
        Next

        ' 共分散行列 cov の前後で対比行列を適用:   M = C * cov * C^T
        '   cov は対称行列なので C^T = C として計算
        '   対比行列を用いた変換後の共分散行列 M (k×k)
        Dim T1(k - 1, k - 1) As Double
        ' T1 = C·cov.
        For i = 0 To k - 1
            For j = 0 To k - 1
                Dim sum As Double = 0.0
                For m = 0 To k - 1
                    sum += contrast(i, m) * cov(m, j)
                Next
                T1(i, j) = sum
            Next
        Next

        Dim transformed(k - 1, k - 1) As Double
        ' M = T1·C, the double-centered covariance.
        For i = 0 To k - 1
            For j = 0 To k - 1
                Dim sum As Double = 0.0
                For m = 0 To k - 1
                    sum += T1(i, m) * contrast(m, j)
                Next
                transformed(i, j) = sum
            Next
        Next

        ' Greenhouse–Geisser の補正係数の計算:
        '   epsilon_GG = ( tr(M) )^2 / [ (k-1) * tr(M^2) ]
        '   ※ただし、0 < epsilon_GG ≤ 1 で、下限は 1/(k-1)
        '
        Dim trM As Double = 0.0
        For i = 0 To k - 1
            trM += transformed(i, i)
        Next

        ' Summing squares of all entries gives tr(M²) because M is symmetric when cov is.
        Dim trM2 As Double = 0.0
        For i = 0 To k - 1
            For j = 0 To k - 1
                trM2 += transformed(i, j) * transformed(i, j)
            Next
        Next

        If trM2 <= 0.0 Then
            Return -1.0
        End If

        Dim eps As Double = (trM * trM) / ((k - 1) * trM2)

        ' 下限は 1/(k-1)、上限は 1
        Dim epsMin As Double = 1.0 / (k - 1)
        ' Clamped into [1/(k−1), 1]; e.g. k=4 raises anything below 1/3 to 1/3.
        If eps < epsMin Then eps = epsMin
        If eps > 1.0 Then eps = 1.0

        Return eps
    End Function

    ''' <summary>
    ''' Takes exactly three comma-separated expressions, e.g. "F1, 3, 20", evaluates each as a
    ''' formula, and passes the numbers to p_f. An empty piece returns PARAM_LACK, a fourth piece
    ''' PARAM_TOOMANY, and fewer than three pieces or a non-numeric result PARAM_INVALID.
    ''' </summary>
    Private Function equProbF(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim n As Integer
        Dim ttag As String, ret As String

        ' The slicing treats n as the 1-based comma position: Substring(n) is the text after it
        ' and Substring(0, n−1) the text before.
        n = FindComma(tt)
        If n > 0 Then
            ttag = tt.Substring(n).Trim()
            tt = tt.Substring(0, n - 1).Trim()
            n = FindComma(ttag)
            If n > 0 Then
                ret = ttag.Substring(n).Trim()
                ttag = ttag.Substring(0, n - 1).Trim()
                n = FindComma(ret)
                If n = 0 Then
                    If String.IsNullOrEmpty(tt) OrElse String.IsNullOrEmpty(ttag) OrElse String.IsNullOrEmpty(ret) Then
                        Return PARAM_LACK
                    Else
                        ' The "=" prefix makes CellEval read each piece as a formula relative to
                        ' the calling cell and depth.
                        tt = CellEval("=" & tt, nIndexC, nIndexR, nDepth)
                        ttag = CellEval("=" & ttag, nIndexC, nIndexR, nDepth)
                        ret = CellEval("=" & ret, nIndexC, nIndexR, nDepth)
                        If IsNumeric(tt) AndAlso IsNumeric(ttag) AndAlso IsNumeric(ret) Then
                            Return p_f(Val(tt), Val(ttag), Val(ret))
                        Else
                            Return PARAM_INVALID
                        End If
                    End If
                Else
                    Return PARAM_TOOMANY
                End If
            End If
        End If
        Return PARAM_INVALID
    End Function

    ''' <summary>
    ''' The two-argument form of equProbF: "t, df" is evaluated and passed to p_t, with the same
    ''' error strings.
    ''' </summary>
    Private Function equProbT(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim n As Integer
        Dim ttag As String

        n = FindComma(tt)
        If n > 0 Then
            ttag = tt.Substring(n).Trim()
            tt = tt.Substring(0, n - 1).Trim()
            n = FindComma(ttag)
            If n = 0 Then
                If String.IsNullOrEmpty(tt) OrElse String.IsNullOrEmpty(ttag) Then
                    Return PARAM_LACK
                Else
                    tt = CellEval("=" & tt, nIndexC, nIndexR, nDepth)
                    ttag = CellEval("=" & ttag, nIndexC, nIndexR, nDepth)
                    If IsNumeric(tt) AndAlso IsNumeric(ttag) Then
                        Return p_t(Val(tt), Val(ttag))
                    Else
                        Return PARAM_INVALID
                    End If
                End If
            Else
                Return PARAM_TOOMANY
            End If
        End If
        Return PARAM_INVALID
    End Function

    ''' <summary>
    ''' Accepts one matrix argument, loaded by MVal into data with a validity mask m. Any message
    ''' from MVal is returned as the result. The integer rank is returned as text.
    ''' </summary>
    Private Function equMRank(ByVal t As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim data(,) As Double
        Dim m(,) As Byte
        Dim msg As String

        ' Any top-level comma means extra arguments.
        If InStrComma2(1, t) > 0 Then Return PARAM_TOOMANY

        msg = MVal(t, nIndexC, nIndexR, nDepth, data, m, True)
        If Not String.IsNullOrEmpty(msg) Then Return msg

        Return MatrixRank_Gauss(data)
    End Function

    ''' <summary>
    ''' Copies A and runs Gaussian elimination with partial pivoting on the copy. The rank is the
    ''' count of pivot columns, and A itself is not changed.
    ''' </summary>
    Public Function MatrixRank_Gauss(ByRef A(,) As Double, Optional tol As Double = -1.0) As Integer
        ' --- 引数:
        '   A(,) : 行列A (ByRef)
        '   tol  : 0とみなすしきい値。マイナスの場合は
        '          max(|A(i,j)|) * 1e-12 * max(Rows, Cols) 相当を使う。

        Dim rL As Integer = LBound(A, 1)
        Dim rU As Integer = UBound(A, 1)
        Dim cL As Integer = LBound(A, 2)
        Dim cU As Integer = UBound(A, 2)

        '行数・列数
        Dim rowsN As Integer = rU - rL + 1
        Dim colsN As Integer = cU - cL + 1

        If rowsN <= 0 Or colsN <= 0 Then
            ' サイズ0なら rank=0
            Return 0
        End If

        ' 作業行列に複製
        Dim M(rU, cU) As Double
        ' The work matrix is sized 0..rU, 0..cU, so it also covers arrays whose lower bounds are
        ' above zero.
        Dim r As Integer, c As Integer, cc As Integer
        For r = rL To rU
            For c = cL To cU
                M(r, c) = A(r, c)
            Next
        Next

        If tol < 0 Then
            ' 自動でしきい値を決める
            ' 最大絶対値 * 1e-12 * max(行・列数)
            Dim maxVal As Double = 0
            For r = rL To rU
                For c = cL To cU
                    Dim av As Double = Math.Abs(M(r, c))
                    If av > maxVal Then maxVal = av
                Next
            Next
            ' The largest magnitude is floored at 1. Example: a 3×5 matrix with max 200 gives tol
            ' = 1e-12·200·5 = 1e-9.
            tol = 1.0E-12 * IIf(maxVal > 1.0, maxVal, 1.0) * IIf(rowsN > colsN, rowsN, colsN)
        End If

        Dim rankVal As Integer = 0
        Dim currentRow As Integer = rL    '行基準
        Dim pivotColFound As Integer
        For c = cL To cU
            '列 c で pivot を探す (currentRow 以降)
            pivotColFound = -1
            ' The largest magnitude at or below currentRow becomes the pivot. A column without one
            ' above tol is skipped without advancing the row.
            Dim maxAbs As Double = 0.0
            For r = currentRow To rU
                Dim av As Double = Math.Abs(M(r, c))
                If av > maxAbs Then
                    maxAbs = av
                    pivotColFound = r
                End If
            Next

            '行各要素が0とみなせる閾値より小さい場合次の列へ
            If pivotColFound = -1 Or maxAbs <= tol Then
                Continue For
            End If

            '行を入れ替え (必要なら)
            If pivotColFound <> currentRow Then
                Dim temp As Double
                ' Swapping starts at column c because earlier columns are not read again.
                For cc = c To cU
                    temp = M(currentRow, cc)
                    M(currentRow, cc) = M(pivotColFound, cc)
                    M(pivotColFound, cc) = temp
                Next
            End If

            '前進消去
            Dim pivot As Double = M(currentRow, c)
            Dim i As Integer
            Dim factor As Double
            For i = currentRow + 1 To rU
                factor = M(i, c) / pivot
                ' 極小値ならゼロにする
                If Math.Abs(factor) <= tol Then
                    ' A negligible factor is treated as already eliminated and the row is left
                    ' untouched.
                    M(i, c) = 0.0
                    Continue For
                End If

                ' The eliminated entry is set to exactly zero rather than to a rounding residue.
                M(i, c) = 0.0
                For cc = c + 1 To cU
                    M(i, cc) = M(i, cc) - factor * M(currentRow, cc)
                Next
            Next

            rankVal += 1
            currentRow += 1
            ' Once every row has a pivot the rank cannot grow. Example: [[1,2],[2,4]] pivots on 2,
            ' zeroes the other row, and returns 1.
            If currentRow > rU Then
                Exit For
            End If
        Next

        Return rankVal
    End Function

    ''' <summary>
    ''' Arguments are data, orientation, then optionally two 1-based group numbers and a
    ''' repeated-measures flag. Examples: "D", "D,0", "D,0,1,3", "D,0,1,3,1", "D,0,,,1". It returns
    ''' the full upper-triangle p-value matrix, or a single p-value when a pair is given.
    ''' </summary>
    Private Function equDunn(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim n As Integer
        Dim nFirst As Integer = 0
        Dim nSecond As Integer = 0
        Dim nRepeated As Integer = 0
        Dim ttag As String = ""
        Dim g1tag As String = ""
        Dim rttag As String = ""
        Dim sttag As String = ""
        Dim data(,) As Double   '検定データ
        Dim m(,) As Byte
        Dim DRData(,) As Double   '検定結果の p 値行列

        Dim msg As String
        Dim nLotN As Integer
        Dim nDataN As Integer
        Dim kk As Integer
        Dim jj As Integer
        Dim SW1 As Boolean
        Dim nCount As Integer
        Dim nUsed As Integer
        Dim nSecondSens As Integer
        Dim dum(,) As Double, m1(,) As Byte

        ' Without any comma, nFirst stays 0 and the whole text is the data.
        n = FindComma(tt)
        If n > 0 Then
            ttag = tt.Substring(n).Trim()
            tt = tt.Substring(0, n - 1).Trim()
            n = FindComma(ttag)
            If n <> 0 Then
                g1tag = ttag.Substring(n).Trim()
                ttag = ttag.Substring(0, n - 1).Trim()
            End If
            If n = 0 AndAlso String.IsNullOrEmpty(ttag) Then Return PARAM_LACK
            ttag = CellEval("=" & ttag, nIndexC, nIndexR, nDepth)
            If Not IsNumeric(ttag) Then Return PARAM_INVALID
            nFirst = Val(ttag)
            If n <> 0 Then
                n = FindComma(g1tag)
                ' A third argument needs a fourth one, so "D,0,2" is incomplete.
                If n = 0 Then Return PARAM_LACK
                rttag = g1tag.Substring(n).Trim()
                g1tag = g1tag.Substring(0, n - 1).Trim()
                n = FindComma(rttag)
                If n <> 0 Then
                    sttag = rttag.Substring(n).Trim()
                    rttag = rttag.Substring(0, n - 1).Trim()
                    If FindComma(sttag) <> 0 Then Return PARAM_TOOMANY
                    If String.IsNullOrEmpty(sttag) Then Return PARAM_LACK
                    sttag = CellEval("=" & sttag, nIndexC, nIndexR, nDepth)
                    If Not IsNumeric(sttag) Then Return PARAM_INVALID
                    nRepeated = Val(sttag)
                End If
                ' Both group numbers may be blank only when the flag argument is present.
                If String.IsNullOrEmpty(g1tag) AndAlso String.IsNullOrEmpty(rttag) Then
                    If String.IsNullOrEmpty(sttag) Then Return PARAM_LACK
                ElseIf String.IsNullOrEmpty(g1tag) OrElse String.IsNullOrEmpty(rttag) Then
                    Return PARAM_LACK
                Else
                    g1tag = CellEval("=" & g1tag, nIndexC, nIndexR, nDepth)
                    rttag = CellEval("=" & rttag, nIndexC, nIndexR, nDepth)
                    If Not IsNumeric(g1tag) OrElse Not IsNumeric(rttag) Then Return PARAM_INVALID
                    nSecond = Val(g1tag)
                    nSecondSens = Val(rttag)
                    ' The two group numbers must be positive and different.
                    If nSecond < 1 OrElse nSecondSens < 1 OrElse nSecond = nSecondSens Then Return PARAM_INVALID
                End If
            End If
        End If

        msg = MVal(tt, nIndexC, nIndexR, nDepth, data, m, False)
        If Not String.IsNullOrEmpty(msg) Then Return msg

        nLotN = UBound(data, 1)
        nDataN = UBound(data, 2)
        '有効データ数のカウント
        nUsed = 0
        ' Orientation 0: each data column is a group. Rows with at least one flagged cell become
        ' columns of dum, and other rows are dropped.
        If nFirst = 0 Then  '因子が横配列のとき
            ReDim dum(nDataN, nLotN)
            ReDim m1(nDataN, nLotN)
            For jj = 0 To nLotN  '行数分ループ
                SW1 = False
                For kk = 0 To nDataN   '列数分ループ
                    If m(jj, kk) = 1 Then
                        nCount += 1
                        SW1 = True
                        Exit For
                    End If
                Next
                ' nCount and nUsed both grow once per kept line, so nCount ends equal to nUsed.
                If SW1 Then
                    For kk = 0 To nDataN
                        dum(kk, nUsed) = data(jj, kk)
                        m1(kk, nUsed) = m(jj, kk)
                    Next
                    nUsed += 1
                End If
            Next
            ' nLotN now holds the upper bound of the group dimension in dum.
            nLotN = nDataN
        Else    '因子が縦配列のとき
            ' Other orientation: each data row is a group, and columns with a flagged cell are
            ' kept.
            ReDim dum(nLotN, nDataN)
            ReDim m1(nLotN, nDataN)
            For kk = 0 To nDataN  '列数分ループ
                SW1 = False
                For jj = 0 To nLotN   '行数分ループ
                    If m(jj, kk) = 1 Then
                        nCount += 1
                        SW1 = True
                        Exit For
                    End If
                Next
                If SW1 Then
                    For jj = 0 To nLotN
                        dum(jj, nUsed) = data(jj, kk)
                        m1(jj, nUsed) = m(jj, kk)
                    Next
                    nUsed += 1
                End If
            Next
        End If
        ' Converts the upper bound to a group count.
        nLotN += 1

        ' At least two kept observation lines and three groups are required.
        If nCount <= 1 OrElse nLotN <= 2 Then Return DATA_LACK

        ' Only nUsed columns of dum are filled, and the repeated branch receives no mask.
        If nRepeated Then
            DRData = DunnRepeatPValues(dum, nLotN, nUsed)
        Else
            DRData = DunnPValues(dum, m1, nLotN, nUsed)
        End If
        ' Group numbers are 1-based. Example: "D,0,1,3" returns cell (0,2) of the matrix.
        If nSecond > 0 Then
            If nSecond > nLotN OrElse nSecondSens > nLotN Then Return PARAM_INVALID
            Dim one(0, 0) As Double
            one(0, 0) = DRData(nSecond - 1, nSecondSens - 1)
            Return MStrFull(one)
        End If
        ' m1 is reused as a mask that is 1 where row ≤ column. Example: for three groups row 0 is
        ' all ones and row 2 only its last cell.
        ReDim m1(nLotN - 1, nLotN - 1)
        For jj = 0 To nLotN - 1
            For kk = 0 To nLotN - 1
                m1(jj, kk) = IIf(jj <= kk, 1, 0)
            Next
        Next
        Return MStr(DRData, m1)
    End Function

    ''' <summary>
    ''' Acts only while the cursor is the cross. In text mode it copies the selected cell's text
    ''' into empty cells and stops at the first occupied target or at a gap in the guide line. With
    ''' Shift it fills rightward, guided by the row above; otherwise it fills downward, guided by
    ''' the column to the left.
    ''' </summary>
    Private Sub XSheet_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        Dim bUpdate As Boolean
        Dim t As String
        Dim j As Integer, k As Integer

        If Cursor IsNot Cursors.Cross Then Exit Sub
        If bTextMode Then
            t = dt(nSelCopyX, nSelCopyY)
            If Not String.IsNullOrEmpty(t) Then
                ' Example without Shift: text in column 2 row 0 and text in column 1 rows 1–3 fill
                ' column 2 rows 1–3, or fewer if one is occupied.
                If (ModifierKeys And Keys.Shift) Then
                    If nSelCopyY > 0 Then
                        For j = nSelCopyY - 1 To nSelCopyY - 1
                            If nSelCopyX < nColCount - 1 Then
                                For k = nSelCopyX + 1 To nColCount - 1
                                    If String.IsNullOrEmpty(dt(k, j)) OrElse Not String.IsNullOrEmpty(dt(k, nSelCopyY)) Then Exit For
                                    dt(k, nSelCopyY) = t
                                    bUpdate = True
                                Next
                            End If
                        Next
                    End If
                Else
                    If nSelCopyX > 0 Then
                        ' This loop runs once; j is just the guide column left of the selection.
                        For j = nSelCopyX - 1 To nSelCopyX - 1
                            If nSelCopyY < nRowCount - 1 Then
                                For k = nSelCopyY + 1 To nRowCount - 1
                                    If String.IsNullOrEmpty(dt(j, k)) OrElse Not String.IsNullOrEmpty(dt(nSelCopyX, k)) Then Exit For
                                    dt(nSelCopyX, k) = t
                                    bUpdate = True
                                Next
                            End If
                        Next
                    End If
                End If
            End If
            ' The sheet is redrawn only when at least one cell changed.
            If bUpdate Then UpdateSheet()
        End If
        ' Copy and mouse state are reset on every path past the cursor check, even when nothing
        ' was filled.
        bCopyingCell = False
        bMouseDown = False
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sorts arr in place by Value, descending when bSortInv is set, with a top-down merge sort.
    ''' Arrays of one element are left as they are.
    ''' </summary>
    Private Sub MergeSortDoubleLong(arr() As DoubleLong)
        Dim Lb As Integer = LBound(arr), Ub As Integer = UBound(arr), tmp() As DoubleLong

        If Ub > Lb Then
            ' tmp covers indices up to Ub, so any index inside [Lb, Ub] is valid in both arrays.
            ReDim tmp(Ub)
            MergeSortDoubleRec(arr, tmp, Lb, Ub)
        End If
    End Sub

    ''' <summary>
    ''' Sorts each half recursively, then merges them. Example: [3,1,2] ascending becomes [1,3] and
    ''' [2], then 1,2,3.
    ''' </summary>
    Private Sub MergeSortDoubleRec(arr() As DoubleLong, tmp() As DoubleLong, iLeft As Integer, iRight As Integer)
        Dim iMid As Long

        ' iLeft < iRight のときだけ意味がある。
        If iLeft < iRight Then
            ' 中央の要素番号を計算する。
            iMid = (iLeft + iRight) \ 2
            ' 前半部分のソートを行う。
            MergeSortDoubleRec(arr, tmp, iLeft, CInt(iMid))

            ' 後半部分のソートを行う。
            MergeSortDoubleRec(arr, tmp, CInt(iMid + 1), iRight)

            ' 前半と後半をマージする
            MergeDouble(arr, tmp, iLeft, CInt(iMid), iRight)
        End If
    End Sub

    ''' <summary>
    ''' Merges the sorted runs [iLeft,iMid] and [iMid+1,iRight] through tmp, then copies just that
    ''' span back. tmp is scratch shared by every recursion level.
    ''' </summary>
    Private Sub MergeDouble(arr() As DoubleLong, tmp() As DoubleLong, iLeft As Integer, iMid As Integer, iRight As Integer)
        Dim iPtr1 As Integer = iLeft, iPtr2 As Integer = iMid + 1, iTmpPtr As Integer = iLeft, i As Integer

        ' [iLeft, iMid] と [iMid + 1, iRight] をマージしながら、
        ' 小さい方から取り出し、その要素は tmp() に格納して行く。
        ' そして、最後にその内容を arr() に上書きする。

        If bSortInv Then
            '降順
            Do While iPtr1 <= iMid And iPtr2 <= iRight
                ' Using ≥ here, and ≤ in the ascending branch, takes the left element on equal
                ' values, which keeps the sort stable in both directions.
                If arr(iPtr1).Value >= arr(iPtr2).Value Then
                    ' iPtr1 のほうが大きい場合
                    tmp(iTmpPtr) = arr(iPtr1)
                    iPtr1 += 1
                Else
                    ' iPtr2 の方が大きい場合
                    tmp(iTmpPtr) = arr(iPtr2)
                    iPtr2 += 1
                End If
                iTmpPtr += 1
            Loop
        Else
            '昇順
            Do While iPtr1 <= iMid And iPtr2 <= iRight

                If arr(iPtr1).Value <= arr(iPtr2).Value Then
                    ' iPtr1 のほうが小さい場合
                    tmp(iTmpPtr) = arr(iPtr1)
                    iPtr1 += 1
                Else
                    ' iPtr2 の方が小さい場合
                    tmp(iTmpPtr) = arr(iPtr2)
                    iPtr2 += 1
                End If
                iTmpPtr += 1
            Loop
        End If

        ' 「iPtr1 <= iMid」 と 「iPtr2 <= iRight」 のどちらかが残っている。
        ' 残っている方に含まれる要素を、当該要素まで出力する。
        Do While iPtr1 <= iMid
            ' Only one of these tail loops copies anything, because the merge loop ended when one
            ' run was used up.
            tmp(iTmpPtr) = arr(iPtr1)
            iPtr1 += 1
            iTmpPtr += 1
        Loop
        Do While iPtr2 <= iRight
            tmp(iTmpPtr) = arr(iPtr2)
            iPtr2 += 1
            iTmpPtr += 1
        Loop

        ' 最後に tmp から arr へ上書きコピーする。
        For i = iLeft To iRight
            ' Writing back only [iLeft,iRight] leaves other spans of arr untouched.
            arr(i) = tmp(i)
        Next i
    End Sub

    ''' <summary>
    ''' Same driver as MergeSortDoubleLong, but the merging is done by MergeText.
    ''' </summary>
    Private Sub MergeSortTextLong(arr() As DoubleLong)
        Dim Lb As Integer = LBound(arr), Ub As Integer = UBound(arr), tmp() As DoubleLong

        If Ub > Lb Then
            ReDim tmp(Ub)
            MergeSortTextRec(arr, tmp, Lb, Ub)
        End If
    End Sub

    ''' <summary>
    ''' Same recursion as MergeSortDoubleRec, with MergeText doing the merge step.
    ''' </summary>
    Private Sub MergeSortTextRec(arr() As DoubleLong, tmp() As DoubleLong, iLeft As Integer, iRight As Integer)
        Dim iMid As Long

        ' iLeft < iRight のときだけ意味がある。
        If iLeft < iRight Then
            ' 中央の要素番号を計算する。
            iMid = (iLeft + iRight) \ 2
            ' 前半部分のソートを行う。
            MergeSortTextRec(arr, tmp, iLeft, CInt(iMid))

            ' 後半部分のソートを行う。
            MergeSortTextRec(arr, tmp, CInt(iMid + 1), iRight)

            ' 前半と後半をマージする
            MergeText(arr, tmp, iLeft, CInt(iMid), iRight)
        End If
    End Sub

End Class
