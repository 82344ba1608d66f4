Option Strict Off
Option Explicit On

''' <summary>
''' An entry of a ComboBox or ListBox that shows its text and carries a number (ItemData), for
''' lists whose stored values are not their positions.
''' </summary>
Friend Class ListItem
    Public ReadOnly Text As String
    Public ReadOnly ItemData As Integer

    Public Sub New(ByVal text As String, ByVal itemData As Integer)
        Me.Text = text
        Me.ItemData = itemData
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class
