' Declares the form's controls as WithEvents fields so their event handlers can attach, along with
' public and private fields the form uses to hold its state.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmFuncXYZ
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAmbient As XText
    Friend WithEvents TabBoundZ As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The lower and upper Z limits are each declared as a check box paired with an XText field.
    ''' </summary>
    Friend WithEvents chkLBoundZ As System.Windows.Forms.CheckBox
    Friend WithEvents txtUBoundZ As XText
    Friend WithEvents chkUBoundZ As System.Windows.Forms.CheckBox
    Friend WithEvents txtLBoundZ As XText
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuXZLine As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' One string-format combo box is declared per axis: X, Y and Z.
    ''' </summary>
    Friend WithEvents cmbStrFmtX As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStrFmtY As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStrFmtZ As System.Windows.Forms.ComboBox
    Friend WithEvents lblZoom As System.Windows.Forms.Label
    Friend WithEvents txtZoom As SpinButton
    Friend WithEvents Menu3DLinePlane As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Menu3DLineDisk As System.Windows.Forms.ToolStripMenuItem

    Public Centered As Boolean
    Public DataObj As MfMake
    Private bLoaded As Boolean
    ''' <summary>
    ''' Binds kernel32's RtlMoveMemory, which copies n bytes from the source address into the Single
    ''' passed by reference.
    ''' </summary>
    Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef Dest As Single, ByVal sorce_ptr As Long, ByVal n As Long)

End Class
