''' <summary>
''' Finds radio buttons in two group boxes by index, looking each up by a name made of a prefix plus
''' the index.
''' </summary>
Public Class frmTimeKeeper
	Public Centered As Boolean

	Default Public ReadOnly Property optPos(ByVal Index As Integer) As RadioButton
		Get
			' An index with no matching control yields Nothing.
			Return DirectCast(Me.GroupBox1.Controls("optPos_" & Index), RadioButton)
		End Get
	End Property

	Public ReadOnly Property optStr(ByVal Index As Integer) As RadioButton
		Get
			Return DirectCast(Me.GroupBox2.Controls("optStr_" & Index), RadioButton)
		End Get
	End Property
End Class
