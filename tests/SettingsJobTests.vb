Imports MetafileComposer

''' <summary>
''' The settings and help menus: program options, metafile options, user colours and
''' the .mfx association, the shortcut list and version, starting another composer and erasing
''' the composer's settings. Every setting a test changes is set back.
''' </summary>
<Collection("program")>
Public Class SettingsJobTests
    Implements IDisposable
    Private ReadOnly p As ProgramFixture
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mfc-settingstests")

    Public Sub New(ByVal p As ProgramFixture)
        Me.p = p
        NewDocument(p)
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        IO.Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(dir, True)
    End Sub

    ' The program's own message box: pressed is the name of its button that is clicked.
    Private Sub Reply(ByVal pressed As String, Optional ByVal seen As List(Of String) = Nothing)
        Answer(Of frmMsgBox)(p, Sub(m)
                                    If seen IsNot Nothing Then seen.Add(m.Text & "|" & m.cmdYes.Visible & m.cmdCancel.Visible)
                                    CType(m.Controls.Find(pressed, True)(0), Button).PerformClick()
                                End Sub)
    End Sub

    <Fact>
    Public Sub ProgramOptionsShowTheSettingsAndSetThemOnOK()
        Dim marker0 = CBool(p.Field("bOffMarker")), handle0 = p.Run(Function() pubActiveHandleColor)
        Dim shown As Boolean
        For Each pass In {1, 2}
            ' the markers and the white active handle turned over, and back on the second pass
            p.Answer(Of frmSettings)(Sub(d)
                                         shown = d.chkShowMarker.Checked = (CBool(p.Field("bOffMarker")) = False)
                                         d.chkShowMarker.Checked = Not d.chkShowMarker.Checked
                                         d.chkActiveHandle.Checked = Not d.chkActiveHandle.Checked
                                         d.cmdOK.PerformClick()
                                     End Sub)
            Menu(p, "MenuOptions")
            Assert.True(shown)
            Dim off = CBool(p.Field("bOffMarker"))
            Assert.Equal(If(pass = 1, Not marker0, marker0), off)
            Assert.Equal(Not off, p.Run(Function() p.Main.btnStartEnd.Checked))
            Assert.Equal(If((handle0 = 0) = (pass = 1), &HFFFFFF, 0), p.Run(Function() pubActiveHandleColor))
        Next
    End Sub

    <Fact>
    Public Sub MetafileOptionsSwitchDottedLinesFillAndEnhancedOutput()
        Dim fill0 = p.Run(Function() pubSWFillStyle)
        ' a dashed line drawn in the standard mode is one run of two points; the extended mode
        ' cuts it into dashes
        DrawLine(p, "MenuToolLine", New Point(20, 20), New Point(220, 20))
        Dim m = Active(p)
        p.Run(Sub()
                  m.LineStyle = LineStyleConstants.Dash
                  m.CalcPoints(False)
              End Sub)
        Dim runs = Function() p.Run(Function() m.GetZnCount())
        Assert.Equal(2, runs())
        Reply("cmdYes")
        Menu(p, "MenuMetafile_SWDottedLine")
        Assert.True(runs() > 4)
        Reply("cmdNo")
        Menu(p, "MenuMetafile_SWDottedLine")
        Assert.Equal(2, runs())
        Reply(If(fill0, "cmdNo", "cmdYes"))
        Menu(p, "MenuMetafile_SWFill")
        Assert.Equal(Not fill0, p.Run(Function() pubSWFillStyle))
        Reply(If(fill0, "cmdYes", "cmdNo"))
        Menu(p, "MenuMetafile_SWFill")
        Assert.Equal(fill0, p.Run(Function() pubSWFillStyle))
        Menu(p, "MenuMetafile_Enhanced")
        Assert.False(p.Run(Function() pubOutEMF))
        Menu(p, "MenuMetafile_Enhanced")
        Assert.True(p.Run(Function() pubOutEMF))
        Assert.Equal(0, Stuck)
    End Sub

    ' Import of user colours: OK to the warning, the file, and the message about a wrong file.
    Private Sub Import(ByVal file As String, Optional ByVal seen As List(Of String) = Nothing)
        Answer(Of frmMsgBox)(p, Sub(m)
                                    m.cmdOK.PerformClick()
                                    If seen IsNot Nothing Then Reply("cmdOK", seen)
                                End Sub)
        AnswerFile(p, p.Main.OpenFileDialog1, file)
        Menu(p, "MenuUColorImport")
    End Sub

    <Fact>
    Public Sub UserColoursExportedAndImportedAndTheAssociationUpdated()
        Dim user = Function() p.Run(Function() Enumerable.Range(0, 16).Select(Function(i) ColorTranslator.ToOle(CType(p.Field("btnColorUser_" & i), Button).BackColor)).ToArray())
        Dim colours0 = user()
        Dim saved = IO.Path.Combine(dir, "MfCustColors.txt"), mine = IO.Path.Combine(dir, "mine.txt"), short15 = IO.Path.Combine(dir, "short.txt")
        AnswerFile(p, p.Main.SaveFileDialog1, saved)
        Menu(p, "MenuUColorExport")
        Assert.Equal(colours0.Select(Function(c) CStr(c)).ToArray(), IO.File.ReadAllLines(saved))
        ' 16 lines: a Windows colour value or "r,g,b"; 15 lines are refused with the message
        IO.File.WriteAllLines(mine, {"255", "0,128,255"}.Concat(Enumerable.Repeat("16777215", 14)))
        IO.File.WriteAllLines(short15, Enumerable.Repeat("0", 15))
        Import(mine)
        Dim imported = user()
        Dim seen As New List(Of String)
        Import(short15, seen)
        Dim afterShort = user()
        Import(saved)
        Assert.Equal({255, &HFF8000, &HFFFFFF}, {imported(0), imported(1), imported(15)})
        Assert.Equal(1, seen.Count)
        Assert.Equal(imported, afterShort)
        Assert.Equal(colours0, user())
        ' the association: asked and written (Yes), then nothing to update
        Dim app = IO.Path.GetFileName(p.Run(Function() Application.ExecutablePath))
        Reply("cmdYes")
        Menu(p, "MenuFileAssociate")
        Dim read = GetType(frmMain).GetMethod("SHGetValueA", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim args As Object() = {&H80000001, "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.mfx", "Application", 1, New Text.StringBuilder(255), 255}
        Assert.Equal(0, read.Invoke(Nothing, args))
        Assert.Equal(app, args(4).ToString())
        seen.Clear()
        Reply("cmdOK", seen)
        Menu(p, "MenuFileAssociate")
        Assert.Equal("|FalseFalse", seen.Single().Substring(seen.Single().IndexOf("|")))
        Assert.Equal(0, Stuck)
    End Sub

    <Fact>
    Public Sub ShortcutListPagesThroughAndVersionShowsTheAssembly()
        ' four pages by 次項 (OK), the fifth is the first again; Cancel ends the list
        Dim titles As New List(Of String)
        Dim page As Action(Of frmMsgBox) = Nothing
        page = Sub(m)
                   titles.Add(m.cmdOK.Text & m.Text.Substring(m.Text.Length - 5))
                   If titles.Count < 5 Then
                       m.cmdOK.PerformClick()
                       Answer(Of frmMsgBox)(p, page)
                   Else
                       m.cmdCancel.PerformClick()
                   End If
               End Sub
        Answer(Of frmMsgBox)(p, page)
        Menu(p, "MenuShortCutKeys")
        Assert.Equal({"次項(1/4)", "次項(2/4)", "次項(3/4)", "次項(4/4)", "次項(1/4)"}, titles)
        Dim version As String = Nothing
        p.Answer(Of frmVersion)(Sub(d)
                                    version = d.lblVersion.Text
                                    d.cmdOK.PerformClick()
                                End Sub)
        Menu(p, "MenuAbout")
        Assert.Equal("バージョン " & GetType(frmMain).Assembly.GetName().Version.ToString(), version)
        Assert.Equal(0, Stuck)
    End Sub

    <Fact>
    Public Sub StartAnotherComposerRunsThisProgramBesideThisWindow()
        Dim exe = p.Run(Function() Application.ExecutablePath)
        Dim args = p.Run(Function() "MOVE_POSITION" & vbNullChar & (p.Main.Left + 30) & vbNullChar & (p.Main.Top + 30))
        Answer(Of frmMsgBox)(p, Sub(m) m.cmdOK.PerformClick())
        Menu(p, "MenuNewComposer")
        ' the process started from this one is found by its command line and ended by its id
        Dim self = Process.GetCurrentProcess().Id, cmd As String = Nothing
        Dim parent = Function(id As Integer) CInt(IO.File.ReadAllLines("/proc/" & id & "/status").First(Function(l) l.StartsWith("PPid:")).Substring(5))
        Dim sw = Stopwatch.StartNew()
        Do While cmd Is Nothing AndAlso sw.ElapsedMilliseconds < 10000
            For Each pr In Process.GetProcesses().Where(Function(x) x.Id <> self)
                Try
                    Dim c = IO.File.ReadAllText("/proc/" & pr.Id & "/cmdline")
                    If c.Contains("MOVE_POSITION") AndAlso (parent(pr.Id) = self OrElse parent(parent(pr.Id)) = self) Then
                        cmd = c
                        pr.Kill()
                        pr.WaitForExit(5000)
                    End If
                Catch ex As Exception
                End Try
            Next
        Loop
        Assert.NotNull(cmd)
        Assert.Contains(IO.Path.GetFileName(exe) & vbNullChar & args, cmd)
        Assert.Equal(0, Stuck)
    End Sub

    <Fact>
    Public Sub EraseComposerRefusesWhileEditingAndCancelKeepsTheProgram()
        ' with unsaved edits only the message; without, the question, answered Cancel
        Dim seen As New List(Of String)
        p.Run(Sub() p.Main.bEditFlag = True)
        Reply("cmdOK", seen)
        Menu(p, "MenuEraseComposer")
        p.Run(Sub() p.Main.bEditFlag = False)
        Reply("cmdCancel", seen)
        Menu(p, "MenuEraseComposer")
        Assert.Equal({"|FalseFalse", "|FalseTrue"}, seen.Select(Function(t) t.Substring(t.IndexOf("|"))).ToArray())
        Assert.True(p.Run(Function() p.Main.Visible AndAlso pubFormLoaded))
        Assert.Equal(0, Stuck)
    End Sub

    ''' <summary>
    ''' The read-aloud conversion table that cannot be written (a folder in the place of
    ''' mfread.tbl in the program folder) is reported, not lost without a word.
    ''' </summary>
    <Fact>
    Public Sub ConversionTableThatCannotBeSavedIsReported()
        Dim tbl = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "mfread.tbl")
        IO.Directory.CreateDirectory(tbl)
        Dim told = 0
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each m In Application.OpenForms.OfType(Of frmMsgBox)().Where(Function(f) f.Visible).ToList()
                                    told += 1
                                    m.cmdOK.PerformClick()
                                Next
                            End Sub
        Try
            p.Run(Sub() tm.Start())
            p.Answer(Of frmInfoText)(Sub(d) d.Close())
            Menu(p, "MenuRead_3")
        Finally
            p.Run(Sub() tm.Dispose())
            IO.Directory.Delete(tbl)
        End Try
        Assert.Equal(1, told)
    End Sub
End Class
