' Spell-checks the captions of text objects with Word through late-bound automation and a user
' dictionary, and rewrites each caption with the user's corrections. It also handles the
' spell-check, append-copy, extended-style and help menus. DoSpellCheck walks each page in range,
' then each object, then each word of a caption, asking Word and the dialog form about each word
' and keeping the "all" choices for the whole run. CopyAddMfItem adds copies of the selected
' objects on the current page to the shared ClipCollection, then relinks the copies to each other
' through the originals' IDKey. The two style toggles flip global flags that the menu check marks
' read back each time the menu opens.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileSystem
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '文字列のスペルチェック
    Private Sub DoSpellCheck(ByVal Index As Integer)
        ' GetObject raises an error when no Word instance is running; under Resume Next that error
        ' only leaves wApp as Nothing, which the next test relies on.
        On Error Resume Next

        Dim wApp As Object
        Dim myDocs As Object

        Dim bLaunchFlag As Boolean
        Dim objNew As Object

        ' The two collections last for one run. collIgnoreAll holds WordCorrect
        ' word-to-replacement pairs from "CORRECTALL", and collCorrectAll holds plain words from
        ' "IGNOREALL".
        Dim collCorrectAll As Collection
        Dim collIgnoreAll As Collection
        Dim objWordCorrect As Object

        Dim myDic As String
        Dim myDate As Boolean
        Dim dicDate As String
        Dim myDictionary As SpellChecker
        Dim bDictionary As Boolean
        Dim bAddedNewWord As Boolean

        ' The code attaches to a running Word first. bLaunchFlag records that this routine started
        ' Word itself, so that only then is Word quit at the end.
        wApp = GetObject(, "Word.Application")
        If wApp Is Nothing Then
            wApp = CreateWordObject()
            If wApp Is Nothing Then
                Exit Sub
            End If
            bLaunchFlag = True
        End If

        ' An open document is made sure of before the application-level CheckSpelling and
        ' GetSpellingSuggestions calls below are made.
        myDocs = CallByName(wApp, "Documents", VbGet)
        If CallByName(myDocs, "Count", VbGet) = 0 Then
            'ドキュメントがないときは追加しておく
            CallByName(myDocs, "Add", VbMethod)
        End If

        ' The dictionary path comes from the pubSpellCheckDic setting.
        myDic = pubSpellCheckDic
        ' A name with no path separator is resolved through AppFile.
        If InStr(myDic, IO.Path.DirectorySeparatorChar) = 0 Then
            myDic = AppFile(myDic)
        End If

        '自作ユーザー辞書を操作するメニューを用いてスペルチェックを行う
        '一旦動作を中断しても辞書を更新する
        ' With no dictionary name set there is no user dictionary: no words to load, save or add.
        bDictionary = Len(pubSpellCheckDic) > 0
        ' myDate is True only when the file exists, a stored time exists, and the file's time
        ' differs from that stored time. A missing file or no stored time leaves it False before
        ' it is passed to LoadDictionary.
        myDictionary = New SpellChecker
        If VB.Len(Dir(myDic)) = 0 Then
            myDate = False
        Else
            ' The stored time is the file time recorded after the last save in this routine.
            dicDate = GetSetting("メタファイル コンポーザ", "SpellCheck", "DicTime", "")
            '日付を比較し、同じではない場合に更新するようにする。
            If VB.Len(dicDate) > 0 Then
                myDate = (FileDateTime(myDic) <> CDate(dicDate))
            End If
        End If
        ' When either the load or the save fails, adding words is turned off, but checking goes
        ' on.
        If bDictionary AndAlso myDictionary.LoadDictionary(myDic, myDate) = False Then
            bDictionary = False
        End If

        '新規にユーザー辞書を作成する
        If bDictionary AndAlso myDictionary.SaveDictionary(myDic) = False Then
            bDictionary = False
        End If

        ' The prompt appears only when a dictionary name was set but could not be used. Cancel
        ' leaves before any caption is touched.
        If bDictionary = False AndAlso Len(pubSpellCheckDic) > 0 Then
            If GMsgBox("スペルチェックは実行できますが、新しい単語をユーザー辞書ファイル<BR 2>" & myDic & "<BR 2>に登録することはできません。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        ' For Dialog Function
        CenterAlign(frmSpellCheck, DLG_VERTPOS.DVP_Center)

        Dim OldPageNo As Integer


        Dim myNewCorrect As WordCorrect

        Dim myStr As String
        Dim i As Integer
        Dim k As Integer
        Dim myTemp As String
        Dim sTemp As String
        Dim sTemp2 As String
        Dim sTemp3 As String
        Dim nNest As Integer
        Dim nLen As Integer
        Dim myObj As MfMake
        Dim nStart As Integer, nEnd As Integer

        Dim bIsCorrectAll As Boolean
        Dim bIsIgnoreAll As Boolean
        Dim bIsNumeric As Boolean

        Dim bFlagRedraw As Boolean
        Dim allChecked As Boolean


        ' The page is remembered so that a completed run can go back to it.
        OldPageNo = MfPage

        collCorrectAll = New Collection
        collIgnoreAll = New Collection

        ' Index 0 checks only the current page. Any other value checks pages 0 to MfPageMax, and
        ' the undo buffer is cleared because per-change undo is taken only in the single-page
        ' case.
        If Index = 0 Then
            nStart = MfPage
            nEnd = MfPage
        Else
            nStart = 0
            nEnd = MfPageMax
            '全ページ
            ClearUndoBuffer(False)
        End If

        For k = nStart To nEnd

            If Index <> 0 Then
                ' PageTo makes page k the current page, so MfCollection(MfPage) below yields that
                ' page's objects.
                PageTo(k, False)
            End If

            For Each myObj In MfCollection(MfPage)

                ' Only fundamental objects with a non-empty caption are checked. Other objects are
                ' passed over but still get the Esc test.
                If myObj.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    If VB.Len(myObj.Caption) > 0 Then
                        myStr = myObj.Caption

                        nLen = VB.Len(myStr)

                        ' myTemp rebuilds the caption piece by piece while myStr shrinks from the
                        ' front. At nextEvent, myTemp replaces the caption only if it differs from
                        ' it.
                        myTemp = ""
                        Do
                            sTemp = VB.Left(myStr, 1)
                            ' A tag is copied unchanged up to its matching ">", with nesting
                            ' counted. For example, "<a<b>>x" gives i = 6 and copies "<a<b>>",
                            ' leaving "x".
                            If sTemp = "<" Then            '開く不等号スキップ
                                i = 1
                                nNest = 0
                                Do
                                    sTemp2 = VB.Mid(myStr, i, 1)
                                    If sTemp2 = "<" Then nNest = nNest + 1
                                    If sTemp2 = ">" Then
                                        nNest = nNest - 1
                                        If nNest = 0 Then Exit Do
                                    End If
                                    ' When no ">" closes the tag, i stops at nLen and the rest of
                                    ' the caption is copied as tag text.
                                    If i < nLen Then i = i + 1 Else Exit Do
                                Loop
                                myTemp = myTemp & VB.Left(myStr, i)
                                myStr = VB.Mid(myStr, i + 1)
                            Else
                                ' Only a letter starts a word. Any other character is moved to
                                ' myTemp one at a time, and the loop restarts until a letter
                                ' appears or the text runs out.
                                If sTemp Like "[A-Za-z]" Then     '英字から単語のチェックを始める
                                Else
                                    myTemp = myTemp & sTemp
                                    myStr = VB.Mid(myStr, 2)
                                    If VB.Len(myStr) <> 0 Then Continue Do
                                End If

                                nLen = VB.Len(myStr)
                                ' When the text runs out, the code jumps straight to nextEvent and
                                ' skips the lines that mark the run as stopped.
                                If nLen = 0 Then GoTo nextEvent

                                bIsCorrectAll = False
                                bIsIgnoreAll = False
                                bIsNumeric = False
                                ' The word runs until the first character that cannot be part of a
                                ' word. For "Helo<b>", i stops at 5 and the word is "Helo". If no
                                ' such character is found, i ends at nLen + 1 and the whole
                                ' remainder becomes the word.
                                For i = 1 To nLen
                                    sTemp = VB.Mid(myStr, i, 1)
                                    '英数字、ハイフン、アポストロフィ、スラッシュ以外で単語を区切る
                                    If sTemp Like "[!-'/0-9A-Za-z]" Then
                                        Exit For
                                    End If
                                    ' Any digit in the word marks it numeric, and numeric words
                                    ' are kept without being checked.
                                    If bIsNumeric = False Then
                                        If sTemp Like "[0-9]" Then
                                            bIsNumeric = True
                                        End If
                                    End If
                                Next
                                sTemp = VB.Left(myStr, i - 1)
                                myStr = VB.Mid(myStr, i)
                                ' Short words are padded to 32 characters so that the status text
                                ' keeps the same width from word to word.
                                If VB.Len(sTemp) < 32 Then
                                    StatusBarHelp("スペルチェック [ESC]で中止: " & VB.Left(sTemp & Space(32), 32))
                                Else
                                    StatusBarHelp("スペルチェック [ESC]で中止: " & sTemp)
                                End If
                                ' Replacement pairs are checked first, then ignored words. Both
                                ' comparisons use "=" on the exact word.
                                For Each objWordCorrect In collIgnoreAll
                                    If sTemp = CType(objWordCorrect, WordCorrect).Word Then
                                        sTemp3 = CType(objWordCorrect, WordCorrect).Correct
                                        bIsIgnoreAll = True
                                        Exit For
                                    End If
                                Next objWordCorrect
                                If bIsIgnoreAll = False Then
                                    For Each objWordCorrect In collCorrectAll
                                        If sTemp = CStr(objWordCorrect) Then
                                            bIsCorrectAll = True
                                            Exit For
                                        End If
                                    Next objWordCorrect
                                End If
                                If bIsIgnoreAll = True Then
                                    ' A stored "CORRECTALL" replacement is used as given, without
                                    ' passing through AutoCase.
                                    myTemp = myTemp & sTemp3
                                Else
                                    If bIsCorrectAll = True Or bIsNumeric = True Then
                                        myTemp = myTemp & sTemp
                                        GoTo nextWord
                                    End If
                                    'Wordの語句解析を呼び出し
                                    If CBool(CallByName(wApp, "CheckSpelling", VbMethod, sTemp)) Then
                                        myTemp = myTemp & sTemp
                                        GoTo nextWord
                                    End If
                                    'ユーザー辞書による解析
                                    If myDictionary.Find(sTemp) = True Then
                                        myTemp = myTemp & sTemp
                                        GoTo nextWord
                                    End If
                                    objNew = CallByName(wApp, "GetSpellingSuggestions", VbMethod, sTemp)

                                    With frmSpellCheck
                                        .cmdAddDictionary.Enabled = bDictionary
                                        .ListBox1.Items.Clear()
                                        ' With no suggestions the list shows a placeholder entry
                                        ' and is disabled, so nothing can be picked from it.
                                        If CInt2(CallByName(objNew, "Count", VbGet)) = 0 Then
                                            .ListBox1.Items.Add("なし")
                                            .ListBox1.Enabled = False
                                        Else
                                            For Each objWordCorrect In objNew
                                                .ListBox1.Items.Add(CallByName(objWordCorrect, "Name", VbGet))
                                            Next objWordCorrect
                                            .ListBox1.Enabled = True
                                        End If
                                        .txtWord.Text = sTemp
                                        .txtCorrect.Text = ""
                                        ' The dialog reports the button pressed through Tag. It is
                                        ' cleared before the dialog opens so that no earlier
                                        ' choice carries over.
                                        .Tag = Nothing

                                        .ShowDialog(Me)
                                        System.Windows.Forms.Application.DoEvents()

                                        Select Case CStr(.Tag)
                                            Case "CORRECT"
                                                ' The typed correction is passed through AutoCase
                                                ' together with the original word.
                                                myTemp = myTemp & AutoCase(sTemp, .txtCorrect.Text)
                                            Case "CORRECTALL"
                                                '入力した語句に置換する
                                                myTemp = myTemp & AutoCase(sTemp, .txtCorrect.Text)
                                                ' The trimmed correction is stored, so later matches
                                                ' of this word in this run are replaced without
                                                ' asking.
                                                myNewCorrect = New WordCorrect
                                                myNewCorrect.Word = sTemp
                                                myNewCorrect.Correct = Trim(.txtCorrect.Text)
                                                collIgnoreAll.Add(myNewCorrect)
                                            Case "IGNORE"
                                                '元の語句とする
                                                myTemp = myTemp & sTemp
                                            ' The word is stored so that later matches in this run
                                            ' are kept without asking.
                                            Case "IGNOREALL"
                                                '元の語句とする
                                                myTemp = myTemp & sTemp
                                                collCorrectAll.Add(sTemp)
                                            Case "ADDDIC"
                                                '現在の語句とする
                                                myTemp = myTemp & sTemp
                                                '辞書登録後すべて不問とする
                                                sTemp = .txtWord.Text
                                                myDictionary.AddWord(Trim(sTemp))
                                                ' The dictionary is saved once, after the loops, and
                                                ' only when this flag is set.
                                                bAddedNewWord = True
                                            Case "CANCEL"
                                                ' Cancel keeps the current word and all the text
                                                ' after it. allChecked then stops the object and
                                                ' page loops, and nextEvent still writes the caption
                                                ' if it already changed.
                                                myTemp = myTemp & sTemp & myStr
                                                allChecked = True
                                                GoTo nextEvent
                                        End Select
                                    End With
                                End If

nextWord:
                                If VB.Len(myStr) = 0 Then GoTo nextEvent

                                ' Esc is polled after each word. Leaving the Do loop here is the
                                ' only path to the lines below it.
                                If EscKeyDown() = True Then
                                    Exit Do
                                End If
                            End If
                        Loop

                        ' The unchecked remainder is kept, and the run is marked as stopped.
                        myTemp = myTemp & myStr
                        allChecked = True
nextEvent:
                        ' On a single page, one undo point is taken before the first changed
                        ' caption, so one undo reverts the whole run.
                        If myTemp <> myObj.Caption Then
                            If Index = 0 Then
                                If bFlagRedraw = False Then
                                    SetUndo(Nothing)
                                    bFlagRedraw = True
                                End If
                            End If

                            myObj.Caption = myTemp
                            bEditFlag = True
                        End If
                        If allChecked = True Then Exit For
                    End If
                End If
                ' Esc is also polled after each object, so pressing it stops even on pages with no
                ' captions.
                If EscKeyDown() = True Then
                    allChecked = True
                    Exit For
                End If
            Next myObj

            If allChecked = True Then Exit For
        Next k

        ' The file time is stored after saving, so that the next run finds the same time and
        ' myDate stays False.
        If bAddedNewWord = True Then
            myDictionary.SaveDictionary(myDic)
            SaveSetting("メタファイル コンポーザ", "SpellCheck", "DicTime", CStr(FileDateTime(myDic)))
        End If

        StatusBarHelp("")
        ' A Word instance that was already running is left open.
        If bLaunchFlag = True Then
            CallByName(wApp, "Quit", VbMethod)
        End If

        wApp = Nothing
        ' allChecked is True only after Cancel or Esc. Only a finished run goes back to the
        ' starting page and shows the completion message.
        If allChecked = False Then
            PageTo(OldPageNo, False)
            Redraw(False)
            GMsgBox("スペルチェックが完了しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        Else
            Redraw(False)
        End If
    End Sub

    Private Sub MenuSpellCheck_ThisPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSpellCheck_ThisPage.Click
        pubDialogTitle = "スペルチェック"
        '1ページのスペルチェック
        DoSpellCheck(0)
        EndMenu()
    End Sub

    Private Sub MenuSpellCheck_AllPages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSpellCheck_AllPages.Click
        pubDialogTitle = "スペルチェック"
        '全部のページのスペルチェック
        DoSpellCheck(1)
        EndMenu()
    End Sub


    Private Sub MenuSpellCheck_UserDictionary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSpellCheck_UserDictionary.Click
        pubDialogTitle = GetMenuName(sender)
        ' The Try with an empty Catch ignores any exception, so EndMenu still runs.
        Try
            DoSetSpellCheck()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub

    '追加コピー
    Private Sub MenuCopyAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyAppend.Click, PMenuCopyAppend.Click
        pubDialogTitle = GetMenuName(sender)
        Try
            DoMenuCopyAdd()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub


    '追加コピー
    Private Sub DoMenuCopyAdd()
        On Error Resume Next
        ' A non-default cursor means a busy state, and nothing is selected means nothing to add.
        ' In both cases the routine returns before changing any clipboard state.
        If System.Windows.Forms.Cursor.Current <> System.Windows.Forms.Cursors.Default Then Exit Sub
        If AnySelection() = False Then Exit Sub

        ' Any clip-page collection is cleared, and the copy source is set to the current page with
        ' no paste page yet.
        If pubClipPageCount > 0 Then EraseClipPageCollection()
        nCopyPage = MfPage
        nPastePage = -1

        ' ClipCollection is not cleared first, so the copies are added after whatever it already
        ' holds.
        CopyAddMfItem()
        If ClipCollection.Count > 0 Then
            ClipboardSetLink(Me, LinkInfo)
            CopyFromNowhere = False
        End If


    End Sub

    ' 追加のクリップを行う
    Private Sub CopyAddMfItem()
        On Error Resume Next

        Dim myMf As MfMake, yourMf As MfMake
        Dim sKey As String

        ' With no active object there is nothing to copy, and the clipboard state is left
        ' unchanged.
        If MfActive Is Nothing Then Exit Sub

        FullSelection()


        ' IDKey is cleared on every object of the page first. A non-empty IDKey then marks exactly
        ' the objects copied in this call, and it maps each one to its copy's key.
        For Each myMf In MfCollection(MfPage)
            myMf.IDKey = ""
        Next myMf

        For Each myMf In MfCollection(MfPage)


            ' Copying starts only at a chain head with a selected relative, then follows MfNext so
            ' that the whole chain is copied in order, with the selection and active state carried
            ' over.
            If myMf.SelectedRelatives() = True Then
                If myMf.IsHead = True Then
                    Do
                        yourMf = New MfMake
                        myMf.CopyObject(yourMf, False, False)
                        yourMf.Selected = myMf.Selected
                        yourMf.Activate = (myMf Is MfActive)
                        ClipCollection.Add(yourMf, yourMf.Key, Nothing, Nothing)
                        myMf.IDKey = yourMf.Key

                        myMf = myMf.MfNext
                    Loop Until myMf Is Nothing
                End If
            End If
        Next myMf

        ' The second pass points each copy's previous, next, parent and child links at other
        ' copies, found by key through the originals' IDKey. Without it the copies would not be
        ' linked to each other.
        For Each myMf In MfCollection(MfPage)
            With myMf
                sKey = .IDKey
                If VB.Len(sKey) > 0 Then
                    If .HasPrev() Then ClipCollection(sKey).MfPrev = ClipCollection(.MfPrev.IDKey)
                    If .HasNext() Then ClipCollection(sKey).MfNext = ClipCollection(.MfNext.IDKey)
                    If .HasParent() Then ClipCollection(sKey).MfParent = ClipCollection(.MfParent.IDKey)

                    '子キーのリストを新しくする
                    For Each yourMf In .Children
                        ClipCollection(sKey).Children.Add(ClipCollection(yourMf.IDKey), Nothing, Nothing, Nothing)
                    Next yourMf
                End If
            End With
        Next myMf

        ' The paste button and the clipboard link follow whether ClipCollection holds anything.
        If ClipCollection.Count > 0 Then
            btnPaste.Enabled = True
            ClipboardSetLink(Me, LinkInfo)
        Else
            btnPaste.Enabled = False
        End If

    End Sub

    '点線を拡張スタイルで描く
    Private Sub MenuMetafile_SWDottedLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMetafile_SWDottedLine.Click
        On Error Resume Next
        Dim myMf As MfMake
        Dim k As Integer

        pubDialogTitle = GetMenuName(sender)
        Dim result As MsgBoxResult
        Dim myStyle As MsgBoxStyle
        ' When the setting is off, the No button is the default, so pressing Enter keeps the
        ' current state.
        If pubSWDottedLine = False Then
            myStyle = MsgBoxStyle.DefaultButton2
        End If

        frmMsgBox.YesNo_CheckUnCheck()
        result = GMsgBox("このチェックボックスをオンにすると拡張モードで点線を描きます。<BR>ただし、四角形、円、角の丸い四角形については、各オブジェクトの設定ダイアログで[輪郭線に拡張スタイルを許す]をチェックしないと、拡張モードは適用されません。<BR 2>このチェックボックスをオフにすると標準モードで点線を描きます。<BR>標準モードでは線幅が1より大きいとき、点線を描けません。<BR>ただし、標準モードでもジオメトリックペンを指定すれば、線幅が1よりも大きい点線を描くことができます。" & CurrentSetting(pubSWDottedLine), MsgBoxStyle.YesNoCancel Or myStyle, "", Nothing, 0)
        frmMsgBox.CaptionRevert()

        ' Yes means on and No means off. A choice equal to the current state changes nothing.
        If result = MsgBoxResult.Cancel Then Exit Sub
        If result = MsgBoxResult.Yes And pubSWDottedLine = True Then Exit Sub
        If result = MsgBoxResult.No And pubSWDottedLine = False Then Exit Sub
        pubSWDottedLine = Not pubSWDottedLine
        ' The line-pitch popup menu is usable only while extended dotted lines are on.
        PopupMenuLinePitch.Enabled = pubSWDottedLine

        UseWaitCursor = True

        ' Each object on every page gets CalcPoints once the style changes, not just the current
        ' page, and the wait cursor shows during this loop.
        For k = 0 To MfPageMax

            StatusBarHelp(k & " ページのスタイルを変換中...")
            For Each myMf In MfCollection(k)
                myMf.CalcPoints(False)
            Next myMf
        Next k
        StatusBarHelp("")

        UseWaitCursor = False

        Redraw(False)
        EndMenu()
    End Sub

    '塗りつぶしを拡張スタイルで描く
    Private Sub MenuMetafile_SWFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuMetafile_SWFill.Click
        On Error Resume Next

        pubDialogTitle = GetMenuName(sender)

        Dim result As MsgBoxResult
        Dim myStyle As MsgBoxStyle
        ' Same dialog pattern as the dotted-line toggle. Here only a redraw follows the change.
        If pubSWFillStyle = False Then
            myStyle = MsgBoxStyle.DefaultButton2
        End If

        frmMsgBox.YesNo_CheckUnCheck()
        result = GMsgBox("このチェックボックスをオンにすると拡張モードで塗りつぶします。<BR>拡張モードでは画面と印刷結果とでほぼ同じ塗りつぶし効果が得られます。<BR>拡張モードで塗りつぶすときは、拡張メタファイルで出力したほうが図形の輪郭部での塗りつぶしが正確になります。<BR 2>このチェックボックスをオフにすると標準モードで塗りつぶします。<BR>描画はより高速ですが、画面と印刷結果とで塗りつぶし効果は必ずしも一致しません。" & CurrentSetting(pubSWFillStyle), MsgBoxStyle.YesNoCancel Or myStyle, "", Nothing, 0)
        frmMsgBox.CaptionRevert()

        If result = MsgBoxResult.Cancel Then Exit Sub
        If result = MsgBoxResult.Yes And pubSWFillStyle = True Then Exit Sub
        If result = MsgBoxResult.No And pubSWFillStyle = False Then Exit Sub
        pubSWFillStyle = Not pubSWFillStyle

        Redraw(False)
        EndMenu()

    End Sub


    ''' <summary>
    ''' The check marks are read from the global flags each time the menu opens, so they stay in
    ''' step with changes made elsewhere.
    ''' </summary>
    Private Sub MenuMetafileOption_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles MenuMetafileOption.DropDownOpening
        MenuMetafile_SWDottedLine.Checked = pubSWDottedLine
        MenuMetafile_SWFill.Checked = pubSWFillStyle
        MenuMetafile_Enhanced.Checked = pubOutEMF
    End Sub

    Private Sub DoMenuContents()

        Dim sKeyWord As String
        On Error Resume Next

        ' While a color is being picked, the color-picking help page takes priority over
        ' everything else.
        If bGetColor = True Then
            ShowHelp(0, "getcolor", "")
            Exit Sub
        End If

        ' While a drawing tool is selected, the help keyword comes from that tool. Otherwise it
        ' comes from the active object, and with no active object no help is shown.
        If CurrentFigType <> FigTypeConstants.FIG_NONE Then
            Select Case CurrentFigType
                Case FigTypeConstants.FIG_LINE
                    sKeyWord = "drawline"
                Case FigTypeConstants.FIG_CURVE
                    sKeyWord = "spline"
                Case FigTypeConstants.FIG_FUNDAMENTAL
                    Select Case FundExtra
                        Case FundExtraConstants.FUND_EX_AXIS
                            sKeyWord = "toolaxis"
                        Case FundExtraConstants.FUND_EX_BARGRAPH
                            sKeyWord = "toolbargraph"
                        Case FundExtraConstants.FUND_EX_PARENTHESIS
                            sKeyWord = "toolparenthesis"
                        Case FundExtraConstants.FUND_EX_PLOT3D
                            sKeyWord = "tool3dplot"
                        Case FundExtraConstants.FUND_EX_IMPLICIT
                            sKeyWord = "toolimplicit"
                        Case FundExtraConstants.FUND_EX_TABLE
                            sKeyWord = "tooltable"
                        Case Else
                            sKeyWord = "fundamental"
                    End Select
                Case FigTypeConstants.FIG_FUNC1
                    sKeyWord = "function1"
                Case FigTypeConstants.FIG_FUNC2
                    sKeyWord = "function2"
            End Select
            ShowHelp(0, sKeyWord, "")
            Exit Sub
        Else
            If Not MfActive Is Nothing Then
                Select Case MfActive.FigType
                    Case FigTypeConstants.FIG_LINE
                        sKeyWord = "drawline"
                    Case FigTypeConstants.FIG_CURVE
                        If MfActive.FundType = "bezier" Then
                            sKeyWord = "bezier"
                        Else
                            sKeyWord = "spline"
                        End If
                    Case FigTypeConstants.FIG_FUNDAMENTAL
                        Select Case MfActive.FundType
                            Case "rectarea"
                                sKeyWord = "rectarea"
                            Case "pagearea"
                                sKeyWord = "pagearea"
                            Case "table"
                                sKeyWord = "tooltable"
                            Case Else
                                ' For a plain fundamental object, a picture name wins over a
                                ' caption, and a caption wins over the generic page.
                                If VB.Len(MfActive.PictureName) > 0 Then
                                    sKeyWord = "drawpicture"
                                ElseIf VB.Len(MfActive.Caption) > 0 Then
                                    sKeyWord = "caption"
                                Else
                                    sKeyWord = "fundamental"
                                End If
                        End Select
                    Case FigTypeConstants.FIG_FUNC1
                        sKeyWord = "function1"
                    Case FigTypeConstants.FIG_FUNC2
                        sKeyWord = "function2"
                    Case FigTypeConstants.FIG_GROUP
                        Select Case MfActive.FundType
                            Case "axis"
                                sKeyWord = "toolaxis"
                            Case "bargraph"
                                sKeyWord = "toolbargraph"
                            Case "parenthesis"
                                sKeyWord = "toolparenthesis"
                            Case "threed"
                                sKeyWord = "tool3dplot"
                            Case "implicit"
                                sKeyWord = "toolimplicit"
                            Case "bunpu"
                                sKeyWord = "toolbunpu"
                            Case "draw"
                                sKeyWord = "cmdplot"
                            Case Else
                                sKeyWord = "grouping"
                        End Select
                End Select
                ShowHelp(0, sKeyWord, "")
            End If
        End If

    End Sub

    Private Sub MenuOpenHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpenHelp.Click
        pubDialogTitle = "ヘルプ"
        ' Any exception from the help lookup is ignored, so EndMenu still runs.
        Try
            DoMenuContents()
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub

End Class
