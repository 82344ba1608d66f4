Imports System.Text.RegularExpressions
Imports MetafileComposer

''' <summary>
''' Spell check of the page's captions (Word.Application stand-in with Hunspell en_US) and the
''' fits of frmFunc2 on clipboard data: linear regression (frmLinReg) and non-linear least
''' squares (frmLeastSq).
''' </summary>
<Collection("program")>
Public Class FitSpellTests
    Private ReadOnly p As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
    End Sub

    <Fact>
    Public Sub SpellCheckOffersTheSuggestionAndCorrectsTheCaption()
        NewDocument(p)
        DrawShape(p, "string", "This is a wrold", New Rectangle(40, 40, 200, 40))
        ' With no user dictionary set, the check runs without one: no message but the closing one,
        ' and no adding of words (every message box is answered, so a fault does not hang).
        Dim messages As New List(Of String), canAdd As Boolean = True
        Dim ok As Action(Of frmMsgBox) = Nothing
        ok = Sub(m)
                 messages.Add(FileTests.MsgText(m))
                 If Not messages.Last().Contains("完了") Then Answer(Of frmMsgBox)(p, ok)
                 m.cmdOK.PerformClick()
             End Sub
        Answer(Of frmSpellCheck)(p, Sub(d)
                                        canAdd = d.cmdAddDictionary.Enabled
                                        d.cmdIgnore.PerformClick()
                                    End Sub)
        Answer(Of frmMsgBox)(p, ok)
        Dim dic = pubSpellCheckDic
        pubSpellCheckDic = ""
        Menu(p, "MenuSpellCheck_ThisPage")
        Assert.Equal({"スペルチェックが完了しました。"}, messages)
        Assert.False(canAdd)
        Dim word As String = Nothing, offered As String() = Nothing
        Answer(Of frmSpellCheck)(p, Sub(d)
                                        word = d.txtWord.Text
                                        offered = d.ListBox1.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                                        d.ListBox1.SelectedItem = "world"
                                        d.cmdCorrect.PerformClick()
                                    End Sub)
        Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
        ' A user dictionary named as the user sets it (beside the program), removed afterwards.
        pubSpellCheckDic = "FitSpellTests.dic"
        Menu(p, "MenuSpellCheck_ThisPage")
        pubSpellCheckDic = dic
        IO.File.Delete(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FitSpellTests.dic"))
        Assert.Equal(0, Stuck)
        Assert.Equal("wrold", word)
        Assert.Contains("world", offered)
        Assert.Equal("This is a world", Figures(p).Last().Caption)
    End Sub

    ''' <summary>
    ''' A word added to the user dictionary (given with its full path on this system) is saved,
    ''' read back by the next check and found there also capitalised, so only the other unknown
    ''' word is asked.
    ''' </summary>
    <Fact>
    Public Sub AWordAddedToTheUserDictionaryIsNotAskedAgain()
        NewDocument(p)
        DrawShape(p, "string", "wrold", New Rectangle(40, 40, 200, 40))
        Dim asked As New List(Of String)
        Dim check = Sub(reply As Action(Of frmSpellCheck))
                        Answer(Of frmSpellCheck)(p, Sub(d)
                                                        asked.Add(d.txtWord.Text)
                                                        reply(d)
                                                    End Sub)
                        Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
                        Menu(p, "MenuSpellCheck_ThisPage")
                    End Sub
        Dim dic = pubSpellCheckDic, userDic = IO.Path.Combine(IO.Path.GetTempPath(), "FitSpellTests.dic")
        IO.File.Delete(userDic)
        pubSpellCheckDic = userDic
        check(Sub(d) d.cmdAddDictionary.PerformClick())
        DrawShape(p, "string", "Wrold teh", New Rectangle(40, 100, 200, 40))
        check(Sub(d) d.cmdIgnore.PerformClick())
        pubSpellCheckDic = dic
        Dim words = IO.File.ReadAllLines(userDic)
        IO.File.Delete(userDic)
        Assert.Equal(0, Stuck)
        Assert.Equal({"wrold", "teh"}, asked)
        Assert.Contains("wrold", words)
    End Sub

    ''' <summary>
    ''' Puts the data on the clipboard, opens frmFunc2 with the Function tool and runs the fit
    ''' menu item, whose dialog is answered by reply; gives back frmFunc2's comment.
    ''' </summary>
    Private Function Fit(Of TDlg As Form)(ByVal data As String, ByVal item As Func(Of frmFunc2, ToolStripMenuItem), ByVal reply As Action(Of TDlg)) As String
        Dim comment As String = Nothing
        p.Run(Sub() Clipboard.SetText(data))
        p.Answer(Of frmFunc2)(Sub(d)
                                  Answer(Of TDlg)(p, reply)
                                  item(d).PerformClick()
                                  comment = d.txtComment.Text
                                  d.cmdCancel.PerformClick()
                              End Sub)
        NewDocument(p)
        Menu(p, "MenuToolFunc1")
        Drag(p, 100, 100, 300, 200)
        Return comment
    End Function

    Private Shared Function Param(ByVal comment As String, ByVal name As String) As Double
        Return Val(Regex.Match(comment, "(?m)^" & name & " = (\S+)").Groups(1).Value)
    End Function

    <Fact>
    Public Sub LinearRegressionRecoversSlopeAndIntercept()
        ' A falling slope: x 0..5, y 5 6 3 4 1 2; Sxx = 17.5, Sxy = -14.5, a = -29/35, b = 39/7,
        ' se(a) = 0.2799417, t = a/se(a) = -2.959800; two-sided p = 2*P(T > |t|) with n-2 = 4
        ' degrees of freedom, by R's 2*pt(2.959800, 4, lower.tail = FALSE) = 0.04156268.
        Dim data = String.Join(vbCrLf, {5, 6, 3, 4, 1, 2}.Select(Function(y, x) x & vbTab & y))
        Dim c = Fit(Of frmLinReg)(data, Function(d) d.PopupMenuLeastSquare, Sub(d)
                                                                              d.optEquation_0.Checked = True
                                                                              d.cmdOK.PerformClick()
                                                                          End Sub)
        Assert.Equal(0, Stuck)
        Assert.Equal(-29 / 35, Param(c, "a"), 5)
        Assert.Equal(39 / 7, Param(c, "b"), 5)
        Assert.Equal(0.04156268, Param(c, "p"), 6)
    End Sub

    <Fact>
    Public Sub OrthogonalRegressionRecoversASteepLine()
        ' Points on y = 2x + 1; this report prints the slope as a and the intercept as b.
        Dim data = String.Join(vbCrLf, {1, 3, 5, 7}.Select(Function(y, x) x & vbTab & y))
        Dim c = Fit(Of frmLinReg)(data, Function(d) d.PopupMenuLeastSquare, Sub(d)
                                                                              d.optEquation_15.Checked = True
                                                                              d.cmdOK.PerformClick()
                                                                          End Sub)
        Assert.Equal(0, Stuck)
        Assert.Equal(2.0, Param(c, "a"), 5)
        Assert.Equal(1.0, Param(c, "b"), 5)
    End Sub

    <Fact>
    Public Sub NonlinearFitRecoversTheExponentialsParameters()
        Dim data = String.Join(vbCrLf, Enumerable.Range(0, 9).Select(Function(i) (i / 2) & vbTab & (3 * Math.Exp(0.4 * i / 2))))
        Dim c = Fit(Of frmLeastSq)(data, Function(d) d.PopupMenuNonlinearLS, Sub(d)
                                                                               d.txtFunction.Text = "y = P1*exp(P2*x)"
                                                                               d.txtNumParam.Text = "2"
                                                                               d.txtParamInit(0).Text = "1"
                                                                               d.txtParamInit(1).Text = "0.1"
                                                                               d.txtResult.Text = "(y-ydata)^2"
                                                                               d.cmdFit.PerformClick()
                                                                               d.cmdOK.PerformClick()
                                                                           End Sub)
        Assert.Equal(0, Stuck)
        Assert.Equal(3.0, Param(c, "P1"), 3)
        Assert.Equal(0.4, Param(c, "P2"), 3)
    End Sub

    ''' <summary>
    ''' With the X axis from 2 to 2 the function's Y range is refused with the axis message instead
    ''' of sampling forever.
    ''' </summary>
    <Fact>
    Public Sub FunctionRangeOnAnXAxisOfNoWidthIsRefused()
        Dim data = String.Join(vbCrLf, Enumerable.Range(0, 5).Select(Function(i) i & vbTab & (2 * i + 1)))
        Dim message As String = Nothing
        Fit(Of frmLeastSq)(data, Function(d) d.PopupMenuNonlinearLS, Sub(d)
                                                                     d.txtFunction.Text = "y = P1+P2*x"
                                                                     d.txtNumParam.Text = "2"
                                                                     d.txtParamInit(0).Text = "1"
                                                                     d.txtParamInit(1).Text = "2"
                                                                     d.txtMinX.Text = "2"
                                                                     d.txtMaxX.Text = "2"
                                                                     Answer(Of frmMsgBox)(p, Sub(m)
                                                                                                 message = FileTests.MsgText(m)
                                                                                                 m.cmdOK.PerformClick()
                                                                                             End Sub)
                                                                     d.cmdMinMaxInitial.PerformClick()
                                                                     d.cmdCancel.PerformClick()
                                                                 End Sub)
        Assert.Equal(0, Stuck)
        Assert.Equal("X座標軸が正しく設定されていません。", message)
    End Sub
End Class
