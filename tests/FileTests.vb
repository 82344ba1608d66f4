Imports System.Text.RegularExpressions
Imports MetafileComposer

''' <summary>
''' Files on this system: Open after a damaged file and a dropped .mfd, the document properties,
''' opening a hit of the file search, and printing to the CUPS PDF printer (tests/setup-printer.sh).
''' </summary>
<Collection("program")>
Public Class FileTests
    Private ReadOnly p As ProgramFixture
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-filetests")

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        IO.Directory.CreateDirectory(dir)
    End Sub

    ''' <summary>A text box saved as name in dir (MenuSave), then a new document.</summary>
    Private Function SaveText(ByVal name As String, ByVal text As String) As String
        NewDocument(p)
        DrawShape(p, "string", text, New Rectangle(40, 40, 200, 40))
        Dim mfx = IO.Path.Combine(dir, name)
        p.Run(Sub()
                  pubCommonFileName = mfx
                  p.Main.MenuSave.PerformClick()
              End Sub)
        NewDocument(p)
        Return mfx
    End Function

    ''' <summary>The text that a GMsgBox shows (the caption of its text figure).</summary>
    Friend Shared Function MsgText(ByVal m As frmMsgBox) As String
        Return CType(GetType(frmMsgBox).GetField("m", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(m), MfMake).Caption
    End Function

    Private Function Captions() As String
        Return String.Join("|", Figures(p).Select(Function(m) m.Caption))
    End Function

    <Fact>
    Public Sub OpenWorksAfterADamagedFileAndADroppedMfdOpensItsMfx()
        Dim good = SaveText("good.mfx", "Hello 保存")
        Dim bad = IO.Path.Combine(dir, "bad.mfx")
        IO.File.WriteAllText(bad, "not" & vbLf & "a" & vbLf & "document" & vbLf & "at" & vbLf & "all" & vbLf)
        Dim message As String = Nothing
        Answer(Of frmMsgBox)(p, Sub(m)
                                    message = MsgText(m)
                                    m.cmdOK.PerformClick()
                                End Sub)
        AnswerFile(p, p.Main.OpenFileDialog1, bad)
        Menu(p, "MenuOpen")
        AnswerFile(p, p.Main.OpenFileDialog1, good)
        Menu(p, "MenuOpen")
        Assert.Equal(0, Stuck)
        Assert.Contains("壊れているか", message)
        Assert.Equal("Hello 保存", Captions())
        ' a dropped .mfd opens the .mfx beside it
        IO.File.WriteAllBytes(IO.Path.ChangeExtension(good, ".mfd"), {})
        NewDocument(p)
        Dim data As New DataObject("FileNameW", New String() {IO.Path.ChangeExtension(good, ".mfd")})
        p.CallPrivate("frmMain_DragDrop", p.Main, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal(good, p.Run(Function() pubCommonFileName))
        Assert.Equal("Hello 保存", Captions())
    End Sub

    <Fact>
    Public Sub PropertiesShowTheFileNameAndFolder()
        Dim mfx = SaveText("prop.mfx", "x")
        p.CallPrivate("MFXFileOpen", mfx)
        IO.File.SetLastWriteTime(mfx, New DateTime(2026, 1, 2, 21, 45, 5))
        Dim message As String = Nothing
        Answer(Of frmMsgBox)(p, Sub(m)
                                    message = MsgText(m)
                                    m.cmdOK.PerformClick()
                                End Sub)
        Menu(p, "MenuProperty")
        Assert.Equal(0, Stuck)
        Assert.StartsWith("ファイル名:<LTEXT 14>prop.mfx<BR>場所:<LTEXT 14>" & dir & "<BR>", message)
        ' times on the 24-hour clock
        Assert.Contains("<BR>更新日時:<LTEXT 14>2026/01/02   21:45:05<BR>", message)
    End Sub

    <Fact>
    Public Sub FileSearchHitOpensTheFile()
        Dim mfx = SaveText("found.mfx", "needle 保存")
        p.Answer(Of frmFileFind)(Sub(d)
                                     d.txtPath.Text = dir
                                     d.txtName.Text = "*"
                                     d.txtWord.Text = "needle"
                                     Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
                                     d.cmdFindStart.PerformClick()
                                     d.ListBox1.SelectedIndex = 0
                                     p.Answer(Of frmChoose)(Sub(c) CType(c.Controls("cmd0"), Button).PerformClick())
                                     d.cmdFileOpen.PerformClick()
                                 End Sub)
        Menu(p, "MenuFindText")
        Assert.Equal(0, Stuck)
        Assert.Equal(mfx, p.Run(Function() pubCommonFileName))
        Assert.Equal("needle 保存", Captions())
    End Sub

    <Fact>
    Public Sub FileSearchTellsAMissingFolderAndGoesPastAFileItCannotOpen()
        ' the hit lies in a subfolder; beside it, in the folder searched first, a link to a file that is gone
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(dir, "sub")).FullName
        IO.File.WriteAllText(IO.Path.Combine(folder, "found.mfx"), """CAPTION"",""needle""" & vbCrLf)
        Diagnostics.Process.Start("ln", "-s /nonexistent.mfx " & IO.Path.Combine(dir, "gone.mfx")).WaitForExit()
        Dim said As New List(Of String), hits As String = Nothing
        p.Answer(Of frmFileFind)(Sub(d)
                                     d.txtName.Text = "*"
                                     d.txtWord.Text = "needle"
                                     For Each path In {IO.Path.Combine(dir, "none"), dir}
                                         d.txtPath.Text = path
                                         Answer(Of frmMsgBox)(p, Sub(m)
                                                                     said.Add(MsgText(m))
                                                                     m.cmdOK.PerformClick()
                                                                 End Sub)
                                         d.cmdFindStart.PerformClick()
                                     Next
                                     hits = String.Join("|", d.ListBox1.Items.Cast(Of String)())
                                     d.cmdCloseDialog.PerformClick()
                                 End Sub)
        Menu(p, "MenuFindText")
        Assert.Equal(0, Stuck)
        Assert.Equal({"検索場所が見つかりません。", "1個のファイルが見つかりました。"}, said)
        Assert.Equal("found.mfx @ " & folder, hits)
    End Sub

    ''' <summary>cups-pdf's output folder for this user: the Out line of its configuration.</summary>
    Private Shared Function PdfFolder() As String
        Dim home = IO.File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(f) f(0) = Environment.UserName)(5)
        Dim out = IO.File.ReadAllLines("/etc/cups/cups-pdf.conf").First(Function(l) l.StartsWith("Out ")).Substring(4).Trim()
        Return out.Replace("${HOME}", home).Replace("${USER}", Environment.UserName)
    End Function

    <Fact>
    Public Sub PrintOfTwoPagesMakesATwoPagePdf()
        NewDocument(p)
        DrawShape(p, "rect", "", New Rectangle(40, 40, 200, 100))
        Menu(p, "MenuNewPage")
        DrawShape(p, "ellipse", "", New Rectangle(40, 40, 200, 100))
        Menu(p, "MenuToolPointer")
        ' a footer for pages 2- (page 2 of 2 only), 1 cm from the paper's right and bottom edges
        p.Answer(Of frmHeader)(Sub(d)
                                   d.txtCaption.Text = "Footer of page 2"
                                   d.cmbHAlign.SelectedIndex = 5
                                   d.txtHLen.Text = "1"
                                   d.cmbVAlign.SelectedIndex = 3
                                   d.txtVLen.Text = "1"
                                   d.txtPageRange.Text = "2-"
                                   d.cmdOK.PerformClick()
                               End Sub)
        Menu(p, "MenuEditHeader")
        Dim folder = PdfFolder()
        Dim before = If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder, "*.pdf"), New String() {})
        ' Xvfb has no window manager to activate the dialog, so its activation (which lists the
        ' printers) is raised as a desktop raises it.
        p.Answer(Of frmPrint)(Sub(d)
                                  GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, {EventArgs.Empty})
                                  d.optPages_0.Checked = True
                                  d.cmbOrientation.SelectedIndex = 0
                                  d.cmdOK.PerformClick()
                              End Sub)
        Menu(p, "MenuPrint")
        ' CUPS prints in the background: wait for the new PDF to be complete
        Dim pdf As String = Nothing
        For i = 1 To 120
            Threading.Thread.Sleep(500)
            pdf = If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder, "*.pdf").Except(before).FirstOrDefault(), Nothing)
            If pdf IsNot Nothing AndAlso IO.File.ReadAllText(pdf).TrimEnd().EndsWith("%%EOF") Then Exit For
        Next
        Assert.NotNull(pdf)
        Assert.Equal(2, Regex.Matches(IO.File.ReadAllText(pdf), "/Type\s*/Page[^s]").Count)
        ' A4 portrait, 413 x 585 pixels at 50 dpi: page 1 has only its rectangle (40, 40)-(240, 140)
        ' of the 640 x 480 canvas, fitted to the page's width from its top left corner; page 2 has
        ' its ellipse there and the footer, its text at the canvas's text size, ending 1 cm (20
        ' pixels) from the right and bottom edges
        Dim box = Ink(pdf, 1)
        Dim want = {26, 26, 155, 90}, got = {box.Left, box.Top, box.Right, box.Bottom}
        Assert.True(want.Zip(got, Function(a, b) Math.Abs(a - b) <= 2).All(Function(near) near), String.Join(",", got))
        box = Ink(pdf, 2)
        want = {26, 26, 393, 565}
        got = {box.Left, box.Top, box.Right, box.Bottom}
        Assert.True(want.Zip(got, Function(a, b) Math.Abs(a - b) <= 2).All(Function(near) near), String.Join(",", got))
        NewDocument(p)
    End Sub

    ''' <summary>The box of a PDF page's dark pixels, in pixels at 50 dpi (pdftoppm, poppler-utils).</summary>
    Private Function Ink(ByVal pdf As String, ByVal page As Integer) As Rectangle
        Dim root = IO.Path.Combine(dir, "page")
        Diagnostics.Process.Start("pdftoppm", String.Format("-r 50 -gray -singlefile -f {0} -l {0} ""{1}"" ""{2}""", page, pdf, root)).WaitForExit()
        Dim b = IO.File.ReadAllBytes(root & ".pgm")
        ' the grey bytes follow the header's three lines: P5, width height, 255
        Dim header = Text.Encoding.ASCII.GetString(b, 0, 30).Split(CChar(vbLf))
        Dim w = CInt(header(1).Split(" "c)(0)), start = header(0).Length + header(1).Length + header(2).Length + 3
        Dim dark = Enumerable.Range(0, b.Length - start).Where(Function(i) b(start + i) < 128).ToList()
        If dark.Count = 0 Then Return Rectangle.Empty
        Return Rectangle.FromLTRB(dark.Min(Function(i) i Mod w), dark.Min(Function(i) i \ w), dark.Max(Function(i) i Mod w), dark.Max(Function(i) i \ w))
    End Function
End Class
