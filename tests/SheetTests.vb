Imports MetafileComposer

''' <summary>
''' The worksheet (frmSheet with its XSheet grid): opened from the main menu, it takes typed
''' numbers and formulas and computes them, with its multiple-comparison functions.
''' </summary>
<Collection("program")>
Public Class SheetTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    ' The worksheet is closed again (hidden, as its menu does): left open, it would be answered in
    ' place of a later test's sheet (the table tool's, WindowTests).
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub() CType(p.Field("frmDataSheet"), frmSheet)?.MenuClose.PerformClick())
    End Sub

    ''' <summary>Opens the worksheet from the main menu and enters the rows into its cells from R1C1 on.</summary>
    Private Function Sheet(ParamArray rows()() As String) As XSheet
        Return p.Run(Function()
                         p.Main.MenuWorkSheet.PerformClick()
                         Dim sh = CType(p.Field("frmDataSheet"), frmSheet), x = sh.XSheet1
                         Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
                         sh.MenuModes_1.PerformClick()
                         x.Clear(100, 10, False)
                         For i = 0 To rows.Length - 1
                             For j = 0 To rows(i).Length - 1
                                 x.CellText(i, j) = rows(i)(j)
                             Next
                         Next
                         x.UpdateSheet()
                         Return x
                     End Function)
    End Function

    <Fact>
    Public Sub WorksheetComputesTypedNumbersAndAFormula()
        Dim x = Sheet({"2", "3", "=R1C1*R1C2+sqr(16)"})
        Assert.Equal(0, Stuck)
        Assert.Equal("10", p.Run(Function() x.CellTextEx(0, 2, True)))
    End Sub

    ''' <summary>Rows 1 and 2 of the 4x4 identity swapped: a zero first pivot, determinant -1.</summary>
    <Fact>
    Public Sub DeterminantOfAMatrixWithAZeroPivot()
        Dim x = Sheet({"0", "1", "0", "0"}, {"1", "0", "0", "0"}, {"0", "0", "1", "0"}, {"0", "0", "0", "1"}, {"=MDETERM(R1C1:R4C4)"})
        Assert.Equal(0, Stuck)
        Assert.Equal("-1", p.Run(Function() x.CellTextEx(4, 0, True)))
    End Sub

    ''' <summary>
    ''' Three groups of five with the same spread (pooled MSE 2.5, error df 12): group means are
    ''' placed at the published critical values, so the p-values are the tables' levels. Tukey
    ''' (studentized range, k=3, df=12): q 3.773 at 0.05, 5.046 at 0.01, q = diff / sqrt(MSE/5).
    ''' Dunnett (two-sided, 2 treatments vs control, df=12): 2.50 at 0.05, 3.39 at 0.01,
    ''' t = diff / sqrt(MSE*2/5) = diff.
    ''' </summary>
    <Fact>
    Public Sub TukeyAndDunnettGiveTheTablesPValues()
        Dim d = Math.Sqrt(2.5 / 5)
        Dim rows = Enumerable.Range(0, 5).Select(Function(i) (New Double() {0, 3.773 * d, 5.046 * d, 0, 0, 2.5, 3.39}).Select(Function(m, j) If(j = 3, "", CStr(8 + i + m))).ToArray()).
            Concat({({"=tukey(R1C1:R5C3)"}), ({""}), ({""}), ({"=dunnett(R1C5:R5C7)"})}).ToArray()
        Dim x = Sheet(rows)
        ' Each table fills a 3x3 block of cells from its formula's cell; row 1 is group 1's.
        Dim tukey = p.Run(Function() {x.CellTextEx(5, 1, True), x.CellTextEx(5, 2, True)})
        Dim dunnett = p.Run(Function() {x.CellTextEx(8, 1, True), x.CellTextEx(8, 2, True)})
        Assert.Equal(0, Stuck)
        Assert.Equal(0.05, Val(tukey(0)), 3)
        Assert.Equal(0.01, Val(tukey(1)), 3)
        Assert.Equal(0.05, Val(dunnett(0)), 2)
        Assert.Equal(0.01, Val(dunnett(1)), 2)
    End Sub

    ''' <summary>
    ''' Conover's test of groups 1 2 3, 4 5 6 and 7 8 9 (one a column): the ranks are the values,
    ''' N 9, k 3, H = 12 / 90 × (6² + 15² + 24²) / 3 − 30 = 7.2, S² = (285 − 9 × 10² / 4) / 8 = 7.5.
    ''' Groups 1 and 2 differ by 3 in mean rank: t = 3 / sqrt(7.5 × (9 − 1 − 7.2) / (9 − 3) × 2 / 3)
    ''' = 3.674 with 9 − 3 = 6 df, two-sided p 0.0104.
    ''' </summary>
    <Fact>
    Public Sub ConoverGivesThePValueOfTwoGroups()
        Dim x = Sheet({"1", "4", "7"}, {"2", "5", "8"}, {"3", "6", "9"}, {"=conover(R1C1:R3C3,0,1,2)"})
        Assert.Equal(0, Stuck)
        Assert.Equal(0.0104, Val(p.Run(Function() x.CellTextEx(3, 0, True))), 4)
    End Sub

    ''' <summary>
    ''' Friedman's test with the exact route asked for (third argument 1) on 13 treatments, one a row,
    ''' of 2 subjects: its (13!)² orderings of the ranks cannot be walked, so the cell says so.
    ''' </summary>
    <Fact>
    Public Sub ExactFriedmanOfThirteenTreatmentsCannotBeComputed()
        Dim x = Sheet(Enumerable.Range(1, 13).Select(Function(i) {CStr(i), CStr(2 * i)}).Concat({({"=friedman(R1C1:R13C2,1,1)"})}).ToArray())
        Assert.Equal(0, Stuck)
        Assert.Equal("*計算不能*", p.Run(Function() x.CellTextEx(13, 0, True)))
    End Sub

    ''' <summary>
    ''' butter(1, 0.5), a first-order lowpass at half the Nyquist frequency (sin 1, cos 0): numerator
    ''' b = 1 / 2 twice, denominator a = 1 and (1 - 0 - 1) / 2 = 0. Row 1 holds b and row 2 a.
    ''' </summary>
    <Fact>
    Public Sub ButterworthOfOrderOneGivesItsCoefficients()
        Dim x = Sheet({"=butter(1,0.5)"})
        Dim c = p.Run(Function() {x.CellTextEx(0, 0, True), x.CellTextEx(0, 1, True), x.CellTextEx(1, 0, True), x.CellTextEx(1, 1, True)})
        Assert.Equal(0, Stuck)
        Assert.Equal({0.5, 0.5, 1, 0}, c.Select(Function(v) Math.Round(Val(v), 6)).ToArray())
    End Sub

    ''' <summary>
    ''' [[4,2,2],[2,4,2],[1,1,0]] has the eigenvalue 2 with the eigenvector (1, -1, 0)/√2. Rows 1 and
    ''' 2 of A − 2I are equal, so its LU factoring meets a zero pivot and the rows of A − 2I are
    ''' solved with the first component fixed at 1.
    ''' </summary>
    <Fact>
    Public Sub EigenvectorOfAnEigenvalueThatMakesTheMatrixSingular()
        Dim x = Sheet({"4", "2", "2", "2"}, {"2", "4", "2"}, {"1", "1", "0"}, {"=MEIGENVECTOR(R1C1:R3C3,R1C4)"})
        Dim v = p.Run(Function() {x.CellTextEx(3, 0, True), x.CellTextEx(4, 0, True), x.CellTextEx(5, 0, True)})
        Assert.Equal(0, Stuck)
        Assert.Equal(0.7071, Val(v(0)), 4)
        Assert.Equal(-0.7071, Val(v(1)), 4)
        Assert.Equal(0, Val(v(2)), 4)
    End Sub

    ''' <summary>
    ''' [[2,1],[1,2]] with its eigenvalues 1 and 3 in one row: each column is worked out from the
    ''' matrix itself, not from what the previous eigenvalue's factoring left of it.
    ''' </summary>
    <Fact>
    Public Sub EigenvectorsOfTwoEigenvaluesAreEachOfTheGivenMatrix()
        Dim x = Sheet({"2", "1", "1", "3"}, {"1", "2"}, {"=MEIGENVECTOR(R1C1:R2C2,R1C3:R1C4)"})
        Dim v = p.Run(Function() {x.CellTextEx(2, 0, True), x.CellTextEx(3, 0, True), x.CellTextEx(2, 1, True), x.CellTextEx(3, 1, True)})
        Assert.Equal(0, Stuck)
        Assert.Equal({0.7071, -0.7071, 0.7071, 0.7071}, v.Select(Function(c) Math.Round(Val(c), 4)).ToArray())
    End Sub
End Class
