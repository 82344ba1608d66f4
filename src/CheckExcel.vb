' Decides whether the window that owns the clipboard belongs to Excel. IsClipboardOwnerExcel gets
' the owner window and climbs to its root window, then gets that window's process id. It looks up
' the process's executable path, first through the managed Process API and then, only if that
' gives nothing, through OpenProcess, EnumProcessModulesEx and GetModuleFileNameExA. A matching
' path decides the result; otherwise the root window's class name is checked. The PSAPI helper
' opens its own process handle on each call and always closes it before returning.
Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' クリップボードの所有者がMicrosoft Excel (EXCEL.EXE) かどうかを判定するクラス。
''' </summary>
Module CheckExcel

    ' 定数宣言
    Private Const GA_ROOT As UInteger = 2
    ''' <summary>
    ''' The query-information plus VM-read pair is tried first, and limited query information is
    ''' only the fallback in TryGetProcessImagePathByPid_PSAPI.
    ''' </summary>
    Private Const PROCESS_QUERY_INFORMATION As UInteger = &H400        ' VistaNT以降
    Private Const PROCESS_VM_READ As UInteger = &H10                   ' PSAPI.dllを使用する場合必要
    Private Const PROCESS_QUERY_LIMITED_INFORMATION As UInteger = &H1000    ' VIstaから
    ''' <summary>
    ''' Value 3 asks EnumProcessModulesEx for both 32-bit and 64-bit modules, so the list is not
    ''' filtered by the target's bitness.
    ''' </summary>
    Private Const LIST_MODULES_ALL As UInteger = &H3               ' VistaNT以降

    '-----------------------------------------------------------------------------
    ' オリジナルは、【クラス名」をLIST_MODULES_DEFAULTにした場合に最初の
    ' モジュールがexeにならない場合がある（LIST_MODULES_ALLなら正常に取得）。
    ' また、実行中モジュールの数は増えない？みたいなので、ExceL.exeのパスを取得
    ' できない場合がある。
    '-----------------------------------------------------------------------------

    <DllImport("user32.dll", EntryPoint:="GetClipboardOwner")>
    Private Function GetClipboardOwner() As IntPtr      ' 非Ansi
    End Function

    ''' <summary>
    ''' The ANSI entry point is used; its result is compared only after upper-casing, so case in the
    ''' class name does not matter.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetClassNameA", CharSet:=CharSet.Ansi)>
    Private Function GetClassNameA(ByVal hWnd As IntPtr,
                                   ByVal lpClassName As System.Text.StringBuilder,
                                   ByVal nMaxCount As Integer) As Integer
    End Function

    ''' <summary>
    ''' Only the process id out parameter is used; the returned thread id is discarded.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId")>
    Private Function GetWindowThreadProcessId(ByVal hWnd As IntPtr,
                                              ByRef lpdwProcessId As UInteger) As UInteger
    End Function

    ''' <summary>
    ''' With GA_ROOT (2), the root window is reached by walking the parent chain from the given
    ''' window.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetAncestor")>
    Private Function GetAncestor(ByVal hWnd As IntPtr,
                                 ByVal gaFlags As UInteger) As IntPtr    ' Win2000以降
    End Function

    '-----------------------------------------------------------------------------
    ' kernel32
    '-----------------------------------------------------------------------------
    <DllImport("kernel32.dll", EntryPoint:="OpenProcess", SetLastError:=True)>
    Private Function OpenProcess(ByVal dwDesiredAccess As UInteger,
                                 ByVal bInheritHandle As Boolean,
                                 ByVal dwProcessId As UInteger) As IntPtr
    End Function

    ''' <summary>
    ''' Called from the Finally block so every opened process handle is released, including on early
    ''' returns.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="CloseHandle", SetLastError:=True)>
    Private Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function

    '-----------------------------------------------------------------------------
    ' psapi.dll
    '-----------------------------------------------------------------------------
    <DllImport("psapi.dll", EntryPoint:="EnumProcessModulesEx", SetLastError:=True)>
    Private Function EnumProcessModulesEx(ByVal hProcess As IntPtr,
                                          <Out()> ByVal lphModule() As IntPtr,
                                          ByVal cb As Integer,
                                          ByRef lpcbNeeded As Integer,
                                          ByVal dwFilterFlag As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' The return value is the number of characters copied and 0 on failure; it becomes the length
    ''' passed to StringBuilder.ToString.
    ''' </summary>
    <DllImport("psapi.dll", EntryPoint:="GetModuleFileNameExA", CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Function GetModuleFileNameExA(ByVal hProcess As IntPtr,
                                          ByVal hModule As IntPtr,
                                          ByVal lpFilename As StringBuilder,
                                          ByVal nSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' クリップボードの所有者がMicrosoft Excel (EXCEL.EXE) かを返します。
    ''' Optional引数にフルパスまたはウィンドウハンドルを取得します。
    ''' </summary>
    ''' <param name="ownerHwnd">所有者がExcelの場合のExcelウィンドウハンドル</param>
    ''' <param name="exePath">所有者のフルパス。取得できない場合は空文字。</param>
    ''' <returns>所有者がExcelの場合、True</returns>
    Public Function IsClipboardOwnerExcel(
                    Optional ByRef ownerHwnd As IntPtr = Nothing,
                    Optional ByRef exePath As String = "") As Boolean

        ' 所有者取得
        Dim hwndTemp As IntPtr
        ' Zero means the clipboard currently has no owner window.
        hwndTemp = GetClipboardOwner()
        ' Set before any check so the caller gets the raw owner even on the early False return;
        ' exePath is then left as passed in.
        ownerHwnd = hwndTemp ' まずは一旦セットしておく。
        If hwndTemp = IntPtr.Zero Then
            Return False
        End If

        ' 所有者がダイアログとかだと、本来のモジュール名を取得するために、親ウィンドウを辿る
        Dim hwndRoot As IntPtr
        ' When a child window or dialog owns the clipboard, its root window leads to the real
        ' application; if GetAncestor returns zero, the original owner is kept.
        hwndRoot = GetAncestor(hwndTemp, GA_ROOT)
        If hwndRoot <> IntPtr.Zero Then
            hwndTemp = hwndRoot
            ownerHwnd = hwndTemp
        End If

        ' プロセスID取得
        Dim processid As UInteger = 0
        GetWindowThreadProcessId(hwndTemp, processid)

        ' モジュールパス取得（Process.Modulesを試み、ダメなら古いAPIを使用）
        Dim Path As String
        ' The PSAPI route runs only when the managed lookup yields Nothing or an empty string.
        Path = TryGetProcessImagePathByPid_Managed(processid)
        If String.IsNullOrEmpty(Path) Then
            Path = TryGetProcessImagePathByPid_PSAPI(processid)
        End If
        ' Assigned before deciding, so the caller receives the path (or empty) even when the
        ' result is False.
        exePath = Path

        ' パス取得に成功した場合、それで判定
        If (String.IsNullOrEmpty(Path) = False) Then
            ' Upper-casing makes "c:\apps\excel.exe" match; "D:\x\MYEXCEL.EXE" does not, because a
            ' backslash must precede EXCEL.EXE.
            Dim ups = Path.ToUpperInvariant()
            If ups.EndsWith("\EXCEL.EXE") OrElse ups.Contains("\EXCEL.EXE") Then
                Return True
            End If
        End If

        ' パスで判定できなければクラス名を調べる
        Dim sb As New StringBuilder(256)
        ' The buffer holds 256 characters and 255 is passed as the maximum; rc is the count of
        ' characters copied, 0 on failure.
        Dim rc = GetClassNameA(hwndTemp, sb, sb.Capacity - 1)
        If rc > 0 Then
            ' Compares the root window class against the two names accepted as Excel windows.
            Select Case sb.ToString(0, rc).ToUpperInvariant()
                Case "XLMAIN", "EXCEL7"
                    Return True
            End Select
        End If

        ' Reached when neither the executable path nor the class name matched.
        Return False
    End Function

    ''' <summary>
    ''' PIDから実行ファイルのフルパスを取得（Vista+ / .NET）。
    ''' 実行中モジュールの数は増えない？みたいなので、取得できない場合がある。
    ''' ランダムに取得できる場合もある。
    ''' </summary>
    ''' <param name="pid"></param>
    ''' <returns></returns>
    Private Function TryGetProcessImagePathByPid_Managed(pid As UInteger) As String
        Try
            ' Any exception is caught and turned into an empty string. For example, GetProcessById
            ' throws when no such process exists, and MainModule throws when access is denied or
            ' the process bitness differs.
            Return System.Diagnostics.Process.GetProcessById(CInt2(pid)).MainModule.FileName
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' PIDから実行ファイルのフルパスを取得（PSAPI + Vista+ GetModuleFileNameEx）。
    ''' TryGetProcessImagePathByPid_Managedで取得できなかった場合のみ、GetModuleFileNameEx を使用
    ''' </summary>
    ''' <param name="pid"></param>
    ''' <returns></returns>
    Private Function TryGetProcessImagePathByPid_PSAPI(pid As UInteger) As String
        ' Starts at zero so the Finally block closes only a handle that was actually opened.
        Dim hProc As IntPtr = IntPtr.Zero
        Try
            ' VistaTとXP両対応でPROCESS_QUERY_INFORMATIONを最初に試し、
            ' ダメならPROCESS_QUERY_LIMITED_INFORMATIONに切り替えると良い
            hProc = OpenProcess(PROCESS_QUERY_INFORMATION Or PROCESS_VM_READ, False, pid)
            ' The full-rights open failed, so limited query rights are tried instead; if both
            ' fail, no path is returned.
            If hProc = IntPtr.Zero Then
                hProc = OpenProcess(PROCESS_QUERY_LIMITED_INFORMATION, False, pid)
                If hProc = IntPtr.Zero Then
                    Return String.Empty
                End If
            End If

            ' モジュール一覧を取得
            Dim needed As Integer = 0
            ' A first call with no buffer and size 0 serves only to learn the required byte count
            ' in needed; its return value is ignored.
            EnumProcessModulesEx(hProc, Nothing, 0, needed, LIST_MODULES_ALL)
            If needed <= 0 Then Return String.Empty

            ' The required byte count becomes array slots: on 64-bit, needed = 80 gives 80 \ 8 - 1
            ' = 9, so indexes 0 to 9 make 10 handles.
            Dim hMods(needed \ IntPtr.Size - 1) As IntPtr
            ' If modules were added between the two calls, only those that fit are written, which
            ' is enough because only the first handle is read.
            If Not EnumProcessModulesEx(hProc, hMods, hMods.Length * IntPtr.Size, needed, LIST_MODULES_ALL) Then
                Return String.Empty
            End If

            ' 先頭モジュールがexe本体になることが多い（ただし例外あり）
            If hMods.Length = 0 OrElse hMods(0) = IntPtr.Zero Then Return String.Empty

            ' フルパス取得
            Dim sb As New System.Text.StringBuilder(1024)
            ' The whole 1024-character capacity is passed as nSize.
            Dim len As Integer = GetModuleFileNameExA(hProc, hMods(0), sb, sb.Capacity)
            If len > 0 Then
                Return sb.ToString(0, len)
            Else
                Return String.Empty
            End If

        Finally
            ' Runs on every exit path of the Try block, including each early Return.
            If hProc <> IntPtr.Zero Then
                CloseHandle(hProc)
            End If
        End Try
    End Function

End Module
