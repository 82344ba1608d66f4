' A Windows Forms form declared as a partial class, listing its control fields, public fields that
' other code in the assembly reads and writes directly, private state fields and two native
' function imports; no procedures appear here, so every field keeps its default value until
' outside code assigns it.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmFund
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any handler declared with a Handles clause on these fields attach
    ''' automatically whenever the field is assigned, and detach from the previous control when it
    ''' is reassigned.
    ''' </summary>
    Friend WithEvents PopupMenuTag_Indent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbRadius As System.Windows.Forms.ComboBox
    Friend WithEvents MenuPictureFill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdUnicode As System.Windows.Forms.Button
    Friend WithEvents cmdCodeNext As System.Windows.Forms.Button
    Friend WithEvents cmdCodePrev As System.Windows.Forms.Button
    Friend WithEvents chkImmediate As System.Windows.Forms.CheckBox
    Friend WithEvents PopupMenuTag_Big As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_BigEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_Small As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_SmallEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_FSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_FSizeEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTag_PrintPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents optTHAlignLeft As System.Windows.Forms.RadioButton
    Friend WithEvents PopupMenuTag_Dot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCode_User As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Plain fields with no validation: any value written from outside is kept as given.
    ''' </summary>
    Public Centered As Boolean
    Public TextAlign As modMain.TextAlignConstants
    Public TextColor As Integer
    Public PicDirection As Integer
    Public PicSizePercent As Single
    Public PicSizeAlign As Integer
    Public PicSizeClip As Integer
    Public NewPasteName As String
    Public PageName As String
    Public MinStr As String
    Public MaxStr As String
    Public MultiSelection As Boolean
    Public TransparentColor As Integer
    Public UseTransparent As Boolean
    Public AlphaInverse As Integer
    Public HTMLStr As String
    ''' <summary>
    ''' Nothing until assigned, so readers must check before use.
    ''' </summary>
    Public FontInUse As System.Drawing.Font

    Public ToBeMinX As Single
    Public ToBeMinY As Single
    Public ToBeMaxX As Single
    Public ToBeMaxY As Single

    ''' <summary>
    ''' Strings start as Nothing, Booleans as False and numbers as 0.
    ''' </summary>
    Private m_PictureName As String
    Private KeyCancel As Boolean
    Private nBitmapType As Integer
    Private nMetafileType As Integer
    Private DragName As String
    Private hs As String
    Private bInternal As Boolean
    Private bUnicode As Boolean
    Private nUnicode As Integer
    Private nSelectionStart As Integer
    Private nSelectionLength As Integer

    ''' <summary>
    ''' SetBkMode returns the device context's previous background mode, or 0 if the call fails.
    ''' </summary>
    Private Declare Function SetBkMode Lib "gdi32" (ByVal hdc As Integer, ByVal nMode As Integer) As Integer
    ''' <summary>
    ''' The string is marshalled as ANSI, so the count is in ANSI bytes: under a double-byte code
    ''' page, two double-byte characters give 4 rather than 2.
    ''' </summary>
    Private Declare Function lstrlenA Lib "kernel32" (ByVal s As String) As Integer

End Class
