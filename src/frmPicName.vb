''' <summary>
''' Lets the user edit an image file name while five radio buttons, one per format, keep its
''' extension in step. Init reads the typed extension, checks the matching button and shows that
''' button's Tag in lblInfo. While it does, bInternal stays True, so the CheckedChanged handlers
''' leave the name alone. After Init, checking a button swaps a recognized extension for that
''' button's Text. GetName trims the name, appends the checked button's Text when no recognized
''' extension is present, writes the result back and returns it.
''' </summary>
Public Class frmPicName
    Public Centered As Boolean

    ''' <summary>
    ''' Indexes 1 to 4 map to their buttons; any other index, negative or above 4 included, returns
    ''' optType_0.
    ''' </summary>
    Default Public ReadOnly Property optType(ByVal Index As Integer) As RadioButton
        Get
            Select Case Index
                Case 1
                    Return optType_1
                Case 2
                    Return optType_2
                Case 3
                    Return optType_3
                Case 4
                    Return optType_4
                Case Else
                    Return optType_0
            End Select
        End Get
    End Property

    Public Sub Init()
        Dim h As Integer
        Dim s As String

        'txtName の文字から拡張子を得る
        txtName.Text = Trim$(txtName.Text)
        s = UCase$(txtName.Text)
        ' Checking optType(h) below raises CheckedChanged, and this flag keeps that handler from
        ' rewriting txtName.
        bInternal = True
        ' Example: "photo.jpeg" becomes "PHOTO.JPEG" and matches "*.JPEG", so h = 2. BMP and WMF
        ' have no branch and fall to h = 0 with unrecognized names.
        If s Like "*.PNG" Or s Like "*.EMF" Then
            h = 1
        ElseIf s Like "*.JPG" Or s Like "*.JPEG" Then
            h = 2
        ElseIf s Like "*.GIF" Then
            h = 3
        ElseIf s Like "*.TIF" Or s Like "*.TIFF" Then
            h = 4
        Else
            h = 0
        End If
        optType(h).Checked = True
        lblInfo.Text = CStr(optType(h).Tag)
        bInternal = False
    End Sub

    Private bInternal As Boolean

    Private Sub optTypeChecked(ByVal Index As Integer)
        If Not bInternal Then
            '切り替え可能ならば、拡張子だけ切り替える
            Dim u As String
            Dim s As String
            s = Trim$(txtName.Text)
            u = UCase$(s)
            ' The uppercase copy u is tested but s is cut, so the typed case is kept: "Pic.jpeg"
            ' has length 8, minus 4 leaves "Pic.", and "Pic.png" minus 3 also leaves "Pic.".
            Select Case Strings.Right(u, 4)
                Case ".BMP", ".PNG", ".JPG", ".GIF", ".WMF", ".EMF", ".TIF"
                    s = Strings.Left(s, Len(s) - 3)
            End Select
            Select Case Strings.Right(u, 5)
                Case ".JPEG", ".TIFF"
                    s = Strings.Left(s, Len(s) - 4)
            End Select
            ' A name with no recognized extension keeps its text: "Pic" gets a dot, giving "Pic."
            ' before the Text is added.
            If Strings.Right(s, 1) <> "." Then s = s & "."
            txtName.Text = s & optType(Index).Text
            lblInfo.Text = CStr(optType(Index).Tag)
        End If
    End Sub

    Private Sub optType_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optType_0.CheckedChanged
        optTypeChecked(0)
    End Sub

    Private Sub optType_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optType_1.CheckedChanged
        optTypeChecked(1)
    End Sub

    Private Sub optType_2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optType_2.CheckedChanged
        optTypeChecked(2)
    End Sub

    Private Sub optType_3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optType_3.CheckedChanged
        optTypeChecked(3)
    End Sub

    Private Sub optType_4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optType_4.CheckedChanged
        optTypeChecked(4)
    End Sub

    Public Function GetName() As String
        Dim Buffer As String
        Dim S As String
        Dim Ext As Boolean
        Dim i As Integer

        '今入力されている名前から
        S = Trim$(txtName.Text)
        'まず拡張子をチェック
        Buffer = UCase$(S)
        Select Case Strings.Right(Buffer, 4)
            Case ".BMP", ".PNG", ".JPG", ".GIF", ".WMF", ".EMF", ".TIF"
                Ext = True
        End Select
        Select Case Strings.Right(Buffer, 5)
            Case ".JPEG", ".TIFF"
                Ext = True
        End Select
        ' A recognized extension is kept even when it disagrees with the checked button. If no
        ' button is checked, the name only gains a trailing dot.
        If Not Ext Then
            If Strings.Right(S, 1) <> "." Then S = S & "."
            For i = 0 To 4
                If optType(i).Checked Then
                    S = S & optType(i).Text
                    Exit For
                End If
            Next i
        End If
        txtName.Text = S
        'Result
        GetName = S
    End Function
End Class
