' Handles the main form's `.mfx` file association in the registry, plus the state of several menus
' and the dialogs they open. Click handlers set `pubDialogTitle`, call a worker routine, and then
' either call `EndMenu` or clear the title again. `DropDownOpening` handlers recompute each item's
' `Enabled` or check state every time a menu opens, reading `MfActive` and the figures on page
' `MfPage` of `MfCollection`. The colour and parenthesis routines read the active figure, run a
' dialog, and write the result back only when the dialog is confirmed.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.CompilerServices

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Vertex submenu items that `MenuVertex_DropDownOpening` enables one by one, not through
    ''' `MenuEnable`.
    ''' </summary>
    Friend WithEvents MenuVertexDivide_UpDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexDivide_LeftRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexStart_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexEnd_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexExtend_Horz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexExtend_Vert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuVertexEdit As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' `Auto` marshals the strings as Unicode on NT-based Windows. The function returns the number
    ''' of characters copied, or 0 on failure.
    ''' </summary>
    Private Declare Auto Function GetLongPathName Lib "kernel32" Alias "GetLongPathName" (ByVal strshort As String, ByVal strlong As Text.StringBuilder, ByVal nchar As Integer) As Integer
    ''' <summary>
    ''' Predefined registry root handles. Written as hex literals they are negative `Integer`s,
    ''' which carry the same 32-bit pattern the shell functions expect.
    ''' </summary>
    Private Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Private Const HKEY_CURRENT_USER As Integer = &H80000001
    ''' <summary>
    ''' ANSI variants. `dwBytes` is in/out: buffer size going in, bytes returned coming out. A
    ''' return value of 0 means success, and the `If` tests rely on that.
    ''' </summary>
    Private Declare Function SHGetValueA Lib "shlwapi" (ByVal hKey As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal szSubkey As String, <MarshalAs(UnmanagedType.LPStr)> ByVal szValue As String, ByRef dwType As Integer, ByVal lpstr As Text.StringBuilder, ByRef dwBytes As Integer) As Integer
    Private Declare Function SHSetValueA Lib "shlwapi" (ByVal hKey As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal szSubkey As String, <MarshalAs(UnmanagedType.LPStr)> ByVal szValue As String, ByVal dwType As Integer, ByVal lpstr As String, ByVal dwBytes As Integer) As Integer
    ''' <summary>
    ''' Gives the byte length of the string's ANSI form, which is what `SHSetValueA` needs as its
    ''' data size; for multibyte characters this differs from `Len`.
    ''' </summary>
    Private Declare Function lstrlenA Lib "kernel32" (<MarshalAs(UnmanagedType.LPStr)> ByVal s As String) As Integer

    ''' <summary>
    ''' Removes one quote from each end if present, then asks the OS for the long form of the path.
    ''' For example, `"C:\PROGRA~1\x.mfx"` (with quotes) becomes `C:\PROGRA~1\x.mfx` and then its
    ''' long equivalent; a path that cannot be resolved comes back unquoted but otherwise unchanged.
    ''' </summary>
    Private Function GetLongName(ByVal s As String) As String
        '----------------------------------------
        ' 機能: 長いファイル名を得る
        ' 引数: ByVal s As String 'ファイル名
        '----------------------------------------
        Dim dataBuffer As New Text.StringBuilder(512)
        ' A failing API call falls through to the test below instead of raising.
        On Error Resume Next
        '
        If VB.Left(s, 1) = """" Then s = Mid(s, 2)
        '
        If VB.Right(s, 1) = """" Then s = VB.Left(s, Len(s) - 1)
        '
        Dim nRet As Integer
        ' Capacity is 511, one less than the 512-character buffer.
        nRet = GetLongPathName(s, dataBuffer, 511)
        ' Err is set only by an exception from the call; a zero return value means the API
        ' failed.
        If Err.Number <> 0 Or nRet = 0 Then
            GetLongName = s
        Else
            GetLongName = dataBuffer.ToString
        End If
    End Function

    ''' <summary>
    ''' Tests writability by creating the file named by `MF_TEMPX`, writing one line, closing it and
    ''' deleting it. If the open, write or close fails, control jumps to the handler and the
    ''' function keeps its default of `False`. If only the delete fails, the result is already
    ''' `True`.
    ''' </summary>
    Private Function CanWrite() As Boolean
        '----------------------------------------
        ' 機能: 現在の作業フォルダに書き込み可能化を
        '       調べる
        '----------------------------------------
        On Error GoTo ERROR_HANDLER
        Dim MyFileNum As Integer
        '
        MyFileNum = FreeFile()
        ' `OpenMode.Output` creates the file or truncates an existing one.
        FileOpen(MyFileNum, MF_TEMPX, OpenMode.Output)
        PrintLine(MyFileNum, "test")
        FileClose(MyFileNum)
        CanWrite = True
        System.IO.File.Delete(MF_TEMPX)
        Exit Function
        '
ERROR_HANDLER:
        ' Closes every file opened with `FileOpen`, so a handle left open by a failed write is
        ' released.
        Reset()
    End Function

    ''' <summary>
    ''' The clicked item's name becomes the dialog title. Errors are ignored so that `EndMenu`
    ''' always runs.
    ''' </summary>
    Private Sub MenuFileAssociate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuFileAssociate.Click
        pubDialogTitle = GetMenuName(eventSender)
        On Error Resume Next
        '
        CheckShellExecute()
        EndMenu()
    End Sub

    ''' <summary>
    ''' Compares three registry entries against the running executable. The ProgID open command is
    ''' silently corrected when it already exists and differs. The per-user "Application" choice and
    ''' the `Applications\&lt;exe&gt;` open command are shown to the user and rewritten only if they
    ''' answer Yes.
    ''' </summary>
    Private Sub CheckShellExecute()
        Dim FI As System.IO.FileInfo
        '
        Dim nLen As Integer
        Dim [nExt] As Integer = 0
        Dim sSubkeyA As String
        Dim sSubkeyB As String = ""
        Dim sAppname As String = ""
        Dim sOpenkey As String = ""
        Dim sOpenkeyApp As String = ""
        Dim sTempStr As String
        Dim sOpen As String
        Dim lpstr As System.Text.StringBuilder
        Dim sAppname_Requested As String
        '
        ' 拡張子の関連付けの確認
        '
        FI = New System.IO.FileInfo(Application.ExecutablePath)
        sAppname_Requested = FI.Name
        sTempStr = FI.DirectoryName
        If VB.Right(sTempStr, 1) <> "\" Then sTempStr = sTempStr & "\"
        ' This key is rewritten only when it already holds a value. An absent or empty value
        ' leaves `sOpenkey` empty and skips the update.
        sSubkeyA = "mfx_auto_file\shell\open\command"
        '
        ' mfxのmfx_auto_file\shell\open
        '
        nLen = 255
        lpstr = New System.Text.StringBuilder(nLen)
        ' An empty value name reads the key's default value.
        If SHGetValueA(HKEY_CLASSES_ROOT, sSubkeyA, "", 1, lpstr, nLen) = 0 Then
            sOpenkey = lpstr.ToString
        End If
        If Len(sOpenkey) > 0 Then
            ' This command form has an unquoted executable path followed by `"%1%"`, unlike the
            ' fully quoted form built for `sSubkeyB`. The comparison ignores case.
            sOpen = sTempStr & sAppname_Requested & " ""%1%"""
            If UCase(sOpenkey) <> UCase(sOpen) Then
                nLen = lstrlenA(sOpen)
                SHSetValueA(HKEY_CLASSES_ROOT, sSubkeyA, "", 1, sOpen, nLen)
                [nExt] = 0
            End If
        End If
        '
        ' .mfxのApplication
        '
        sSubkeyA = "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.mfx"
        sSubkeyB = "Applications\" & sAppname_Requested & "\shell\open\command"
        '
        nLen = 255
        lpstr = New System.Text.StringBuilder(nLen)
        If SHGetValueA(HKEY_CURRENT_USER, sSubkeyA, "Application", 1, lpstr, nLen) = 0 Then
            sAppname = lpstr.ToString
        End If
        '
        nLen = 255
        lpstr = New System.Text.StringBuilder(nLen)
        If SHGetValueA(HKEY_CLASSES_ROOT, sSubkeyB, "", 1, lpstr, nLen) = 0 Then
            sOpenkeyApp = lpstr.ToString
        End If
        '
        ' .mfxのオープン
        '
        sOpen = """" & sTempStr & sAppname_Requested & """ ""%1"""
        ' A placeholder replaces an empty value so the message shows something, and a missing
        ' entry then counts as a mismatch in the test below.
        If Len(sAppname) = 0 Then sAppname = "(設定なし)"
        If Len(sOpenkeyApp) = 0 Then sOpenkeyApp = "(設定なし)"
        ' A case-insensitive mismatch in either value prompts the user. Only a Yes answer sets
        ' `nExt` and leads to the writes below.
        If UCase(sAppname) <> UCase(sAppname_Requested) Or UCase(sOpenkeyApp) <> UCase(sOpen) Then
            Select Case GMsgBox("現在のmfx拡張子ファイルの関連付け<BR 2>[.mfx]<TAB>" & sAppname & "<BR>[open]<TAB>" & sOpenkeyApp & "<BR 2>を次のように更新しますか。<BR 2>[.mfx]<TAB>" & sAppname_Requested & "<BR>[open]<TAB>" & sOpen, vbYesNo, "")
                Case vbYes
                    [nExt] = 1
            End Select
        Else
            ' When both values already match, the message appears only once `pubFormLoaded` is
            ' set, and nothing is written.
            If pubFormLoaded Then GMsgBox("現在のmfx拡張子の関連付け<BR 2>[.mfx]<TAB>" & sAppname & "<BR>[open]<TAB>" & sOpenkeyApp & "<BR 2>更新の必要はありません。")
            Exit Sub
        End If
        ' Writes the executable name as the per-user "Application" value and the quoted command as
        ' the default value of `sSubkeyB`. Each data size comes from `lstrlenA`.
        If [nExt] Then
            sAppname = sAppname_Requested
            nLen = lstrlenA(sAppname)
            SHSetValueA(HKEY_CURRENT_USER, sSubkeyA, "Application", 1, sAppname, nLen)
            '
            nLen = lstrlenA(sOpen)
            SHSetValueA(HKEY_CLASSES_ROOT, sSubkeyB, "", 1, sOpen, nLen)
        End If
    End Sub

    ''' <summary>
    ''' Four handlers, each shared by a main-menu item and a popup item, pass indices 0 to 3, which
    ''' become 1 to 4 thumbnail columns.
    ''' </summary>
    Private Sub MenuThumbCols_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuThumbCols_0.Click, PMenuThumbCols_0.Click
        pubDialogTitle = "サムネイルの列数の設定"
        On Error Resume Next
        '
        DoMenuThumbCols(0)
        EndMenu()
    End Sub

    Private Sub MenuThumbCols_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuThumbCols_1.Click, PMenuThumbCols_1.Click
        pubDialogTitle = "サムネイルの列数の設定"
        On Error Resume Next
        '
        DoMenuThumbCols(1)
        EndMenu()
    End Sub

    Private Sub MenuThumbCols_2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuThumbCols_2.Click, PMenuThumbCols_2.Click
        pubDialogTitle = "サムネイルの列数の設定"
        On Error Resume Next
        '
        DoMenuThumbCols(2)
        EndMenu()
    End Sub

    Private Sub MenuThumbCols_3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuThumbCols_3.Click, PMenuThumbCols_3.Click
        pubDialogTitle = "サムネイルの列数の設定"
        On Error Resume Next
        '
        DoMenuThumbCols(3)
        EndMenu()
    End Sub

    ''' <summary>
    ''' Acts only on a change; for example, Index 2 sets 3 columns unless 3 are already set.
    ''' Enabling `timResize` leaves the relayout to that timer, and `ThumbnailFocus` is called with
    ''' the current page.
    ''' </summary>
    Private Sub DoMenuThumbCols(ByVal Index As Short)
        If nColsThumbnail <> Index + 1 Then
            nColsThumbnail = Index + 1
            timResize.Enabled = True
            ThumbnailFocus(MfPage)
        End If
    End Sub

    ''' <summary>
    ''' The title is set for the length of the dialog and cleared afterwards, whether or not the
    ''' user confirms.
    ''' </summary>
    Private Sub PMenuLineColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PMenuLineColor.Click
        pubDialogTitle = "線の色の設定"
        DoPMenuLineColor()
        pubDialogTitle = ""
    End Sub

    ''' <summary>
    ''' Starts from the active figure's line colour and treats an `Invisible` line style as
    ''' transparent. After a confirmed dialog, `WhichColor` is set to the line target, then
    ''' `TransParent` chooses between `LetTransparent` and `LetColor` with `theActiveLineColor`.
    ''' Without an active figure, or on cancel, nothing changes.
    ''' </summary>
    Private Sub DoPMenuLineColor()
        Dim theActiveLineColor As Integer
        Dim TransParent As Integer
        Dim bRet As Boolean
        Dim frmColor As frmColor
        '
        On Error Resume Next
        '
        If MfActive Is Nothing Then Exit Sub
        frmColor = My.Forms.frmColor
        frmColor.btnTransparentColor.Enabled = True
        theActiveLineColor = MfActive.LineColor
        TransParent = 0
        ' -1 is VB's `True`; the `If TransParent` test below checks for nonzero.
        If MfActive.LineStyle = LineStyleConstants.Invisible Then TransParent = -1
        bRet = frmColor.ShowCurrentPosV(Me, theActiveLineColor, TransParent, "線の色")
        frmColor.btnTransparentColor.Enabled = True
        If Not bRet Then Exit Sub
        frmColor = Nothing
        WhichColor = WhichColorConstants.WC_LINE
        If TransParent Then
            LetTransparent()
        Else
            LetColor(theActiveLineColor)
        End If
    End Sub

    ''' <summary>
    ''' Sets the current page's `Printable` flag. Turning printing on happens at once. Turning it
    ''' off first asks for confirmation, and Cancel leaves the flag unchanged.
    ''' </summary>
    Private Sub PrintCheck(ByVal bPrint As Boolean)
        ' bNoConfUnprintable keeps the box's check state across calls; once True, later switches
        ' to unprintable skip the confirmation.
        Static bNoConfUnprintable As Boolean
        '
        If bPrint = False Then
            If bNoConfUnprintable = False Then
                ' `SetFeedback` runs before the prompt, and `frmMsgBox.Checked` is read after OK;
                ' that value is what fills the static flag.
                frmMsgBox.SetFeedback()
                If GMsgBox("このページを印刷しないようにします。<BR>このページは全画面表示からも除外されます。", MsgBoxStyle.Information Or vbOKCancel, "") = vbCancel Then Exit Sub
                bNoConfUnprintable = frmMsgBox.Checked()
            End If
        End If
        MfCollection(MfPage).Printable = bPrint
    End Sub

    Private Sub MenuThisPagePrintable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuThisPagePrintable.Click
        pubDialogTitle = "印刷設定"
        On Error Resume Next
        '
        PrintCheck(MfCollection(MfPage).Printable = False)
        EndMenu()
    End Sub

    Private Sub PMenuPrintable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PMenuPrintable.Click
        ' Routes the popup item through the main menu item so both share one title and one code
        ' path.
        Me.MenuThisPagePrintable.PerformClick()
    End Sub

    Private Sub PMenuPasteHere_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PMenuPasteHere.Click
        pubDialogTitle = "ここに貼り付け"
        DoMenuPaste(2, False)
        pubDialogTitle = ""
    End Sub

    ''' <summary>
    ''' The target item is enabled first because `PerformClick` raises `Click` only on an enabled
    ''' item.
    ''' </summary>
    Private Sub PMenuBackColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PMenuPageBkgColor.Click
        Me.MenuPageBkgColor.Enabled = True
        Me.MenuPageBkgColor.PerformClick()
    End Sub

    Private Sub PMenuFillColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PMenuFillColor.Click
        pubDialogTitle = "塗りつぶしの色の設定"
        DoPMenuFillColor()
        pubDialogTitle = ""
    End Sub

    ''' <summary>
    ''' Same flow as the line colour routine, but for fill. `FSTransparent` marks transparency and
    ''' `WC_FILL` is the target.
    ''' </summary>
    Private Sub DoPMenuFillColor()
        Dim theActiveFillColor As Integer
        Dim TransParent As Integer
        Dim bRet As Boolean
        Dim frmColor As frmColor
        '
        On Error Resume Next
        '
        If MfActive Is Nothing Then Exit Sub
        frmColor = My.Forms.frmColor
        frmColor.btnTransparentColor.Enabled = True
        theActiveFillColor = MfActive.FillColor
        TransParent = 0
        If MfActive.FillStyle = FillStyleConstants.FSTransparent Then TransParent = -1
        bRet = frmColor.ShowCurrentPosV(Me, theActiveFillColor, TransParent, "塗りつぶしの色")
        frmColor.btnTransparentColor.Enabled = True
        If Not bRet Then Exit Sub
        frmColor = Nothing
        WhichColor = WhichColorConstants.WC_FILL
        If TransParent Then
            LetTransparent()
        Else
            LetColor(theActiveFillColor)
        End If
    End Sub

    ''' <summary>
    ''' Puts the radio mark on whichever of the three deform-mode items matches `nDeformMode`. Every
    ''' transform command needs an active figure.
    ''' </summary>
    Private Sub MenuTransform_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuTransform.DropDownOpening
        Dim ci As Integer
        Dim bFlag As Boolean
        '
        For ci = 0 To 2
            MenuRadioCheck(MenuDeformMode(ci), ci = nDeformMode)
        Next
        '
        bFlag = MfActive IsNot Nothing
        MenuFlip_UpDown.Enabled = bFlag
        MenuFlip_LeftRight.Enabled = bFlag
        MenuRotate.Enabled = bFlag
        MenuTrapezoid.Enabled = bFlag
        MenuSlant.Enabled = bFlag
        MenuScale.Enabled = bFlag
        MenuSetSize.Enabled = bFlag
        MenuFreeTransform.Enabled = bFlag
        MenuFreeTransform4.Enabled = bFlag
        MenuSymmetric.Enabled = bFlag
    End Sub

    ''' <summary>
    ''' Sets the align-mode radio marks, then checks whether each align item would change anything.
    ''' The scan covers selected top-level figures on the current page that are not yet `Operated`.
    ''' `SetConnectionOperated` is called on each one, and `ClearOperation` runs before the scan,
    ''' which tests `Operated`.
    ''' </summary>
    Private Sub MenuAlign_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAlign.DropDownOpening
        Dim cmk As Integer
        Dim bFlag As Boolean
        '
        For cmk = 0 To 2
            MenuRadioCheck(MenuAlignMode(cmk), cmk = nAlignMode)
        Next
        ClearOperation()
        Dim mc As MfMake
        Dim nSelection As Long
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single
        Dim mx As Single
        Dim my As Single
        '
        Dim lx As Boolean
        Dim Rx As Boolean
        Dim ty As Boolean
        Dim by As Boolean
        Dim hx As Boolean
        Dim vy As Boolean
        '
        Dim x11 As Single
        Dim x12 As Single
        Dim y11 As Single
        Dim y12 As Single
        Dim wdx As Single
        Dim wdy As Single
        '
        Dim wx As Boolean
        Dim wy As Boolean
        '
        Dim sizex As Boolean
        Dim sizey As Boolean
        '
        For Each mc In MfCollection(MfPage)
            If mc.NoParent And mc.Selected And mc.Operated = False Then
                nSelection += 1
                With mc
                    .SetConnectionOperated()
                    ' When guides are shown, `sizex` and `sizey` become `True` if any scanned
                    ' figure can be sized to the guide.
                    If pubGuideShow Then
                        If sizex = False Then sizex = .CanSizeGuideX(pubGuideX)
                        If sizey = False Then sizey = .CanSizeGuideY(pubGuideY)
                    End If
                    If nSelection = 1 Then
                        '最初の図形
                        x1 = .MinX2
                        x2 = .MaxX2
                        y1 = .MinY2
                        y2 = .MaxY2
                        mx = (x1 + x2) / 2
                        my = (y1 + y2) / 2
                        '
                        wdx = x2 - x1
                        wdy = y2 - y1
                    Else
                        '2番目以降の図形
                        x11 = .MinX2
                        x12 = .MaxX2
                        y11 = .MinY2
                        y12 = .MaxY2
                        If lx = False Then lx = x1 <> x11
                        If Rx = False Then Rx = x2 <> x12
                        If ty = False Then ty = y1 <> y11
                        If by = False Then by = y2 <> y12
                        If hx = False Then hx = mx <> 0.5 * (x11 + x12)
                        If vy = False Then vy = my <> 0.5 * (y11 + y12)
                        If wx = False Then wx = wdx <> x12 - x11
                        If wy = False Then wy = wdy <> y12 - y11
                    End If
                End With
            End If
        Next
        '
        bFlag = Not (MfActive Is Nothing)
        '
        MenuAlignHorzEqual.Enabled = nSelection > 2
        MenuAlignVertEqual.Enabled = nSelection > 2
        '
        MenuAdjustCoord.Enabled = MfCollection(MfPage).Count > 0
        If bFlag Then
            Select Case MfActive.FigType
                Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CIRCLE
                Case Else
            End Select
            ' `nAlignMode` values below 2 need two or more selected figures. In other modes the
            ' active figure alone is enough.
            If nAlignMode < 2 Then
                bFlag = nSelection > 1
            Else
                bFlag = True
            End If
        End If
        If bFlag = False Then
            MenuAlignLeft.Enabled = False
            MenuAlignHorzCenter.Enabled = False
            MenuAlignRight.Enabled = False
            MenuAlignTop.Enabled = False
            MenuAlignVertCenter.Enabled = False
            MenuAlignBottom.Enabled = False
            MenuAlignWidth.Enabled = False
            MenuAlignHeight.Enabled = False
            MenuAlignWidthAndHeight.Enabled = False
        ElseIf nAlignMode = AlignModeConstants.ALIGNMODE_GUIDE Then
            MenuAlignLeft.Enabled = lx Or x1 <> pubGuideX
            MenuAlignHorzCenter.Enabled = hx Or 0.5 * (x1 + x2) <> pubGuideX
            MenuAlignRight.Enabled = Rx Or x2 <> pubGuideX
            MenuAlignTop.Enabled = ty Or y1 <> pubGuideY
            MenuAlignVertCenter.Enabled = vy Or 0.5 * (y1 + y2) <> pubGuideY
            MenuAlignBottom.Enabled = by Or y2 <> pubGuideY
            MenuAlignWidth.Enabled = sizex
            MenuAlignHeight.Enabled = sizey
            MenuAlignWidthAndHeight.Enabled = sizex Or sizey
        Else
            MenuAlignLeft.Enabled = lx
            MenuAlignHorzCenter.Enabled = hx
            MenuAlignRight.Enabled = Rx
            MenuAlignTop.Enabled = ty
            MenuAlignVertCenter.Enabled = vy
            MenuAlignBottom.Enabled = by
            MenuAlignWidth.Enabled = wx
            MenuAlignHeight.Enabled = wy
            MenuAlignWidthAndHeight.Enabled = wx Or wy
        End If
    End Sub

    ''' <summary>
    ''' Sets the item and its direct drop-down children only; deeper levels are untouched.
    ''' </summary>
    Private Sub MenuEnable(ByVal m As ToolStripMenuItem, ByVal b As Boolean)
        Dim it As ToolStripItem
        m.Enabled = b
        For Each it In m.DropDownItems
            it.Enabled = b
        Next
    End Sub

    ''' <summary>
    ''' The move-direction items show a checkmark image (lime is its transparent colour) on the
    ''' entry matching `PointMoveDirection`.
    ''' </summary>
    Private Sub MenuVertex_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuVertex.DropDownOpening
        Dim ci As Integer
        For ci = 0 To 2
            If ci = PointMoveDirection Then
                MenuMoveDir(ci).Image = My.Resources.CHECKMARK
                MenuMoveDir(ci).ImageTransparentColor = Color.Lime
            Else
                MenuMoveDir(ci).Image = Nothing
            End If
        Next
        ' Without an active figure, every vertex submenu and its children is disabled.
        If MfActive Is Nothing Then
            MenuEnable(MenuVertexAlign, False)
            MenuEnable(MenuVertexTrim, False)
            MenuEnable(MenuVertexRemove, False)
            MenuEnable(MenuVertexDivide, False)
            MenuEnable(MenuVertexDivideByNum, False)
            MenuEnable(MenuVertexExtractByNum, False)
            MenuEnable(MenuCopyVertexData, False)
            MenuEnable(MenuVertexLeftShift, False)
            MenuEnable(MenuVertexStart, False)
            MenuEnable(MenuVertexEnd, False)
            MenuEnable(MenuVertexSwap, False)
            MenuEnable(MenuVertexBindStartEnd, False)
            MenuEnable(MenuVertexEdit, False)
            MenuEnable(MenuVertexExtend, False)
            MenuEnable(MenuVertexTrimByFigure, False)
            MenuEnable(MenuVertexDivide, False)
            Exit Sub
        End If
        Dim fgAlign As Boolean
        ' `CanAlignPoints` governs align, trim and remove together.
        fgAlign = MfActive.CanAlignPoints()
        MenuEnable(MenuVertexAlign, fgAlign)
        MenuEnable(MenuVertexTrim, fgAlign)
        MenuEnable(MenuVertexRemove, fgAlign)
        MenuEnable(MenuVertexEdit, True)
        ' The Divide parent is set after its two children so that it reflects whether either is
        ' available.
        MenuVertexDivide_UpDown.Enabled = MfActive.CanDivGuideUpDown
        MenuVertexDivide_LeftRight.Enabled = MfActive.CanDivGuideLeftRight
        MenuVertexDivide.Enabled = MenuVertexDivide_LeftRight.Enabled Or MenuVertexDivide_UpDown.Enabled
        ' Figure types up to 2 get start, end and swap fully enabled.
        If MfActive.FigType <= 2 Then
            Dim nLen As Boolean
            nLen = MfActive.DataCount > 2
            MenuEnable(MenuVertexStart, True)
            MenuEnable(MenuVertexEnd, True)
            MenuEnable(MenuVertexSwap, True)
        Else
            '基本図形グループ
            MenuEnable(MenuVertexStart, False)
            MenuEnable(MenuVertexEnd, False)
            '
            MenuVertexStart.Enabled = MfActive.IsGroupLineOrCurveOrError
            MenuVertexStart_Delete.Enabled = MenuVertexStart.Enabled
            MenuVertexEnd.Enabled = MenuVertexStart.Enabled
            MenuVertexEnd_Delete.Enabled = MenuVertexEnd.Enabled
            MenuEnable(MenuVertexSwap, MfActive.CanSwapEx)
        End If
        MenuEnable(MenuVertexDivideByNum, MfActive.CanDivide)
        Dim bCanCut As Boolean
        ' `CanCut` governs extract, copy vertex data and left shift.
        bCanCut = MfActive.CanCut
        MenuEnable(MenuVertexExtractByNum, bCanCut)
        MenuEnable(MenuCopyVertexData, bCanCut)
        MenuEnable(MenuVertexLeftShift, bCanCut)
        Dim ptType As FigTypeConstants
        ' Binding start to end depends on the type of `MfTail`, not of `MfActive`. A group
        ' qualifies only when the active figure's `FundType` is empty.
        ptType = MfActive.MfTail.FigType
        MenuVertexBindStartEnd.Enabled = ptType <= 2 OrElse ptType = FigTypeConstants.FIG_FUNC1 OrElse ptType = FigTypeConstants.FIG_FUNC2 OrElse (ptType = FigTypeConstants.FIG_GROUP And MfActive.FundType = "")
        '
        MenuEnable(MenuVertexExtend, True)
        MenuVertexExtend_Horz.Enabled = MfActive.FigType = FigTypeConstants.FIG_LINE
        MenuVertexExtend_Vert.Enabled = MfActive.FigType = FigTypeConstants.FIG_LINE
        MenuVertexExtend_ByLength.Enabled = MfActive.FigType = FigTypeConstants.FIG_LINE
        MenuVertexExtend_ByScale.Enabled = MfActive.FigType = FigTypeConstants.FIG_LINE
        MenuVertexTrimByFigure.Enabled = True
    End Sub

    ''' <summary>
    ''' With `CONVERT_NODIALOG` the active figure is only regenerated. `CONVERT_SHOWDIALOG` fills
    ''' the dialog from the active figure. `CONVERT_NEW` fills it with defaults sized from the drag
    ''' rectangle (`MoveX`,`MoveY`)-(`X`,`Y`). Cancel returns `False` with nothing changed.
    ''' Otherwise an undo step is taken, the dialog values are stored, the figure is updated, and
    ''' `bEditFlag` is set.
    ''' </summary>
    Public Function Parenthesis(ByVal ConvertMode As ConvertModeConstants, ByVal X As Single, ByVal Y As Single) As Boolean
        Dim f As frmParenthesis
        '
        If ConvertMode <> ConvertModeConstants.CONVERT_NODIALOG Then
            f = frmParenthesis
            If ConvertMode = ConvertModeConstants.CONVERT_SHOWDIALOG Then
                f.SetObjectSize(CInt2(MfActive.SizeX), CInt2(MfActive.SizeY))
                f.SelectParenthesis(MfActive.LoopStr)
                f.txtAngle1.Text = MfActive.LimX1Str
                f.txtVLen1.Text = MfActive.LimX2Str
                f.txtAngle2.Text = MfActive.LimY1Str
                f.txtVLen2.Text = MfActive.LimY2Str
                f.txtDepth.Text = MfActive.MaxStr
                f.txtWidth.Text = MfActive.MinStr
                ' Both `LogX` and `LogY` select option 0, `LogX` alone selects 1, and anything
                ' else selects 2. On return, option 0 sets both `LeftPar` and `RightPar`, 1 sets
                ' only left, and 2 sets only right.
                If MfActive.LogX And MfActive.LogY Then
                    f.optDir(0).Checked = True
                ElseIf MfActive.LogX Then
                    f.optDir(1).Checked = True
                Else
                    f.optDir(2).Checked = True
                End If
                f.chkRotate.Checked = MfActive.ExchangeXY
            ElseIf ConvertMode = ConvertModeConstants.CONVERT_NEW Then
                ' For example, `MoveX` = 10 and `X` = 40 give a width of 30.
                f.SetObjectSize(CInt2(Math.Abs(MoveX - X)), CInt2(Math.Abs(MoveY - Y)))
                f.SelectParenthesis("(")
                f.optDir(0).Checked = True
                f.chkRotate.CheckState = CheckState.Unchecked
                f.SetDefault()
            End If
            ' `f` and `frmParenthesis` refer to the same default form instance, so the values set
            ' through `f` are what the dialog shows.
            If frmParenthesis.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Function
            System.Windows.Forms.Application.DoEvents()
            Dim undoObj As MfMake = Nothing
            ' The undo step is recorded before `MfActive` is replaced or changed.
            SetUndo(undoObj)
            If ConvertMode = ConvertModeConstants.CONVERT_NEW Then
                ' A new `FundType` "parenthesis" group takes its style from the template, then
                ' gets a solid fill in the line colour and a 0.1 solid line. Its four corner
                ' points run (`MoveX`,`MoveY`), (`X`,`MoveY`), (`X`,`Y`), (`MoveX`,`Y`).
                MfActive = New MfMake
                With MfActive
                    .FigType = FigTypeConstants.FIG_GROUP
                    .FundType = "parenthesis"
                    CopyStyle(MfActive, MfTemplate)
                    .FillStyle = FillStyleConstants.FSSolid
                    .FillColor = .LineColor
                    .LineStyle = LineStyleConstants.Solid
                    .LineWidth = 0.1
                    .AddData(MoveX, MoveY)
                    .AddData(X, MoveY)
                    .AddData(X, Y)
                    .AddData(MoveX, Y)
                    .CalcPoints(False)
                    .Selected = True
                End With
            End If
            '
            With MfActive
                ' Dialog fields are stored on the figure as text, the same form they were loaded
                ' from.
                .LoopStr = frmParenthesis.GetType_Renamed
                .LimX1Str = frmParenthesis.txtAngle1.Text
                .LimX2Str = frmParenthesis.txtVLen1.Text
                .LimY1Str = frmParenthesis.txtAngle2.Text
                .LimY2Str = frmParenthesis.txtVLen2.Text
                .MaxStr = frmParenthesis.txtDepth.Text
                .MinStr = frmParenthesis.txtWidth.Text
                .LeftPar = frmParenthesis.optDir(0).Checked Or frmParenthesis.optDir(1).Checked
                .RightPar = frmParenthesis.optDir(0).Checked Or frmParenthesis.optDir(2).Checked
                .ExchangeXY = frmParenthesis.chkRotate.CheckState = CheckState.Checked
            End With
        End If
        ' Runs in every mode, so `CONVERT_NODIALOG` just regenerates the figure from its stored
        ' settings.
        UpdateParenthesis(MfActive, True)
        Parenthesis = True
        bEditFlag = True
    End Function

    ''' <summary>
    ''' Replaces `Dest`'s items with the string form of `Src`'s items; an empty source leaves `Dest`
    ''' empty. The selection is cleared before `Text` is copied, so the text shows even when it is
    ''' not a list entry.
    ''' </summary>
    Private Sub CopyXCombo(ByVal Dest As XCombo, ByVal Src As XCombo)
        With Dest
            .Items.Clear()
            If Src.Items.Count > 0 Then
                Dim ci As Integer
                For ci = 0 To Src.Items.Count - 1
                    .Items.Add(Src.Items(ci).ToString)
                Next
            End If
            .SelectedIndex = -1
            .Text = Src.Text
        End With
    End Sub
End Class
