' Stand-in for the COM host "SAPI.SpVoice" (the Windows speech API voice), which the read-aloud
' command (modReadOut.vb) creates late-bound. There is no COM here: CreateObject finds this class
' by its ProgId. Only the members the program calls are written: GetVoices (Count, Item),
' Voice (GetDescription), Speak, Status.RunningState and Skip. It is a plain stand-in: Speak
' takes the text and keeps it (LastText); no sound is made.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Namespace ComHosts

    <ProgId("SAPI.SpVoice")>
    Public Class SpVoice

        ' SpeechRunState: 1 = done, 2 = speaking.
        Private Const SRSEDone As Integer = 1

        Private ReadOnly m_Voices As New SpObjectTokens(New SpObjectToken("Stand-in voice (no speech output)"))
        Private m_Voice As SpObjectToken
        Private ReadOnly m_Status As New SpVoiceStatus()
        Private m_LastText As String = ""

        Public Sub New()
            m_Voice = m_Voices.Item(0)
        End Sub

        Public Function GetVoices() As SpObjectTokens
            Return m_Voices
        End Function

        Public Property Voice As SpObjectToken
            Get
                Return m_Voice
            End Get
            Set(ByVal value As SpObjectToken)
                If value IsNot Nothing Then m_Voice = value
            End Set
        End Property

        Public ReadOnly Property Status As SpVoiceStatus
            Get
                Return m_Status
            End Get
        End Property

        ' The text that was given to Speak last.
        Public ReadOnly Property LastText As String
            Get
                Return m_LastText
            End Get
        End Property

        ' Takes the text; returns the stream number, as SAPI does.
        Public Function Speak(ByVal Text As String, ByVal Flags As Integer) As Integer
            m_LastText = If(Text, "")
            m_Status.SetRunningState(SRSEDone)
            Return 1
        End Function

        ' Skips items of the queued speech; nothing is queued here, so none is skipped.
        Public Function Skip(ByVal Type As String, ByVal NumItems As Integer) As Integer
            m_Status.SetRunningState(SRSEDone)
            Return 0
        End Function

    End Class

    Public Class SpVoiceStatus
        Private m_RunningState As Integer = 1

        Public ReadOnly Property RunningState As Integer
            Get
                Return m_RunningState
            End Get
        End Property

        Friend Sub SetRunningState(ByVal value As Integer)
            m_RunningState = value
        End Sub
    End Class

    ' The voices collection (ISpeechObjectTokens): Count and Item(index).
    Public Class SpObjectTokens
        Private ReadOnly m_Items As New List(Of SpObjectToken)()

        Friend Sub New(ByVal ParamArray tokens As SpObjectToken())
            m_Items.AddRange(tokens)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As SpObjectToken
            Return m_Items(Index)
        End Function
    End Class

    ' A voice (ISpeechObjectToken): GetDescription gives its name.
    Public Class SpObjectToken
        Private ReadOnly m_Description As String

        Friend Sub New(ByVal description As String)
            m_Description = description
        End Sub

        Public Function GetDescription() As String
            Return m_Description
        End Function
    End Class

End Namespace
