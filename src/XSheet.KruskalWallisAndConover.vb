' Computes p-values for rank-based tests on a sheet range: Kruskal-Wallis (exact enumeration or
' chi-square with tie correction), Conover pairwise comparisons, Holm or Sidak step-down
' adjustment, plus Friedman helpers that work on within-subject ranks. Each formula entry point
' splits its arguments at commas with FindComma, evaluates optional arguments as formulas in the
' calling cell's context with CellEval, loads the range with MVal into value and existence
' matrices, and compacts non-empty lines into group-major arrays before dispatching. The exact
' routines recurse over positions and share ByRef accumulators, undoing each change after the
' recursive call so every branch starts from the same state. The chi-square routines publish their
' statistic and degrees of freedom with NumSet and then read the p-value back through
' Eval("p_chi(...)").
Option Strict Off
Option Explicit On
Imports System.Math
Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Recurses over subjects, adding each of the nPat(subjPos) stored rank patterns
    ''' patternRank(ti,p,subj) to the running treatment rank sums. At a leaf it computes Friedman Q
    ''' = 12/(b k (k+1)) * sum R^2 - 3b(k+1), counting every leaf in totalComb and those reaching
    ''' Qobs in countGE. Each combination counts once, so countGE/totalComb is the share of pattern
    ''' combinations at least as extreme. Example: k=3, b=2, Rsum=(2,4,6) gives Qsum=56, 0.5*56=28,
    ''' minus 24, so Q=4.
    ''' </summary>
    Private Sub EnumFriedmanTies(ByVal subjPos As Integer, ByVal nSubj As Integer, ByVal nTreat As Integer, ByRef patternRank(,,) As Single, ByRef nPat() As Integer, ByRef Rsum() As Double, ByVal Qobs As Double, ByRef totalComb As Double, ByRef countGE As Double)
        If subjPos >= nSubj Then
            Dim Qsum As Double = 0
            Dim ti As Integer
            For ti = 0 To nTreat - 1
                Qsum = Qsum + Rsum(ti) * Rsum(ti)
            Next ti
            Dim k As Double = nTreat
            Dim b As Double = nSubj
            Dim Q As Double = (12 / (b * k * (k + 1))) * Qsum - 3 * b * (k + 1)
            totalComb = totalComb + 1
            ' The 1e-12 slack keeps a combination whose Q equals the observed value from being
            ' dropped by rounding.
            If Q >= Qobs - 1.0E-12 Then
                countGE = countGE + 1
            End If
            Return
        End If
        Dim p As Integer
        For p = 0 To nPat(subjPos) - 1
            Dim ti As Integer
            For ti = 0 To nTreat - 1
                Rsum(ti) += patternRank(ti, p, subjPos)
            Next ti
            EnumFriedmanTies(subjPos + 1, nSubj, nTreat, patternRank, nPat, Rsum, Qobs, totalComb, countGE)
            ' Subtracting the same pattern restores Rsum to its values on entry, so the next
            ' pattern p and the caller see unchanged sums.
            For ti = 0 To nTreat - 1
                Rsum(ti) -= patternRank(ti, p, subjPos)
            Next ti
        Next p
    End Sub

    ' Build all permutations of Integer n via recursion storing into pStore(j,p)

    Private Sub BuildPerm(ByVal nPos As Integer, ByVal nIn As Integer, ByRef p() As Integer, ByRef Used() As Integer, ByRef nPerm As Integer, ByRef pStore(,) As Integer)
        ' Writes every permutation of 0..nIn-1 as a column of pStore, in lexicographic order, so
        ' pStore needs at least nIn! columns and nPerm should start at the first free column. Used
        ' must be all zero on entry and is left that way. Example: nIn=3 writes 012, 021, 102,
        ' 120, 201, 210 into six columns.
        If nPos >= nIn Then
            Dim j As Long
            For j = 0 To nIn - 1
                pStore(j, nPerm) = p(j)
            Next j
            nPerm += 1
            Return
        End If
        Dim v As Long
        For v = 0 To nIn - 1
            If Used(v) = 0 Then
                Used(v) = 1
                p(nPos) = v
                BuildPerm(nPos + 1, nIn, p, Used, nPerm, pStore)
                Used(v) = 0
            End If
        Next v
    End Sub

    ' Check if a candidate ranking already has been enumerated (for Friedman-Ties dedup).

    Private Function PatternExists(ByRef patternRank(,,) As Single, ByVal subj As Integer, ByVal nTreat As Integer, ByVal nExist As Integer, ByRef candRank() As Single) As Boolean
        ' Compares the candidate against the first nExist patterns stored for subject subj,
        ' treating ranks within 1e-6 as equal, so float noise in averaged ranks does not create
        ' duplicate patterns.
        Dim k As Integer
        Dim ti As Integer
        For k = 0 To nExist - 1
            Dim same As Boolean = True
            For ti = 0 To nTreat - 1
                If Abs(patternRank(ti, k, subj) - candRank(ti)) > 0.000001 Then
                    same = False
                    Exit For
                End If
            Next ti
            If same Then Return True
        Next k
        Return False
    End Function

    ' Note: Friedman Test p-value by chi-square with Iman's correction.(with ties)

    Private Function FriedmanP_ChiSquare(ByVal nTreat As Integer, ByVal nSubj As Integer, ByRef dRank(,) As Single, ByVal bStatValue As Boolean) As Double
        ' dRank(ti,si) must already hold within-subject ranks. Q is built from treatment rank
        ' sums, then divided by the tie factor. Example: one subject with ranks 1.5,1.5,3 has one
        ' tie group of size 2, adding 8-2=6; with nf=1 and k=3 the denominator is 24, so adj =
        ' 1-6/24 = 0.75 and Q grows by a factor 4/3.
        Dim si As Integer
        Dim ti As Integer
        Dim kf As Double = CDbl(nTreat)
        Dim nf As Double = CDbl(nSubj)
        Dim Qsum As Double = 0
        For ti = 0 To nTreat - 1
            Dim Rsum As Double = 0
            For si = 0 To nSubj - 1
                Rsum = Rsum + dRank(ti, si)
            Next si
            Qsum = Qsum + Rsum * Rsum
        Next ti
        Dim Q As Double = (12 / (nf * kf * (kf + 1))) * Qsum - 3 * nf * (kf + 1)
        ' Tie correction:
        ' For each subject, count tied values. Each tie group of size t contributes (t^3 - t).
        ' Adjusted denominator: d = 1 - (sum_subjects sum_ties (t^3 - t)) / (nf*(k^3 - k))
        Dim tieSum As Double = 0
        ' One buffer of nTreat values is reused for every subject; sorting it puts tied ranks next
        ' to each other.
        Dim v(nTreat - 1) As Single
        For si = 0 To nSubj - 1
            For ti = 0 To nTreat - 1
                v(ti) = dRank(ti, si)
            Next ti
            ' Simple sort (small n)
            SortSingle(v, nTreat)
            Dim j As Integer = 0
            While j < nTreat
                Dim gsz As Integer = 1
                Do While (j + gsz) < nTreat
                    ' A tie run grows while values stay within 1e-4 of the run's first value.
                    If Math.Abs(v(j + gsz) - v(j)) >= 0.0001 Then Exit Do
                    gsz += 1
                Loop
                If gsz > 1 Then
                    tieSum += (Math.Pow(gsz, 3) - gsz)
                End If
                j += gsz
            End While
        Next si
        If tieSum > 0 Then
            Dim denom As Double = nf * (Math.Pow(kf, 3) - kf)
            Dim adj As Double = 1 - tieSum / denom
            ' adj reaches zero only when every subject is tied across all treatments; Q is then
            ' left unadjusted rather than divided by zero.
            If adj > 0 Then
                Q = Q / adj
            End If
        End If
        ' With bStatValue the corrected Q itself is returned; otherwise Q and df = k-1 are written
        ' into the evaluator's variables and the chi-square tail probability is read back.
        If bStatValue Then
            FriedmanP_ChiSquare = Q
        Else
            NumSet("Q", Q)
            NumSet("df", nTreat - 1)
            FriedmanP_ChiSquare = Eval("p_chi(Q,df)").Real
        End If
    End Function

    ''' <summary>
    ''' Ascending exchange sort of the first n elements; its quadratic cost is acceptable only for
    ''' the short per-subject rows it receives here.
    ''' </summary>
    Private Sub SortSingle(ByRef a() As Single, ByVal n As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim t As Single
        For i = 0 To n - 2
            For j = i + 1 To n - 1
                If a(j) < a(i) Then
                    t = a(i) : a(i) = a(j) : a(j) = t
                End If
            Next j
        Next i
    End Sub

    ' 1997/07/02
    ' Syntax: KW(mat)  or KW(mat,rank_correction,distr)

    Private Function equKruskalWallis(ByVal tt As String, ByVal nIndexC As Long, ByVal nIndexR As Long, ByVal nDepth As Long) As String
        ' Arguments are separated at the comma FindComma locates, used as a 1-based position: the
        ' text after it holds the remaining arguments and the text before it the range. A fourth
        ' argument returns PARAM_TOOMANY.
        Dim nLastComma As Integer, p As String, nP As Integer, pe As String
        Dim bAutomatic As Boolean, distType As Integer
        nLastComma = FindComma(tt)
        If nLastComma > 0 Then
            p = tt.Substring(nLastComma).Trim ' p is another parameter
            tt = tt.Substring(0, nLastComma - 1).Trim '  tt is range string
            nLastComma = FindComma(p)
            If nLastComma > 0 Then
                pe = p.Substring(nLastComma).Trim '  pe = distr (if exists)
                p = p.Substring(0, nLastComma - 1).Trim ' p = rank correction
                If FindComma(pe) <> 0 Then
                    Return PARAM_TOOMANY
                End If
                If Not String.IsNullOrEmpty(pe) Then
                    ' Optional arguments are formulas evaluated relative to the calling cell, so
                    ' they may reference other cells.
                    pe = CellEval("=" & pe, nIndexC, nIndexR, nDepth)
                    If Not IsNumeric(pe) Then
                        Return PARAM_INVALID
                    Else
                        bAutomatic = True
                        ' An explicit third argument overrides automatic choice: 1 selects the
                        ' exact test, 2 returns the H statistic, and any other number the
                        ' chi-square p-value.
                        distType = Val(pe)
                    End If
                End If
            End If
            If Not String.IsNullOrEmpty(p) Then
                p = CellEval("=" & p, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(p) Then
                    Return PARAM_INVALID
                Else
                    nP = Val(p)
                End If
            End If

        End If
        Dim es As String, dat(,) As Double, exist(,) As Byte
        ' A non-empty string from MVal is an error message and is passed straight back as the cell
        ' result.
        es = MVal(tt, nIndexC, nIndexR, nDepth, dat, exist, False)
        If Not String.IsNullOrEmpty(es) Then Return es
        Dim nTreat As Integer, nSubj As Integer, si As Integer, ti As Integer, n As Integer
        nSubj = UBound(dat, 1)
        nTreat = UBound(dat, 2)
        Dim dat2(,) As Double, exist2(,) As Byte
        n = 0
        Dim bExistD As Boolean
        Dim nNotEmpty As Integer
        ' With the second argument zero or absent, columns are groups and rows are observations;
        ' each row containing at least one value is copied into dat2(group, observation). Any
        ' nonzero value transposes this so rows become groups.
        If nP = 0 Then
            ReDim dat2(nTreat, nSubj)
            ReDim exist2(nTreat, nSubj)
            For si = 0 To nSubj
                bExistD = False
                For ti = 0 To nTreat
                    If exist(si, ti) = 1 Then
                        bExistD = True
                        Exit For
                    End If
                Next ti
                If bExistD Then
                    For ti = 0 To nTreat
                        dat2(ti, n) = dat(si, ti)
                        exist2(ti, n) = exist(si, ti)
                        ' This counts every cell of a kept row, empty or not, so nNotEmpty
                        ' measures the compacted size rather than the number of values.
                        nNotEmpty += 1
                    Next ti
                    n += 1
                End If
            Next si
            nSubj = nTreat
        Else
            ReDim dat2(nSubj, nTreat)
            ReDim exist2(nSubj, nTreat)
            For ti = 0 To nTreat
                bExistD = False
                For si = 0 To nSubj
                    If exist(si, ti) = 1 Then
                        bExistD = True
                        Exit For
                    End If
                Next si
                If bExistD Then
                    For si = 0 To nSubj
                        dat2(si, n) = dat(si, ti)
                        exist2(si, n) = exist(si, ti)
                        nNotEmpty += 1
                    Next si
                    n = n + 1
                End If
            Next ti
        End If
        ' UBound gives the last index, so adding one turns it into the group count.
        nSubj += 1
        ' Fewer than three groups, or at most one counted cell, cannot support the test.
        If nNotEmpty <= 1 OrElse nSubj <= 2 Then Return DATA_LACK

        ' Two-group input is already rejected, so the automatic exact path applies only to exactly
        ' three groups with at most 15 counted cells, which keeps the enumeration small.
        If Not bAutomatic AndAlso nSubj <= 3 AndAlso nNotEmpty <= 15 Then distType = 1
        Select Case distType
            Case 1
                ' Option Strict Off lets these Double p-values convert implicitly to the String
                ' result.
                Return KruskalWallisP_Exact(nSubj, n, dat2, exist2)
            Case 2
                Return CStr(KruskalWallisP_ChiSquare(nSubj, n, dat2, exist2, True))
            Case Else
                Return KruskalWallisP_ChiSquare(nSubj, n, dat2, exist2, False)
        End Select
    End Function

    ' 1997/07/02
    ' Syntax: Con(mat)  or  Con(mat,rank_correction)  or  Con(mat,rank_correction,i,j)

    Private Function equConover(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        ' The optional third and fourth arguments are 1-based group numbers for a single pairwise
        ' result; both must be present, distinct and at least 1, and are checked against the group
        ' count after loading.
        Dim nLastComma As Integer, p As String, pew As String, nP As Integer
        Dim pe As String, i As Integer, j As Integer
        nLastComma = FindComma(tt)
        If nLastComma > 0 Then
            p = tt.Substring(nLastComma).Trim '                 p is another parameter
            tt = tt.Substring(0, nLastComma - 1).Trim '         tt is range string
            nLastComma = FindComma(p)
            If nLastComma > 0 Then
                pew = p.Substring(nLastComma).Trim '        pew is the pair of groups for the paired comparison
                p = p.Substring(0, nLastComma - 1).Trim ' p is rank correction
                nLastComma = FindComma(pew)
                If nLastComma = 0 Then
                    ' A third argument without a fourth is reported as missing rather than
                    ' ignored.
                    Return PARAM_LACK
                Else
                    pe = pew.Substring(nLastComma).Trim '        pe = group j for the paired comparison
                    pew = pew.Substring(0, nLastComma - 1).Trim ' pew = group i
                End If
                If FindComma(pe) <> 0 Then
                    Return PARAM_TOOMANY
                End If
                If String.IsNullOrEmpty(pew) OrElse String.IsNullOrEmpty(pe) Then Return PARAM_LACK
                pew = CellEval("=" & pew, nIndexC, nIndexR, nDepth)
                pe = CellEval("=" & pe, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(pew) OrElse Not IsNumeric(pe) Then Return PARAM_INVALID
                i = CInt(Val(pew))
                j = CInt(Val(pe))
                If i < 1 OrElse j < 1 OrElse i = j Then Return PARAM_INVALID
            End If
            If Not String.IsNullOrEmpty(p) Then
                p = CellEval("=" & p, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(p) Then
                    Return PARAM_INVALID
                Else
                    nP = CInt(Val(p))
                End If
            End If

        End If
        Dim msg As String, dat(,) As Double, exist(,) As Byte
        msg = MVal(tt, nIndexC, nIndexR, nDepth, dat, exist, False)
        If Not String.IsNullOrEmpty(msg) Then Return msg
        Dim nTreat As Integer, nSubj As Integer, si As Integer, ti As Integer
        Dim n As Integer, nNotEmpty As Integer
        nSubj = UBound(dat, 1)
        nTreat = UBound(dat, 2)
        Dim dat2(,) As Double, exist2(,) As Byte, bExistD As Boolean
        n = 0
        ' Same orientation rule as the Kruskal-Wallis entry point, but nNotEmpty here counts kept
        ' lines instead of cells.
        If nP = 0 Then
            ReDim dat2(nTreat, nSubj)
            ReDim exist2(nTreat, nSubj)
            For si = 0 To nSubj
                bExistD = False
                For ti = 0 To nTreat
                    If exist(si, ti) = 1 Then
                        nNotEmpty += 1
                        bExistD = True
                        Exit For
                    End If
                Next ti
                If bExistD Then
                    For ti = 0 To nTreat
                        dat2(ti, n) = dat(si, ti)
                        exist2(ti, n) = exist(si, ti)
                    Next ti
                    n = n + 1
                End If
            Next si
            nSubj = nTreat
        Else
            ReDim dat2(nSubj, nTreat)
            ReDim exist2(nSubj, nTreat)
            For ti = 0 To nTreat
                bExistD = False
                For si = 0 To nSubj
                    If exist(si, ti) = 1 Then
                        nNotEmpty += 1
                        bExistD = True
                        Exit For
                    End If
                Next si
                If bExistD Then
                    For si = 0 To nSubj
                        dat2(si, n) = dat(si, ti)
                        exist2(si, n) = exist(si, ti)
                    Next si
                    n = n + 1
                End If
            Next ti
        End If
        nSubj = nSubj + 1
        If nNotEmpty <= 1 OrElse nSubj <= 2 Then Return DATA_LACK
        Dim dp(,) As Double
        ' dp holds one value per pair of groups, indexed by zero-based group numbers.
        dp = ConoverPValues(dat2, exist2, nSubj, n)
        Dim p2(,) As Byte
        If i > 0 Then
            If i > nSubj OrElse j > nSubj Then Return PARAM_INVALID
            Dim dd(0, 0) As Double
            ' Converting the 1-based group numbers to zero-based indices selects one entry,
            ' returned as a 1x1 matrix.
            dd(0, 0) = dp(i - 1, j - 1)
            Return MStrFull(dd)
        End If
        ReDim p2(nSubj - 1, nSubj - 1)
        For si = 0 To nSubj - 1
            For ti = 0 To nSubj - 1
                ' VB converts True to -1, so negating the comparison flags the diagonal and upper
                ' triangle with 1 and the lower triangle with 0. For three groups the cells (0,0),
                ' (0,1), (0,2), (1,1), (1,2) and (2,2) are flagged.
                p2(si, ti) = CByte((-(si <= ti)))
            Next ti
        Next si
        Return MStr(dp, p2)
    End Function

    ' KruskalWallisP
    ' get Pr(X>=t | H[0]) exactly;
    ' This is intended for small sample cases.

    Private Function KruskalWallisP_Exact(ByVal nGroup As Integer, ByVal nSubj As Integer, ByRef dat(,) As Double, ByRef exist(,) As Byte) As Double
        ' Pools existing values, sorts them with their group labels and assigns midranks. It then
        ' enumerates every way to relabel the sorted ranks with the same group sizes. With N
        ' fixed, H rises with sum R^2/n, so comparing that sum to the observed one decides
        ' extremeness. The number of leaves is N!/(n1!...nk!); sizes 5,5,5 already give 756756.
        Dim ni As Integer, ti As Integer
        Dim nv As Integer = 0
        For ti = 0 To nGroup - 1
            For ni = 0 To nSubj - 1
                ' exist is a Byte flag; any nonzero value counts as present.
                If exist(ti, ni) Then nv += 1
            Next ni
        Next ti
        If nv <= 0 Then Return 1.0 ' no data (very rare case)
        Dim a() As Double, g() As Integer, k As Integer
        ReDim a(nv - 1)
        ReDim g(nv - 1)
        k = 0
        For ti = 0 To nGroup - 1
            For ni = 0 To nSubj - 1
                If exist(ti, ni) Then
                    a(k) = dat(ti, ni)
                    g(k) = ti
                    k += 1
                End If
            Next ni
        Next ti
        SortDoubleWithGroup(a, g, 0, nv - 1)
        Dim rank() As Double
        ReDim rank(nv - 1)
        Dim i As Integer, j As Integer
        Dim cnt() As Integer, sumR() As Double
        i = 0
        While i < nv
            j = i + 1
            While j < nv
                If Math.Abs(a(j) - a(i)) >= 0.0000001 Then Exit While
                j += 1
            End While
            Dim tieCount As Integer = j - i
            ' Tied runs share the mean of their 1-based positions. Example: values 3,5,5,8 give
            ' i=1, j=3, so both 5s get (2+3)/2 = 2.5 and the ranks are 1, 2.5, 2.5, 4.
            Dim avgRank As Double = ((i + 1) + j) / 2
            For k = i To j - 1
                rank(k) = avgRank
            Next k
            i = j
        End While
        ReDim cnt(nGroup - 1)
        ReDim sumR(nGroup - 1)
        For i = 0 To nv - 1
            ti = g(i)
            If ti >= 0 And ti < nGroup Then
                cnt(ti) += 1
                sumR(ti) += rank(i)
            End If
        Next i
        Dim ngUsed As Integer = 0
        For ti = 0 To nGroup - 1
            If cnt(ti) > 0 Then ngUsed += 1
        Next ti
        ' With fewer than two non-empty groups there is nothing to compare, so p is reported as 1.
        If ngUsed < 2 Then Return 1.0
        ' Observed statistic term: sum of R^2/n over groups
        Dim sumTermObs As Double = 0
        For ti = 0 To nGroup - 1
            If cnt(ti) > 0 Then
                sumTermObs += (sumR(ti) * sumR(ti)) / cnt(ti)
            End If
        Next ti
        Dim cntLeft(nGroup - 1) As Integer
        Dim Rsum(nGroup - 1) As Double
        For ti = 0 To nGroup - 1
            cntLeft(ti) = cnt(ti)
            Rsum(ti) = 0
        Next ti
        Dim totalComb As Double = 0
        Dim countGE As Double = 0
        ' cntLeft is a working copy consumed as labels are placed, while cnt stays fixed as the
        ' divisor for each group's term.
        EnumKWExact(0, nv, nGroup, rank, cntLeft, Rsum, cnt, sumTermObs, totalComb, countGE)
        If totalComb > 0 Then
            Return countGE / totalComb
        Else
            Return 1.0
        End If
    End Function
    ' Enumerate all arrangements of tie-block ranks among groups considering multiplicity.
    Private Sub EnumKWExact(ByVal idx As Integer, ByVal nall As Integer, ByVal nGroup As Integer, ByRef rank() As Double, ByRef cntLeft() As Integer, ByRef Rsum() As Double, ByRef nInGroup() As Integer, ByVal sumTermObs As Double, ByRef totalComb As Double, ByRef countGE As Double)
        ' Assigns rank(idx) to every group that still has room, recursing to the next sorted
        ' position and then restoring cntLeft and Rsum. Every complete labelling is one leaf with
        ' equal weight, so tied ranks are handled simply by the midrank values being summed.
        If idx >= nall Then
            Dim sumTerm As Double = 0
            For gi As Integer = 0 To nGroup - 1
                If nInGroup(gi) > 0 Then
                    sumTerm += (Rsum(gi) * Rsum(gi)) / nInGroup(gi)
                End If
            Next gi
            totalComb = totalComb + 1
            ' The 1e-12 slack counts labellings equal to the observed sum despite rounding.
            If sumTerm >= sumTermObs - 0.000000000001 Then countGE = countGE + 1
            Return
        End If
        For gi As Integer = 0 To nGroup - 1
            If cntLeft(gi) > 0 Then
                cntLeft(gi) -= 1
                Rsum(gi) += rank(idx)
                EnumKWExact(idx + 1, nall, nGroup, rank, cntLeft, Rsum, nInGroup, sumTermObs, totalComb, countGE)
                Rsum(gi) -= rank(idx)
                cntLeft(gi) += 1
            End If
        Next gi
    End Sub

    ''' <summary>
    ''' Quicksort with the middle element as pivot, sorting v ascending within lo..hi and applying
    ''' each swap to grp as well so every value keeps its group label. Equal values may change
    ''' order, which does not affect midranks.
    ''' </summary>
    Private Sub SortDoubleWithGroup(ByRef v() As Double, ByRef grp() As Integer, ByVal lo As Integer, ByVal hi As Integer)
        Dim low As Integer, high As Integer, median As Double, tp_1 As Double, tp_2 As Integer
        low = lo
        high = hi
        median = v((lo + hi) \ 2)
        Do While low <= high
            Do While v(low) < median : low = low + 1 : Loop
            Do While v(high) > median : high = high - 1 : Loop
            If low <= high Then
                tp_1 = v(low)
                v(low) = v(high)
                v(high) = tp_1
                tp_2 = grp(low)
                grp(low) = grp(high)
                grp(high) = tp_2
                low = low + 1
                high = high - 1
            End If
        Loop
        If lo < high Then SortDoubleWithGroup(v, grp, lo, high)
        If low < hi Then SortDoubleWithGroup(v, grp, low, hi)
    End Sub

    ' 1997/07/02
    ' Note: Kruskal-Wallis test p-value by chi-square distribution with tie correction.
    '       (method suggested by Conover or Hollander, 1999)

    '       Note that standard Kruskal=Wallis test assumes no-tie case, that is, X has continuous distr.
    '       When ties do exist, it is recomended to treat by (i) assigning average rank
    '       and (ii) performing a 'chi-square' tie-correction, if the sample size is sufficiently large.

    Private Function KruskalWallisP_ChiSquare(ByVal nGroup As Integer, ByVal nSubj As Integer, ByRef dat(,) As Double, ByRef exist(,) As Byte, ByVal bStatValue As Boolean) As Double
        ' Computes H = 12/(N(N+1)) * sum R^2/n - 3(N+1) from pooled midranks and divides it by 1 -
        ' sum(t^3-t)/(N^3-N). Example: values 3,5,5,8 have one tie of size 2, so dkh=6, the
        ' denominator is 60 and H is divided by 0.9. Degrees of freedom count only groups that
        ' hold data.
        Dim ni As Integer, ti As Integer
        Dim k As Integer = 0
        For ti = 0 To nGroup - 1
            For ni = 0 To nSubj - 1
                If exist(ti, ni) Then k += 1
            Next ni
        Next ti
        If k <= 0 Then Return 1.0
        Dim a() As Double, g() As Integer, i As Integer, j As Integer, m As Integer

        ReDim a(k - 1)
        ReDim g(k - 1)
        i = 0
        For ti = 0 To nGroup - 1
            For ni = 0 To nSubj - 1
                If exist(ti, ni) Then
                    a(i) = dat(ti, ni)
                    g(i) = ti
                    i = i + 1
                End If
            Next ni
        Next ti
        SortDoubleWithGroup(a, g, 0, k - 1)
        Dim rank() As Double
        ReDim rank(k - 1)
        i = 0
        Dim nt As Integer, r As Double, dkh As Double
        dkh = 0
        While i < k
            j = i + 1
            While j < k
                If Math.Abs(a(j) - a(i)) >= 0.0000001 Then Exit While
                j = j + 1
            End While
            nt = j - i
            r = ((i + 1) + j) / 2    ' Rank by mid-value
            For m = i To j - 1
                rank(m) = r
            Next m
            If nt > 1 Then dkh = dkh + (nt ^ 3 - nt)
            i = j
        End While
        ' ntiness accumulates each group's rank sum and ng its size.
        Dim ntiness() As Double, ng() As Integer
        ReDim ntiness(nGroup - 1)
        ReDim ng(nGroup - 1)
        For j = 0 To k - 1
            i = g(j)
            If i >= 0 And i < nGroup Then
                ntiness(i) = ntiness(i) + rank(j)
                ng(i) = ng(i) + 1
            End If
        Next j
        Dim nSum As Double = 0
        Dim ngv As Integer = 0
        For i = 0 To nGroup - 1
            If ng(i) > 0 Then
                ngv = ngv + 1
                nSum = nSum + (ntiness(i) * ntiness(i)) / ng(i)
            End If
        Next i
        If ngv < 2 Then Return 1.0
        Dim Q As Double, nKD As Double
        nKD = CDbl(k)
        Q = 12 / (nKD * (nKD + 1)) * nSum - 3 * (nKD + 1) ' X^2 value, also called H value (Q statistics)
        ' Tie correction.
        If dkh > 0 Then
            Dim denomHC As Double = (nKD ^ 3 - nKD)
            If denomHC <> 0 Then
                Dim adjH As Double = 1 - dkh / denomHC
                ' adjH is zero when all values are tied; H is then left uncorrected instead of
                ' dividing by zero.
                If adjH > 0 Then Q = Q / adjH
            End If
        End If
        If bStatValue Then
            KruskalWallisP_ChiSquare = Q
        Else
            ' The evaluator variables H and df are overwritten here before p_chi reads them.
            NumSet("H", Q)
            NumSet("df", ngv - 1)
            KruskalWallisP_ChiSquare = Eval("p_chi(H,df)").Real
        End If
    End Function

    ''' <summary>
    ''' Same middle-pivot quicksort as SortDoubleWithGroup, carrying both row and column indices so
    ''' each sorted p-value can be written back to its original cell.
    ''' </summary>
    Private Sub QSortHolm(ByRef v() As Double, ByRef ri() As Integer, ByRef ci() As Integer, ByVal iLeft As Integer, ByVal iRight As Integer)
        Dim low As Integer, high As Integer, median As Double, tp_1 As Double, tp_2 As Integer
        low = iLeft
        high = iRight
        median = v((iLeft + iRight) \ 2)
        Do While low <= high
            Do While v(low) < median : low = low + 1 : Loop
            Do While v(high) > median : high = high - 1 : Loop
            If low <= high Then
                tp_1 = v(low)
                v(low) = v(high)
                v(high) = tp_1
                tp_2 = ri(low)
                ri(low) = ri(high)
                ri(high) = tp_2
                tp_2 = ci(low)
                ci(low) = ci(high)
                ci(high) = tp_2
                low = low + 1
                high = high - 1
            End If
        Loop
        If iLeft < high Then QSortHolm(v, ri, ci, iLeft, high)
        If low < iRight Then QSortHolm(v, ri, ci, low, iRight)
    End Sub

    ' Syntax: Holm(mat)  or  Holm(mat, for_test)


    Private Function equHolm(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        ' A nonzero second argument selects the Sidak form 1-(1-p)^m; otherwise Holm's Bonferroni
        ' step-down multiplies p by m.
        Dim nLastComma As Integer, p As String, bSidak As Integer
        nLastComma = FindComma(tt)
        If nLastComma > 0 Then
            p = tt.Substring(nLastComma).Trim ' p selects the Sidak adjustment
            tt = tt.Substring(0, nLastComma - 1).Trim ' tt is range string
            If FindComma(p) > 0 Then Return PARAM_TOOMANY
            If Not String.IsNullOrEmpty(p) Then
                p = CellEval("=" & p, nIndexC, nIndexR, nDepth)
                If Not IsNumeric(p) Then
                    Return PARAM_INVALID
                Else
                    bSidak = CInt(Val(p))
                End If
            End If
        End If
        Dim msg As String, dp(,) As Double, exist(,) As Byte
        msg = MVal(tt, nIndexC, nIndexR, nDepth, dp, exist, False)
        If Not String.IsNullOrEmpty(msg) Then Return msg
        Dim nR As Integer, nC As Integer, si As Integer, ti As Integer
        Dim n1 As Integer = UBound(dp, 1)
        Dim n2 As Integer = UBound(dp, 2)
        For si = 0 To n1
            For ti = 0 To n2
                If exist(si, ti) = 1 Then nR = nR + 1
            Next ti
        Next si
        ' A range with no values is reported as an invalid parameter.
        If nR = 0 Then Return PARAM_INVALID
        Dim p0() As Double, rowIdx() As Integer, colIdx() As Integer
        ReDim p0(nR - 1)
        ReDim rowIdx(nR - 1)
        ReDim colIdx(nR - 1)
        nC = 0
        For ti = 0 To n1
            For si = 0 To n2
                If exist(ti, si) = 1 Then
                    p0(nC) = dp(ti, si)
                    rowIdx(nC) = ti
                    colIdx(nC) = si
                    nC = nC + 1
                End If
            Next si
        Next ti
        ' After sorting ascending, the j-th smallest p-value (0-based) is adjusted with multiplier
        ' nC-j, which nm tracks.
        QSortHolm(p0, rowIdx, colIdx, 0, nC - 1)
        ' Adjust p-values: step-down with monotonicity
        Dim nm As Integer
        nm = nC
        Dim prev As Double = 0.0
        Dim j As Integer
        For j = 0 To nC - 1
            Dim v As Double
            If bSidak = 0 Then
                ' Holm example: p-values 0.01, 0.04, 0.03 sort to 0.01, 0.03, 0.04 and become
                ' 0.03, 0.06, 0.04; the monotone step then raises 0.04 to 0.06.
                v = p0(j) * nm
            Else
                If p0(j) <= 0 Then
                    v = 0.0
                ElseIf p0(j) >= 1 Then
                    v = 1.0
                Else
                    ' Computes 1-(1-p)^nm through Exp and Log. Example: p=0.01 with nm=3 gives
                    ' 1-0.99^3 = 0.029701.
                    v = 1.0 - Exp(nm * Log(1.0 - p0(j)))
                    If v < 0 Then v = 0
                    If v > 1 Then v = 1
                End If
            End If
            ' Carrying the running maximum forward keeps the adjusted values non-decreasing in
            ' sorted order.
            If v < prev Then v = prev
            If v > 1.0 Then v = 1.0
            p0(j) = v
            prev = v
            nm = nm - 1
        Next j
        Dim d(,) As Double, bp(,) As Byte
        ReDim d(n1, n2)
        ReDim bp(n1, n2)
        For j = 0 To nC - 1
            ' Each adjusted value returns to its source cell, and bp marks which cells carry a
            ' value for MStr; cells empty in the input stay unmarked.
            d(rowIdx(j), colIdx(j)) = p0(j)
            bp(rowIdx(j), colIdx(j)) = 1
        Next j
        Return MStr(d, bp)
    End Function

End Class
