''' <summary>
''' Holds a single public Boolean flag, Centered, which starts as False until set.
''' </summary>
Public Class frmDXF
    Public Centered As Boolean

End Class
