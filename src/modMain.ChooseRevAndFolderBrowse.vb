' Provides reverse lookups that return the zero-based position of a value among a list of
' arguments, plus a folder picker. Both lookups scan left to right and stop at the first match.
' ChooseRevUCase signals "not found" with -1, while ChooseRevSafe returns a caller-supplied
' default. BrowseForFolder wraps the standard Windows Forms folder dialog and returns the chosen
' path.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports VB = Microsoft.VisualBasic

Partial Module modMain
	
    ''' <summary>
    ''' Compares values case-insensitively by upper-casing the search value once and each candidate
    ''' as it is tested, so "abc" matches "ABC".
    ''' </summary>
    Public Function ChooseRevUCase(ByVal sFindValue As String, ByVal ParamArray pm() As Object) As Integer
        Dim index As Integer = -1
        sFindValue = UCase(sFindValue)
        ' When exactly one argument is passed, it is treated as an array and its elements are
        ' searched instead, so ChooseRevUCase("b", New String() {"a", "B"}) returns 1.
        If UBound(pm) = 0 Then
            Dim u As Integer = UBound(pm(0))
            For i As Integer = 0 To u
                ' Nothing entries are skipped rather than compared, so they can never match.
                If pm(0)(i) IsNot Nothing Then
                    If UCase(pm(0)(i)) = sFindValue Then
                        index = i
                        Exit For
                    End If
                End If
            Next i
        Else
            Dim u As Integer = UBound(pm)
            For i As Integer = 0 To u
                If pm(i) IsNot Nothing Then
                    If UCase(pm(i)) = sFindValue Then
                        index = i
                        Exit For
                    End If
                End If
            Next i
        End If
        ChooseRevUCase = index
    End Function

	'============================================================
	' Returns the item number from the value passed in
	' sort of same as VB.Choose() function, but takes different
	' data types and doesn't crash if value not found :)
	'============================================================
	Public Function ChooseRevSafe(ByVal nDefault As Integer, ByVal nFindValue As Object, ByVal ParamArray pm() As Object) As Integer
		Dim i As Integer
        ' Starts from the caller's default so that a failed search returns it unchanged.
        Dim nRet As Integer = nDefault
        ' The branch is picked by the runtime type of the search value, and each candidate is
        ' converted to that type before comparing; for example, ChooseRevSafe(-1, 3S, 1, 3, 5)
        ' converts each item with CShort and returns 1.
        If TypeOf nFindValue Is Short Then
            For i = 0 To UBound(pm)
                If CShort(pm(i)) = nFindValue Then
                    nRet = i
                    Exit For
                End If
            Next i
        ElseIf TypeOf nFindValue Is Single Then
            For i = 0 To UBound(pm)
                If CSng(pm(i)) = nFindValue Then
                    nRet = i
                    Exit For
                End If
            Next i
        ElseIf TypeOf nFindValue Is Integer Then
            For i = 0 To UBound(pm)
                If CInt2(pm(i)) = nFindValue Then
                    nRet = i
                    Exit For
                End If
            Next i
        ElseIf TypeOf nFindValue Is Double Then
            For i = 0 To UBound(pm)
                If CDbl(pm(i)) = nFindValue Then
                    nRet = i
                    Exit For
                End If
            Next i
        ElseIf TypeOf nFindValue Is Int64 Then
            For i = 0 To UBound(pm)
                If CLng(pm(i)) = nFindValue Then
                    nRet = i
                    Exit For
                End If
            Next i
        ElseIf TypeOf nFindValue Is String Then
            For i = 0 To UBound(pm)
                If CStr(pm(i)) = nFindValue Then
                    nRet = i
                    Exit For
                End If
            Next i
        Else
            ' Other types must be equal by Equals, so no conversion is done and a Nothing item is
            ' skipped.
            For i = 0 To UBound(pm)
                If pm(i) IsNot Nothing AndAlso pm(i).Equals(nFindValue) Then
                    nRet = i
                    Exit For
                End If
            Next i
        End If
        ChooseRevSafe = nRet
	End Function

    Public Function BrowseForFolder(wndOwner As Form, title As String, InitFolder As String, Optional bCanCreatePath As Boolean = False) As String
        ' The Using block disposes the dialog whether or not the user confirms.
        Using fbd As New System.Windows.Forms.FolderBrowserDialog()
            fbd.Description = title
            fbd.SelectedPath = InitFolder
            fbd.ShowNewFolderButton = bCanCreatePath

            If fbd.ShowDialog(wndOwner) = DialogResult.OK Then
                BrowseForFolder = fbd.SelectedPath
            Else
                ' Cancelling or closing the dialog yields an empty string, which callers can test
                ' for.
                BrowseForFolder = ""
            End If
        End Using
    End Function

End Module
