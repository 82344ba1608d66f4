''' <summary>
''' Bundles a Graphics surface with a current X/Y drawing position.
''' </summary>
Public Class MfCompDC
    Public CurrentX As Single
    Public CurrentY As Single
    Public g As System.Drawing.Graphics
End Class
