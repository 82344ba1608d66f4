''' <summary>
''' Plain holder pairing two strings, Word and Correct, with no behavior.
''' </summary>
Public Class WordCorrect
    Public Word As String
    Public Correct As String
End Class
