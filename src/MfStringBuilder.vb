''' <summary>
''' Growable character buffer. InitBuffer must run first to allocate cBuf and set the growth step.
''' AddString and SetString then fill the buffer, and nPointer counts the characters in use. Length,
''' Value and the Left/Right/Mid readers look only at the first nPointer characters, so
''' SetNullString and RemoveRight shorten the text without clearing or shrinking the array.
''' </summary>
Friend Class MfStringBuilder
    Private cBuf() As Char
    Private nPointer As Integer
    Private nBuffer As Integer
    Private nStep As Integer
    Public Sub InitBuffer(Optional ByVal nLen As Integer = 1024, Optional ByVal nInc As Integer = 1024)
        nBuffer = nLen
        nStep = nInc
        ReDim cBuf(nBuffer)
        nPointer = 0
    End Sub
    '
    Public ReadOnly Property Length() As Integer
        Get
            Return (nPointer)
        End Get
    End Property
    Public ReadOnly Property Value() As String
        Get
            If nPointer = 0 Then Return ("")
            Return (New String(cBuf, 0, nPointer))
        End Get
    End Property
    '
    Public Sub AddString(ByVal a As String)
        Dim k As Integer
        Dim i As Integer

        If String.IsNullOrEmpty(a) Then Exit Sub
        k = a.Length
        ' Capacity grows in whole steps. With nBuffer 1024, nPointer 1000 and k 100, one step
        ' gives 2048, and ReDim Preserve keeps the existing characters.
        Do While nPointer + k > nBuffer
            i = i + 1
            nBuffer += nStep
        Loop
        If i > 0 Then ReDim Preserve cBuf(nBuffer)
        a.CopyTo(0, cBuf, nPointer, k)
        nPointer += k

    End Sub
    Public Sub SetNullString()

        nPointer = 0

    End Sub
    '
    Public Sub SetString(ByVal a As String)
        Dim k As Integer
        ' Null or empty input returns early and leaves the previous content in place instead of
        ' clearing it.
        If String.IsNullOrEmpty(a) Then Exit Sub

        k = a.Length
        Do While k > nBuffer
            nBuffer += nStep
        Loop
        ReDim cBuf(nBuffer)
        a.CopyTo(0, cBuf, 0, k)
        nPointer = k

    End Sub
    '
    Public Function RightStr(ByVal n As Integer) As String
        If n = 0 Then Return ("")
        If n > nPointer Then n = nPointer
        Return (New String(cBuf, nPointer - n, n))
    End Function
    Public Function LeftStr(ByVal n As Integer) As String
        If n = 0 Then Return ("")
        If n > nPointer Then n = nPointer
        Return (New String(cBuf, 0, n))
    End Function
    '
    Public Sub RemoveRight(ByVal n As Integer)
        nPointer -= n
        If nPointer < 0 Then nPointer = 0
    End Sub
    '
    Public Function MidStr(ByVal nFrom As Integer, ByVal nLen As Integer) As String

        ' nFrom is 1-based like Mid, and nLen is clamped, so for "abcdef" MidStr(5, 10) returns
        ' "ef".
        If nFrom = 0 Then Stop
        If nFrom > nPointer Then Return ("")

        If nFrom + nLen - 1 > nPointer Then nLen = nPointer - nFrom + 1
        Return (New String(cBuf, nFrom - 1, nLen))

    End Function
    '
End Class
