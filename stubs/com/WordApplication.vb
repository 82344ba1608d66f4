' Stand-in for the COM host "Word.Application" (Microsoft Word), which the spell check
' (frmMain.StartEndVertexAndPreview CreateWordObject, frmMain.SpellCheckAndCopyAppend DoSpellCheck) creates late-bound. There is no COM
' here: CreateObject finds this class by its ProgId. Only the members the program calls are
' written: Documents (Count, Add), CheckSpelling, GetSpellingSuggestions (Count, For Each,
' Name) and Quit. The spelling itself is done by the NuGet package WeCantSpell.Hunspell with
' the Hunspell dictionary en_US (Debian package hunspell-en-us, /usr/share/hunspell).
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports WeCantSpell.Hunspell

Namespace ComHosts

    <ProgId("Word.Application")>
    Public Class WordApplication

        Private ReadOnly m_Documents As New WordDocuments()

        ' The dictionary is read once per process, on the first check.
        Private Shared s_WordList As WordList
        Private Shared ReadOnly s_Lock As New Object()

        Public ReadOnly Property Documents As WordDocuments
            Get
                Return m_Documents
            End Get
        End Property

        ' True when the word is spelt right.
        Public Function CheckSpelling(ByVal Word As String) As Boolean
            If String.IsNullOrEmpty(Word) Then Return True
            Return GetWordList().Check(Word)
        End Function

        ' The suggestions for a word, best first; none for a word spelt right.
        Public Function GetSpellingSuggestions(ByVal Word As String) As WordSpellingSuggestions
            Dim result As New WordSpellingSuggestions()
            If String.IsNullOrEmpty(Word) Then Return result
            Dim wl As WordList = GetWordList()
            If wl.Check(Word) Then Return result
            For Each s As String In wl.Suggest(Word)
                result.Add(New WordSpellingSuggestion(s))
            Next
            Return result
        End Function

        Public Sub Quit()
            m_Documents.Clear()
        End Sub

        Private Shared Function GetWordList() As WordList
            SyncLock s_Lock
                If s_WordList Is Nothing Then
                    Dim dic As String = FindDictionaryFile()
                    If dic Is Nothing Then
                        Throw New FileNotFoundException("Hunspell dictionary en_US.dic not found (install hunspell-en-us)")
                    End If
                    s_WordList = WordList.CreateFromFiles(dic)
                End If
                Return s_WordList
            End SyncLock
        End Function

        ' en_US.dic beside the program first, then the system's Hunspell dictionaries.
        Private Shared Function FindDictionaryFile() As String
            Dim places As String() = {
                AppDomain.CurrentDomain.BaseDirectory,
                "/usr/share/hunspell",
                "/usr/share/myspell/dicts",
                "/usr/local/share/hunspell"}
            For Each d As String In places
                If String.IsNullOrEmpty(d) Then Continue For
                Dim f As String = Path.Combine(d, "en_US.dic")
                If File.Exists(f) AndAlso File.Exists(Path.ChangeExtension(f, ".aff")) Then Return f
            Next
            Return Nothing
        End Function

    End Class

    ' Word's Documents collection: the spell check only counts it and adds an empty document.
    Public Class WordDocuments
        Private ReadOnly m_Items As New List(Of WordDocument)()

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Public Function Add() As WordDocument
            Dim d As New WordDocument()
            m_Items.Add(d)
            Return d
        End Function

        Friend Sub Clear()
            m_Items.Clear()
        End Sub
    End Class

    Public Class WordDocument
    End Class

    ' Word's SpellingSuggestions: Count, and For Each over the suggestions.
    Public Class WordSpellingSuggestions
        Implements IEnumerable

        Private ReadOnly m_Items As New List(Of WordSpellingSuggestion)()

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Friend Sub Add(ByVal s As WordSpellingSuggestion)
            m_Items.Add(s)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    ' Word's SpellingSuggestion: the suggested word is its Name.
    Public Class WordSpellingSuggestion
        Private ReadOnly m_Name As String

        Friend Sub New(ByVal name As String)
            m_Name = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property
    End Class

End Namespace
