Imports MetafileComposer

''' <summary>The text of basic shapes: its alignment, editing and pasting it, and replacing fonts.</summary>
<Collection("program")>
Public Class TextJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly align As TextAlignConstants
    Private ReadOnly font As Object()

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        p.Run(Sub() p.Main.Enabled = True)
        NewDocument(p)
        align = p.Run(Function() p.Main.MfTemplate.TextAlign)
        font = p.Run(Function() New Object() {p.Main.MfTemplate.FontName, p.Main.MfTemplate.FontCharSet})
    End Sub

    ' The alignment items, and the font replaced on a selected shape, also set those of new shapes.
    Public Sub Dispose() Implements IDisposable.Dispose
        p.Run(Sub()
                  p.Main.MfTemplate.TextAlign = align
                  p.Main.MfTemplate.FontName = CStr(font(0))
                  p.Main.MfTemplate.FontCharSet = CInt(font(1))
                  Clipboard.Clear()
              End Sub)
    End Sub

    ''' <summary>A rectangle with text, drawn and selected.</summary>
    Private Function Shape(ByVal text As String, ByVal y As Integer) As MfMake
        DrawShape(p, "rect", text, New Rectangle(100, y, 200, 60))
        Menu(p, "MenuToolPointer")
        Click(p, 100, y + 30)
        Return Active(p)
    End Function

    Private Sub Reply(ByVal button As Func(Of frmMsgBox, Button))
        p.Answer(Of frmMsgBox)(Sub(m)
                                   m.Enabled = True
                                   button(m).PerformClick()
                               End Sub)
    End Sub

    <Fact>
    Public Sub AlignmentFromTheToolbarAndTheRightClickMenu()
        Dim m = Shape("Hello", 100)
        ' horizontal bits (mask &H13): left 1, right 2, both &H11, centre 0; vertical (mask &HC): top 4, bottom 8, middle 0
        Dim steps = {"PopupMenuTextAlign_Right", "PMenuTextAlign_Bottom", "PopupMenuTextAlign_Both", "PMenuTextAlign_Center", "PopupMenuTextAlign_Top", "PMenuTextAlign_Left", "PMenuTextAlign_Middle"}
        Dim seen As New List(Of Integer)
        For Each s In steps
            Menu(p, s)
            seen.Add(p.Run(Function() CInt(m.TextAlign)))
        Next
        Assert.Equal({2, 10, &H19, 8, 4, 5, 1}, seen)
    End Sub

    <Fact>
    Public Sub TextIsPastedAndEdited()
        Dim m = Shape("Hello", 100)
        ' trailing line ends are dropped, inner ones become <BR>
        p.Run(Sub() Clipboard.SetText("one" & vbCrLf & "two" & vbCrLf & vbCrLf))
        Menu(p, "PopupMenuTextPaste")
        Assert.Equal("one<BR>two", p.Run(Function() m.Caption))
        Dim shown As String = Nothing
        p.Answer(Of frmNotePad)(Sub(d)
                                    shown = d.TextBox1.Text
                                    d.TextBox1.Text = "three" & vbCrLf & "four"
                                    d.Close()
                                End Sub)
        Menu(p, "PopupMenuTextEdit")
        Assert.Equal("one" & vbCrLf & "two", shown)
        Assert.Equal("three<BR>four", p.Run(Function() m.Caption))
    End Sub

    <Fact>
    Public Sub BadCalcFormulaIsDrawnWithTheProgramsMessage()
        ' a refused formula is drawn as itself, a colon and the program's message (EvalErrorMessage)
        Shape("Hello", 100)
        p.Answer(Of frmNotePad)(Sub(d)
                                    d.TextBox1.Text = "<CALC 0.00>[foo(1)]" & vbCrLf & "<CALC 0.00>[sqr(1,2)]" & vbCrLf & "<CALC 0.00>[1/0]" & vbCrLf & "<CALC 0.000>[1/3]"
                                    d.Close()
                                End Sub)
        Menu(p, "PopupMenuTextEdit")
        Menu(p, "MenuCopyTextCR")
        Assert.Equal("foo(1):undefined function" & vbCrLf & "sqr(1,2):invalied number of parameters" & vbCrLf & "1/0:invalid parameter value(s)" & vbCrLf & "0.333", p.Run(Function() Clipboard.GetText()).Trim())
    End Sub

    <Fact>
    Public Sub EditorFillsNumbersUpToAnUnmatchedBracketAndPutsAFontTagOnce()
        Shape("Hello", 100)
        Dim filled As String = Nothing, tagged As String = Nothing
        p.Answer(Of frmNotePad)(Sub(d)
                                    ' the second FORMAT tag's bracket is never closed: it stays as it was
                                    d.TextBox1.Text = "a<FORMAT 0>[1]b<FORMAT 0>[2c"
                                    d.TextBox1.Select(0, 0)
                                    Clipboard.SetText("7" & vbTab & "8")
                                    Reply(Function(m)
                                              Reply(Function(x) x.cmdOK)
                                              Return m.cmdOK
                                          End Function)
                                    d.MenuPasteNumbers.PerformClick()
                                    filled = d.TextBox1.Text
                                    d.TextBox1.Text = "abc"
                                    d.TextBox1.SelectAll()
                                    d.MenuTag_Times.PerformClick()
                                    tagged = d.TextBox1.Text
                                    d.Close()
                                End Sub)
        Menu(p, "PopupMenuTextEdit")
        Assert.Equal("a<FORMAT 0>[7]b<FORMAT 0>[2c", filled)
        Assert.Equal("<Times>abc</Font>", tagged)
    End Sub

    <Fact>
    Public Sub FontsAreReplacedOnThePage()
        Dim a = Shape("A", 100), b = Shape("B", 200)
        ' the fonts as this machine's font system names them
        Dim arial = New Font("Arial", 10).Name, courier = New Font("Courier New", 10)
        ' a Japanese charset (128, Shift-JIS) goes to Arial with the ANSI charset 0; a's symbol
        ' charset (2) stays
        p.Run(Sub()
                  a.FontCharSet = 2
                  b.FontCharSet = 128
              End Sub)
        ChangeFont(Sub(d) d.chkJpnToEng.Checked = True)
        Assert.Equal({"0 " & arial, "2"}, p.Run(Function() {b.FontCharSet & " " & b.FontName, CStr(a.FontCharSet)}))
        ' a's font by Courier New, with the new font's charset
        Dim font1 = p.Run(Function() a.FontName)
        ChangeFont(Sub(d)
                       d.chkJpnToEng.Checked = False
                       d.cmbFont1.SelectedIndex = d.cmbFont1.Items.IndexOf(font1)
                       d.cmbFont2.SelectedIndex = d.cmbFont2.Items.IndexOf("Courier New")
                   End Sub)
        Assert.Equal(courier.GdiCharSet & " " & courier.Name, p.Run(Function() a.FontCharSet & " " & a.FontName))
    End Sub

    ' The font dialog for this page, set by choose, and the message of the count it replaced.
    Private Sub ChangeFont(ByVal choose As Action(Of frmChgFont))
        p.Answer(Of frmChgFont)(Sub(d)
                                    choose(d)
                                    d.optMode0.Checked = True
                                    Reply(Function(x) x.cmdOK)
                                    d.cmdOK.PerformClick()
                                End Sub)
        Menu(p, "MenuConvertFont")
    End Sub
End Class
