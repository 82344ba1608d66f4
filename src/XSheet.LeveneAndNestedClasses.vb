' Implements a Levene-style test that checks whether several groups of cell values have equal
' spread, and declares the event-argument classes, range-style structures, delegates and
' function-code enums the sheet control uses. equLevene splits its formula text into a range and
' up to two flags, then evaluates the flags through CellEval and reads the range through MVal. It
' then picks the orientation of the groups, finds each group's centre with MedianOfArray or
' MeanOfArray, and builds an F statistic from the absolute deviations. The statistic and its
' degrees of freedom are stored with NumSet before the expression evaluator turns them into the
' returned value.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Friend Class XSheet
    Inherits UserControl

#Region "Errors"
#End Region

    'Levene's test for homogeneity of variances
    '   Input:
    '       tt      formula text
    '   Output:
    '       result
    Private Function equLevene(ByVal tt As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        Dim xx As Double(,)
        Dim bb As Byte(,)
        Dim pp As String = ""
        Dim qq As String = ""
        Dim tn1 As Integer
        Dim ss As String
        Dim index As Integer
        Dim NG As String
        ' Despite their names, Median holds the second argument, which only chooses whether the
        ' range is transposed, and Mean holds the third, which chooses the centre: 0 for the
        ' median and 1 for the mean.
        Dim Median As Integer = 0
        Dim Mean As Integer = 0
        Dim i As Integer, j As Integer

        ' The text is split at the first comma into the range and pp, and then pp is split into pp
        ' and qq, so at most three arguments are accepted.
        tn1 = FindComma(tt)
        If tn1 > 0 Then
            pp = tt.Substring(tn1).Trim
            tt = tt.Substring(0, tn1 - 1).Trim
            tn1 = FindComma(pp)
            If tn1 > 0 Then
                qq = pp.Substring(tn1).Trim
                pp = pp.Substring(0, tn1 - 1).Trim
                ' Any nonzero comma position counts as True here, so a fourth argument is
                ' rejected.
                If FindComma(qq) Then
                    equLevene = PARAM_TOOMANY
                    Exit Function
                End If
            End If
        End If
        If Not String.IsNullOrEmpty(pp) Then
            ss = CellEval("=" + pp, nIndexC, nIndexR, nDepth)
            If IsNumeric(ss) = False Then
                equLevene = PARAM_INVALID
                Exit Function
            End If
            ' The Double result is stored in an Integer, so -1 becomes 1 and 0.5 rounds to 0 under
            ' banker's rounding; only 0 or 1 then passes the check below.
            Median = Math.Abs(Val(ss))
        End If
        If Not String.IsNullOrEmpty(qq) Then
            ss = CellEval("=" + qq, nIndexC, nIndexR, nDepth)
            If IsNumeric(ss) = False Then
                equLevene = PARAM_INVALID
                Exit Function
            End If
            Mean = CInt(Val(ss))
        End If
        If Median <> 0 AndAlso Median <> 1 Then
            equLevene = PARAM_INVALID
            Exit Function
        End If
        If Mean <> 0 AndAlso Mean <> 1 Then
            equLevene = PARAM_INVALID
            Exit Function
        End If
        NG = MVal(tt, nIndexC, nIndexR, nDepth, xx, bb, False)
        If Not String.IsNullOrEmpty(NG) Then
            equLevene = NG
            Exit Function
        End If
        ' These are upper bounds, not counts, so the range must have at least two rows and two
        ' columns.
        Dim nXRowCount = UBound(xx, 1)
        Dim nXColCount = UBound(xx, 2)
        If nXRowCount < 1 OrElse nXColCount < 1 Then
            equLevene = DATA_LACK
            Exit Function
        End If
        Dim nxx As Integer, nyx As Integer
        Dim dd As Double(,), bd As Byte(,)
        ' With flag 0, the first index runs over items and the second over groups, so each column
        ' is a group; otherwise the copies are transposed, so each row of the range becomes a
        ' group.
        If Median = 0 Then
            dd = xx
            bd = bb
            nxx = nXRowCount
            nyx = nXColCount
        Else
            ReDim dd(nXColCount, nXRowCount)
            ReDim bd(nXColCount, nXRowCount)
            For i = 0 To nXRowCount
                For j = 0 To nXColCount
                    dd(j, i) = xx(i, j)
                    bd(j, i) = bb(i, j)
                Next
            Next
            nxx = nXColCount
            nyx = nXRowCount
        End If
        Dim nCounts(nyx), sum As Integer
        Dim MedianZ(nyx) As Double, MeanZ(nyx) As Double
        sum = 0
        ' Only the cells whose bd flag is set are gathered, and an empty group ends the test with
        ' DATA_LACK.
        For index = 0 To nyx
            Dim j2 As Integer = 0
            Dim xx2 As Double() = New Double(nxx) {}
            For i = 0 To nxx
                If bd(i, index) Then
                    xx2(j2) = dd(i, index)
                    j2 += 1
                End If
            Next
            If j2 < 1 Then
                equLevene = DATA_LACK
                Exit Function
            End If
            nCounts(index) = j2
            ' Trimming to j2 values keeps the unused zero slots out of the median or mean.
            ReDim Preserve xx2(j2 - 1)
            If Mean = 0 Then
                MedianZ(index) = MedianOfArray(xx2)
            Else
                MedianZ(index) = MeanOfArray(xx2)
            End If
            sum += j2
        Next
        ' The total count must exceed the number of groups, nyx + 1, so that df2 = sum - (nyx + 1)
        ' is positive.
        If sum <= nyx + 1 Then
            equLevene = DATA_LACK
            Exit Function
        End If
        Dim A As Double, B As Double
        B = 0
        ' Z = |x - centre| per cell; MeanZ holds each group's mean Z and B collects the grand
        ' total, which is divided by sum below to give the overall mean Z.
        For index = 0 To nyx
            Dim T As Double = 0
            For i = 0 To nxx
                If bd(i, index) Then
                    A = Math.Abs(dd(i, index) - MedianZ(index))
                    T += A
                End If
            Next
            If nCounts(index) <= 0 Then
                equLevene = CALC_ERROR
                Exit Function
            End If
            MeanZ(index) = T / nCounts(index)
            B += T
        Next
        If (sum <= 0) Then
            equLevene = CALC_ERROR
            Exit Function
        End If
        B /= sum
        Dim T1 As Double = 0
        Dim T2 As Double = 0
        ' T1 is the between-group sum n_i*(MeanZ_i - B)^2, and T2 is the within-group sum of (Z -
        ' MeanZ_i)^2.
        For index = 0 To nyx
            T1 += nCounts(index) * Math.Pow(MeanZ(index) - B, 2.0)
            For i = 0 To nxx
                If bd(i, index) Then
                    A = Math.Abs(dd(i, index) - MedianZ(index))
                    T2 += Math.Pow(A - MeanZ(index), 2.0)
                End If
            Next
        Next
        Dim df1 As Integer = nyx
        Dim df2 As Integer = sum - (nyx + 1)
        If (df1 <= 0) OrElse (df2 <= 0) Then
            equLevene = CALC_ERROR
            Exit Function
        End If
        T1 /= df1
        T2 /= df2
        ' When there is no within-group spread, identical group means give "1" and differing ones
        ' give CALC_ERROR, which avoids dividing by zero.
        If (T2 <= 0.0) Then
            If (T1 <= 0) Then
                equLevene = CDbl(1)
            Else
                equLevene = CALC_ERROR
            End If
            Exit Function
        End If
        ' Example: groups {1,2,3} and {2,4,6,8} have medians 2 and 5 and Z values {1,0,1} and
        ' {3,1,1,3}, so MeanZ is 2/3 and 2, B = 10/7, df1 = 1 and df2 = 5.
        Dim F As Double = T1 / T2
        NumSet("Fv", F)
        NumSet("df1", df1)
        NumSet("df2", df2)
        ' The values go through named sheet variables because Eval reads them by name in the p_f
        ' expression; only the real part of its result is returned.
        Dim P As Double = Eval("p_f(Fv,df1,df2)").Real
        equLevene = P

    End Function
    ''' <summary>
    ''' Divides by the element count, so it needs a non-empty array; equLevene only calls it after
    ''' checking that j2 &gt;= 1.
    ''' </summary>
    Private Function MeanOfArray(ByRef x As Double()) As Double
        Dim I As Integer
        Dim Sum As Double = 0
        For I = 0 To UBound(x)
            Sum += x(I)
        Next I
        MeanOfArray = Sum / (UBound(x) + 1)
    End Function
    ''' <summary>
    ''' Sorts a copy, so the caller's ByRef array keeps its order; an odd count takes the middle
    ''' element, an even count averages the two middle ones.
    ''' </summary>
    Private Function MedianOfArray(ByRef x As Double()) As Double
        Dim cell As Integer = UBound(x) + 1
        Dim SortX(cell - 1) As Double
        Array.Copy(x, SortX, cell)
        Array.Sort(SortX)
        ' Example: with four values, index = 2, so the result is the mean of SortX(1) and
        ' SortX(2).
        Dim index As Integer = cell \ 2
        If (cell Mod 2) = 1 Then
            MedianOfArray = SortX(index)
        Else
            MedianOfArray = 0.5 * (SortX(index - 1) + SortX(index))
        End If
    End Function

#Region "Classes"
    ''' <summary>
    ''' Carries a single integer flag, bInClient, to MouseClientEventHandler subscribers.
    ''' </summary>
    <ProgId("MouseClientEventArgs_NET.MouseClientEventArgs")>
    Public NotInheritable Class MouseClientEventArgs
        Inherits System.EventArgs
        Public bInClient As Integer
        Public Sub New(ByVal bInClient As Integer)
            MyBase.New()
            Me.bInClient = bInClient
        End Sub
    End Class
    ''' <summary>
    ''' Carries the start and end coordinates of a selection to SelChangeEventHandler subscribers.
    ''' </summary>
    <ProgId("SelChangeEventArgs_NET.SelChangeEventArgs")>
    Public NotInheritable Class SelChangeEventArgs
        Inherits System.EventArgs
        Public SelStartX As Integer
        Public SelStartY As Integer
        Public SelEndX As Integer
        Public SelEndY As Integer
        Public Sub New(ByVal SelStartX As Integer, ByVal SelStartY As Integer, ByVal SelEndX As Integer, ByVal SelEndY As Integer)
            MyBase.New()
            Me.SelStartX = SelStartX
            Me.SelStartY = SelStartY
            Me.SelEndX = SelEndX
            Me.SelEndY = SelEndY
        End Sub
    End Class
    ''' <summary>
    ''' Pairs a cell rectangle from imin/jmin to imax/jmax with a colour value c.
    ''' </summary>
    Structure BackStyle
        Dim imin As Int32
        Dim jmin As Int32
        Dim imax As Int32
        Dim jmax As Int32
        Dim c As Int32
        ReadOnly Property Line As String
            Get
                ' Line gives a pipe-separated record: the four bounds, then the colour as
                ' ColorToName renders it.
                Return imin & "|" & jmin & "|" & imax & "|" & jmax & "|" & ColorToName(c)
            End Get
        End Property
        ReadOnly Property Range As String
            Get
                ' The j bounds come first and both lower bounds gain one, so imin=0, jmin=2,
                ' imax=3, jmax=5 gives "3:5,1:3".
                Dim R As String = (jmin + 1) & ":" & jmax & "," & (imin + 1) & ":" & imax
                Return R
            End Get
        End Property
        ''' <summary>
        ''' The four inputs are packed into an array, but only imin and the first element are passed
        ''' to EqualRect, whose result is returned.
        ''' </summary>
        Function Match(ByVal imin_in As Int32, ByVal jmin_in As Int32, ByVal imax_in As Int32, ByVal jmax_in As Int32) As Boolean
            Dim iminmax_in(3) As Int32
            iminmax_in(0) = imin_in : iminmax_in(1) = jmin_in : iminmax_in(2) = imax_in : iminmax_in(3) = jmax_in
            Return (EqualRect(imin, iminmax_in(0)))
        End Function
        Sub Init(ByVal imin_in As Int32, ByVal jmin_in As Int32, ByVal imax_in As Int32, ByVal jmax_in As Int32, ByVal c_in As Int32)
            imin = imin_in
            jmin = jmin_in
            imax = imax_in
            jmax = jmax_in
            c = c_in
        End Sub
    End Structure
    ''' <summary>
    ''' Same layout as BackStyle, but with a text value s in place of a colour; Line appends s
    ''' unchanged.
    ''' </summary>
    Structure ConditionalStyle
        Dim imin As Int32
        Dim jmin As Int32
        Dim imax As Int32
        Dim jmax As Int32
        Dim s As String
        ReadOnly Property Line As String
            Get
                Return imin & "|" & jmin & "|" & imax & "|" & jmax & "|" & s
            End Get
        End Property
        ReadOnly Property Range As String
            Get
                Dim R As String = (jmin + 1) & ":" & jmax & "," & (imin + 1) & ":" & imax
                Return R
            End Get
        End Property
        Function Match(ByVal imin_in As Int32, ByVal jmin_in As Int32, ByVal imax_in As Int32, ByVal jmax_in As Int32) As Boolean
            Dim iminmax_in(3) As Int32
            iminmax_in(0) = imin_in : iminmax_in(1) = jmin_in : iminmax_in(2) = imax_in : iminmax_in(3) = jmax_in
            Return (EqualRect(imin, iminmax_in(0)))
        End Function
        Sub Init(ByVal imin_in As Int32, ByVal jmin_in As Int32, ByVal imax_in As Int32, ByVal jmax_in As Int32, ByVal s_in As String)
            imin = imin_in
            jmin = jmin_in
            imax = imax_in
            jmax = jmax_in
            s = s_in
        End Sub
    End Structure
    ''' <summary>
    ''' Holds a position, size and visibility flag for a drawn element.
    ''' </summary>
    Structure Shape
        Dim Left As Int32
        Dim Top As Int32
        Dim Right As Int32
        Dim Width As Int32
        Dim Height As Int32
        Dim Visible As Boolean
        ''' <summary>
        ''' Sets Left, Top, Width and Height only; Right and Visible keep their earlier values.
        ''' </summary>
        Sub SetBounds(ByVal X As Int32, ByVal Y As Int32, ByVal W As Int32, ByVal H As Int32)
            Left = X
            Top = Y
            Width = W
            Height = H
        End Sub
    End Structure

    ''' <summary>
    ''' Handler signatures for the control's events; TimeProc takes five Integer arguments.
    ''' </summary>
    Public Delegate Sub CellChangedEventHandler()
    Public Delegate Sub MouseClientEventHandler(ByVal Sender As Object, ByVal e As MouseClientEventArgs)
    Public Delegate Sub RowColCountChangeEventHandler(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub SelChangeEventHandler(ByVal Sender As Object, ByVal e As SelChangeEventArgs)
    Public Delegate Sub TimeProc(ByVal uID As Integer, ByVal uMsg As Integer, ByVal dwUser As Integer, ByVal dw1 As Integer, ByVal dw2 As Integer)

    ''' <summary>
    ''' Codes 0 to 14 name single-range statistics, and codes 100 to 104 form a separate block of
    ''' arithmetic operations.
    ''' </summary>
    Enum OneRangeFuncs As Integer
        fnMean = 0
        fnSum = 1
        fnMin = 2
        fnMax = 3
        fnSumSq = 4
        fnSumSqDev = 5
        fnVar = 6
        fnVarP = 7
        fnMeanSq = 8
        fnMedian = 9
        fnSem = 10
        fnSkew = 11
        fnSkewP = 12
        fnKurt = 13
        fnKurtP = 14
        fnAdd = 100
        fnSub = 101
        fnMul = 102
        fnDiv = 103
        fnPow = 104
    End Enum
    Enum TwoRangeFuncs As Integer
        fnSlope = 1
        fnIntercept = 2
        fnPairedT = 3
        fnCorrel = 4
        fnCov = 5
        fnCovP = 6
        fnWilcoxon = 7
        fnPCorrel = 8
    End Enum
    Enum UnpairedFuncs As Integer
        fnUnpairedT = 1
        fnWelchT = 2
        fnFTest = 3
        fnMannWhitney = 4
        fnOpntSNA = 100
        fnOpntAP = 101
        fnOpntGain = 102
        ''' <summary>
        ''' fnOpntDiff shares the value 102 with fnOpntGain, so the two cannot be told apart by
        ''' value.
        ''' </summary>
        fnOpntDiff = fnOpntGain
    End Enum
#End Region
End Class
