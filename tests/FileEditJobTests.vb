Imports MetafileComposer

''' <summary>
''' File and edit jobs: open with preview, append and combine files, save as, header
''' and footer, character type and text size, deleting outliers and duplicates, the eyedropper
''' and the parenthesis tool, each run through its menu item on input made in the test.
''' </summary>
<Collection("program")>
Public Class FileEditJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-fileeditjobs")

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        IO.Directory.CreateDirectory(dir)
        NewDocument(p)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        NewDocument(p)
        IO.Directory.Delete(dir, True)
    End Sub

    ' A figure put on the current page as the program's own code adds one (AddMfItem): a line,
    ' or a rectangle with the text.
    Private Function Add(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal text As String = "") As MfMake
        Return p.Run(Function()
                         Dim m As New MfMake
                         If Len(text) > 0 Then
                             m.FigType = FigTypeConstants.FIG_FUNDAMENTAL
                             m.FundType = "rect"
                             m.Caption = text
                         Else
                             m.FigType = FigTypeConstants.FIG_LINE
                         End If
                         m.AddData(x1, y1)
                         m.AddData(x2, y2)
                         m.CalcPoints(False)
                         AddMfItem(m)
                         Return m
                     End Function)
    End Function

    ' A document of one line saved as dir/name.mfx by the program's Save.
    Private Function Saved(ByVal name As String, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As String
        Dim file = IO.Path.Combine(dir, name & ".mfx")
        NewDocument(p)
        Add(x1, y1, x2, y2)
        p.Run(Sub()
                  pubCommonFileName = file
                  p.Main.bEditFlag = True
                  p.Main.MenuSave.PerformClick()
              End Sub)
        NewDocument(p)
        Return file
    End Function

    ' The top-level figures of a page as "x1,y1-x2,y2" of their bounds.
    Private Function Boxes(ByVal page As Integer) As String()
        Return p.Run(Function() MfCollection(page).Cast(Of MfMake)().Where(Function(m) m.NoParent).Select(Function(m) m.MinX & "," & m.MinY & "-" & m.MaxX & "," & m.MaxY).ToArray())
    End Function

    Private Sub OK()
        p.Answer(Of frmMsgBox)(Sub(m)
                                   m.Enabled = True
                                   m.cmdOK.PerformClick()
                               End Sub)
    End Sub

    ' The preview dialog (frmFolderView) shown beside the main window, 6 thumbnails a row.
    Private Function FolderView() As frmFolderView
        Return p.Run(Function()
                         Dim d As New frmFolderView With {.nDiv = 6}
                         d.Show(p.Main)
                         Return d
                     End Function)
    End Function

    ' Runs a on the program's thread, pressing OK on each message box it shows; gives back how
    ' many there were.
    Private Function Confirmed(ByVal a As Action) As Integer
        Return p.Run(Function()
                         Dim n = 0
                         Dim tm As New Timer With {.Interval = 100}
                         AddHandler tm.Tick, Sub()
                                                 Dim m = Application.OpenForms.OfType(Of frmMsgBox)().FirstOrDefault(Function(x) x.Visible)
                                                 If m Is Nothing Then Return
                                                 n += 1
                                                 m.Enabled = True
                                                 m.cmdOK.PerformClick()
                                             End Sub
                         tm.Start()
                         a()
                         tm.Dispose()
                         Return n
                     End Function)
    End Function

    ' The dialog lists folder as it does for a folder chosen with ディレクトリの変更; gives back
    ' the number of message boxes shown.
    Private Function Listed(ByVal d As frmFolderView, ByVal folder As String) As Integer
        Return Confirmed(Sub()
                             d.Folder = folder
                             d.DrawFolder()
                         End Sub)
    End Function

    Private Function Member(ByVal d As frmFolderView, ByVal name As String) As Object
        Return p.Run(Function() GetType(frmFolderView).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d))
    End Function

    ' A key pressed in the dialog; gives back the number of message boxes shown.
    Private Function Press(ByVal d As frmFolderView, ByVal key As Keys) As Integer
        Return Confirmed(Sub() GetType(frmFolderView).GetMethod("frmFolderView_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, New Object() {d, New KeyEventArgs(key)}))
    End Function

    ' folder/bad.mfx: the saved file with its first point read as "10,ab", and a bad.mfd beside it.
    Private Function Malformed(ByVal saved As String, ByVal folder As String) As String
        Dim file = IO.Path.Combine(folder, "bad.mfx")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(file, IO.File.ReadAllText(saved).Replace("10,10", "10,ab"))
        IO.File.WriteAllBytes(IO.Path.ChangeExtension(file, "mfd"), New Byte(15) {})
        Return file
    End Function

    Private Sub Close(ByVal d As frmFolderView)
        p.Run(Sub()
                  d.Close()
                  d.Dispose()
              End Sub)
    End Sub

    <Fact>
    Public Sub OpenWithPreviewLoadsTheClickedFile()
        Saved("a", 10, 10, 50, 20)
        p.Run(Sub() pubCommonFileName = IO.Path.Combine(dir, "x.mfx"))
        ' Mono's folder dialog: the folder chosen and OK
        p.Run(Sub()
                  Dim tm As New Timer With {.Interval = 100}
                  AddHandler tm.Tick, Sub()
                                          Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.Text = "Browse For Folder")
                                          If f Is Nothing Then Return
                                          tm.Stop()
                                          tm.Dispose()
                                          CType(f.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FolderBrowserDialog).SelectedPath = dir
                                          f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                      End Sub
                  tm.Start()
              End Sub)
        ' the first thumbnail, once drawn, double-clicked
        p.Answer(Of frmFolderView)(Sub(d)
                                       Dim field = Function(name As String) d.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d)
                                       Dim raise = Sub(name As String, e As EventArgs) GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d.Panel1, New Object() {e})
                                       Dim tm As New Timer With {.Interval = 100}
                                       AddHandler tm.Tick, Sub()
                                                               If field("bmpPage") Is Nothing OrElse CBool(field("PreviewDrawing")) Then Return
                                                               tm.Stop()
                                                               tm.Dispose()
                                                               raise("OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                                                               raise("OnDoubleClick", EventArgs.Empty)
                                                           End Sub
                                       tm.Start()
                                   End Sub)
        Menu(p, "MenuPreviewOpen")
        For i = 1 To 50
            If Not p.Run(Function() p.Main.timFolderView.Enabled) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal({"10,10-50,20"}, Boxes(0))
        Assert.EndsWith("a.mfx", p.Run(Function() pubCommonFileName))
    End Sub

    <Fact>
    Public Sub FolderViewDeletingTheLastThumbnailClearsTheSelection()
        Saved("a", 10, 10, 50, 20)
        Saved("b", 10, 10, 50, 20)
        Dim c = Saved("c", 10, 10, 50, 20)
        Dim d = FolderView()
        Listed(d, dir)
        ' the listing ends with c selected; Delete, confirmed, deletes it
        Assert.Equal(1, Press(d, Keys.Delete))
        Assert.False(IO.File.Exists(c))
        ' nothing is selected then: Delete asks nothing again, and a and b stay listed
        Dim boxes = Press(d, Keys.Delete)
        Dim last As Integer = Member(d, "PreviewMaxIndex")
        Close(d)
        Assert.Equal(0, boxes)
        Assert.Equal(1, last)
        Assert.Equal(2, IO.Directory.GetFiles(dir, "*.mfx").Length)
    End Sub

    <Fact>
    Public Sub FolderViewChangedToAFolderOfOneFileListsIt()
        Dim a = Saved("a", 10, 10, 50, 20)
        Saved("b", 10, 10, 50, 20)
        Dim one = IO.Path.Combine(dir, "one")
        IO.Directory.CreateDirectory(one)
        IO.File.Copy(a, IO.Path.Combine(one, "x.mfx"))
        Malformed(a, IO.Path.Combine(dir, "bad"))
        Dim d = FolderView()
        Listed(d, dir)
        ' the folder changed to one of a single file: listed without an error
        Dim boxes = Listed(d, one)
        Dim last As Integer = Member(d, "PreviewMaxIndex")
        ' back to a and b (b selected), then to a folder whose only file is malformed: its message,
        ' and nothing is left selected, so the menu offers neither Open nor Delete
        Listed(d, dir)
        Dim badBoxes = Listed(d, IO.Path.Combine(dir, "bad"))
        Dim offered = p.Run(Function()
                                GetType(frmFolderView).GetMethod("MenuFolderView_Opening", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, New Object() {d.MenuFolderView, New ComponentModel.CancelEventArgs()})
                                Return d.MenuOpen.Enabled OrElse d.MenuDelete.Enabled
                            End Function)
        Close(d)
        Assert.Equal(0, boxes)
        Assert.Equal(0, last)
        Assert.Equal(1, badBoxes)
        Assert.False(offered)
    End Sub

    <Fact>
    Public Sub FolderViewLeavesNoMalformedFileOpen()
        Dim bad = Malformed(Saved("a", 10, 10, 50, 20), dir)
        Dim d = FolderView()
        ' the listing stops at the malformed file with its message
        Dim boxes = Listed(d, dir)
        Close(d)
        Assert.Equal(1, boxes)
        ' and neither it nor its .mfd is left open
        For Each f In {bad, IO.Path.ChangeExtension(bad, "mfd")}
            Using s As New IO.FileStream(f, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub AppendAndCombineFiles()
        Dim a = Saved("a", 10, 10, 50, 20)
        Saved("b", 100, 60, 200, 100)
        ' both files' first pages onto one page of a new document
        p.Answer(Of frmFileCombine)(Sub(d)
                                        d.txtPath.Text = dir
                                        d.cmdUpdate.PerformClick()
                                        For i = 0 To d.ListBox1.Items.Count - 1
                                            d.ListBox1.SetSelected(i, True)
                                        Next
                                        OK()
                                        d.cmdOK.PerformClick()
                                    End Sub)
        Menu(p, "MenuCombineFiles")
        Assert.Equal({"10,10-50,20", "100,60-200,100"}, Boxes(0))
        ' a's page added after them
        AnswerFile(p, p.Main.OpenFileDialog1, a)
        Menu(p, "MenuAppend")
        Assert.Equal(1, p.Run(Function() MfPageMax))
        Assert.Equal({"10,10-50,20"}, Boxes(1))
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheDocumentUnderTheNewName()
        Dim file = IO.Path.Combine(dir, "saved.mfx")
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(120, 40))
        AnswerFile(p, p.Main.SaveFileDialog1, IO.Path.Combine(dir, "saved"))
        Menu(p, "MenuSaveAs")
        Assert.Equal(file, p.Run(Function() pubCommonFileName))
        Assert.False(p.Main.bEditFlag)
        NewDocument(p)
        p.CallPrivate("MFXFileOpen", file)
        Assert.Equal({"20,20-120,40"}, Boxes(0))
    End Sub

    <Fact>
    Public Sub HeaderIsAddedSavedAndDeleted()
        p.Answer(Of frmHeader)(Sub(d)
                                   d.txtCaption.Text = "Draft"
                                   d.cmdOK.PerformClick()
                               End Sub)
        Menu(p, "MenuEditHeader")
        Dim entry = CType(p.Field("MenuHeaderFooters"), ToolStripMenuItem())(1)
        Assert.Equal("Draft", entry.Text)
        ' saved with the document
        Dim file = IO.Path.Combine(dir, "h.mfx")
        Add(10, 10, 50, 20)
        p.Run(Sub()
                  pubCommonFileName = file
                  p.Main.bEditFlag = True
                  p.Main.MenuSave.PerformClick()
              End Sub)
        Assert.Contains("""PRINTHEADER""", IO.File.ReadAllText(file))
        ' the entry's own item opens it again; Delete, confirmed, removes it
        p.Answer(Of frmHeader)(Sub(d)
                                   OK()
                                   d.cmdDelete.PerformClick()
                               End Sub)
        p.Run(Sub() entry.PerformClick())
        Assert.Equal("", entry.Text)
    End Sub
    <Fact>
    Public Sub CharacterTypeAndTextSize()
        Dim m = Add(10, 10, 200, 40, "hello world")
        p.Run(Sub()
                  m.Selected = True
                  p.Main.SetMfActive(m, False)
              End Sub)
        Dim caption = Function(item As String)
                          Menu(p, item)
                          Return p.Run(Function() m.Caption)
                      End Function
        Assert.Equal("HELLO WORLD", caption("MenuCase_Upper"))
        Assert.Equal("hello world", caption("MenuCase_Lower"))
        Assert.Equal("Hello World", caption("MenuCase_Proper"))
        Assert.Equal("Ｈｅｌｌｏ　Ｗｏｒｌｄ", caption("MenuCase_Wide"))
        Assert.Equal("Hello World", caption("MenuCase_Narrow"))
        p.Run(Sub() m.Caption = "ひらがな")
        Assert.Equal("ヒラガナ", caption("MenuCase_Katakana"))
        Assert.Equal("ひらがな", caption("MenuCase_Hiragana"))
        ' 150 percent of the size
        Dim size0 = p.Run(Function() m.FontSize)
        p.Answer(Of frmInput)(Sub(d)
                                  d.txtInput.Text = "150"
                                  d.cmbInput.Text = "150"
                                  d.cmdOK.PerformClick()
                              End Sub)
        Menu(p, "MenuFontResize")
        Assert.Equal(size0 * 1.5F, p.Run(Function() m.FontSize))
    End Sub

    <Fact>
    Public Sub DeleteOutliersAndDuplicates()
        Add(10, 10, 50, 20)
        Add(-100, -100, -50, -50)
        Dim c = Add(10, 10, 50, 20)
        p.Run(Sub() c.LineColor = &HFF)
        ' the line left of and above the canvas goes
        OK()
        Menu(p, "MenuDeleteOutliers")
        Assert.Equal({"10,10-50,20", "10,10-50,20"}, Boxes(0))
        ' of the two lines that differ only in colour the front one stays
        p.Answer(Of frmMsgBox)(Sub(d)
                                   d.Enabled = True
                                   d.cmdYes.PerformClick()
                               End Sub)
        Menu(p, "MenuDeleteDuplicated")
        Assert.Same(c, Figures(p).Single())
    End Sub

    <Fact>
    Public Sub EyedropperGivesTheSelectedLineTheCanvasColour()
        Dim r = Add(100, 100, 200, 200, " ")
        Dim l = Add(10, 10, 50, 20)
        p.Run(Sub()
                  r.FillColor = &HFF
                  r.FillStyle = FillStyleConstants.FSSolid
                  l.Selected = True
                  p.Main.Redraw(False)
              End Sub)
        Dim template = p.Run(Function() p.Main.MfTemplate.LineColor)
        Menu(p, "MenuToolSpuit")
        ' the red at (150,150), applied as the line colour of the selection
        p.Answer(Of frmChoose)(Sub(d) CType(d.Controls("cmd0"), Button).PerformClick())
        Click(p, 150, 150)
        Dim colours = p.Run(Function() {l.LineColor, p.Main.MfTemplate.LineColor})
        p.Run(Sub() p.Main.MfTemplate.LineColor = template)
        Assert.Equal({&HFF, &HFF}, colours)
    End Sub

    <Fact>
    Public Sub ParenthesisToolDrawsBothBrackets()
        ' round brackets on both sides of (100,100)-(200,200): depth 30% and width 10% of the
        ' half width 50 put the outer curves 15 and the inner ones 10 outside the box
        p.Answer(Of frmParenthesis)(Sub(d) d.cmdOK.PerformClick())
        Menu(p, "MenuToolParenthesis")
        Drag(p, 100, 100, 200, 200)
        Menu(p, "MenuToolPointer")
        Dim g = Active(p)
        Assert.Equal("parenthesis", g.FundType)
        Assert.Equal({"90,100-100,200", "85,100-100,200", "200,100-210,200", "200,100-215,200"}, p.Run(Function() g.Children.Cast(Of MfMake)().Select(Function(m) m.MinX & "," & m.MinY & "-" & m.MaxX & "," & m.MaxY).ToArray()))
    End Sub
End Class
