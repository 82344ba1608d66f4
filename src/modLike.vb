' Exposes Visual Basic's Like pattern match, compared case-insensitively under Option Compare
' Text.
Option Compare Text
Option Explicit On
Option Strict On

''' <summary>
''' VBのLike演算子をC#から使用する
''' </summary>
Module modLike
	Public Function IsLike(ByVal s1 As String, ByVal s2 As String) As Boolean
		Return s1 Like s2
	End Function
End Module
