''' <summary>
''' Panel with double buffering enabled at construction to reduce flicker.
''' </summary>
Public Class XPanel
    Inherits Panel

    Sub New()
        DoubleBuffered = True
    End Sub

End Class
