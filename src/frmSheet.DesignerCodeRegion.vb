Partial Public Class frmSheet
    Inherits DialogForm

#Region " Windows Form Designer generated code "
#End Region
End Class
