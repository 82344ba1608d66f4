' Declares part of a Windows Forms dialog class: the controls it receives events from (text and
' combo inputs, copy and paste buttons, context-menu items) and the state fields it keeps. Option
' Strict Off permits late binding and implicit narrowing conversions anywhere in this class. The
' DesignerGenerated attribute marks the class as managed by the Windows Forms designer.
Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmFunc2
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in this class attach to these menu items' events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents MenuCommentPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCommentDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCommentSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCommentCopyCrLf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCommentCopyTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCommentCopyReplace As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These inputs are declared WithEvents, so their events can be handled in this class like
    ''' those of standard controls.
    ''' </summary>
    Friend WithEvents txtMin As XText
    Friend WithEvents txtMax As XText
    Friend WithEvents txtPoints As XText
    Friend WithEvents txtXFunc As XText
    Friend WithEvents txtYFunc As XText
    Friend WithEvents txtLoop As XText
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MenuCommentClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdPaste As System.Windows.Forms.Button
    Friend WithEvents PopupMenuSinc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuNormPDF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuSinTaylor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The six transfer items are separate fields rather than an array, so each one must be named
    ''' individually in Handles clauses.
    ''' </summary>
    Friend WithEvents PopupMenuTransfer_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTransfer_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTransfer_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTransfer_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTransfer_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuTransfer_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuCosTaylor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtLimX2 As XCombo
    Friend WithEvents txtLimX1 As XCombo
    Friend WithEvents txtLimY2 As XCombo
    Friend WithEvents txtLimY1 As XCombo
    ''' <summary>
    ''' These short type names compile only because System.Windows.Forms is imported for the
    ''' project.
    ''' </summary>
    Friend WithEvents PopupMenuCopy As ContextMenuStrip
    Friend WithEvents MenuCopyFunc As ToolStripMenuItem
    Friend WithEvents MenuCopyParam As ToolStripMenuItem
    Friend WithEvents MenuCopyComment As ToolStripMenuItem
    Friend WithEvents MenuCopyValues As ToolStripMenuItem

    ''' <summary>
    ''' Public fields can be read and written by any code holding the form instance.
    ''' </summary>
    Public ExtraSpacing As Integer
    Public AxisCopied As Boolean
    Public Centered As Boolean
    Public uxmin As Single
    Public uxmax As Single
    Public uymin As Single
    Public uymax As Single
    ''' <summary>
    ''' In VB.NET, a single As clause applies to every name in the list, so RangeX1 and RangeX2 are
    ''' both Single.
    ''' </summary>
    Private RangeX1, RangeX2 As Single
    Private RangeY1, RangeY2 As Single
    ''' <summary>
    ''' Arrays declared without bounds are Nothing until allocated, so indexing them before then
    ''' throws.
    ''' </summary>
    Private c_DataX() As Double
    Private c_DataY() As Double
    Private c_MinX As Double
    Private c_MaxX As Double
    Private c_DataCount As Integer
    ''' <summary>
    ''' Class-level Dim is Private, and these Boolean fields start as False.
    ''' </summary>
    Dim bAlreadyShown As Boolean
    Dim bAxisExist As Boolean
    Dim vAxisLimX1 As Single
    Dim vAxisLimX2 As Single
    Dim vAxisLimY1 As Single
    Dim vAxisLimY2 As Single
    Dim bAxisLogX As Boolean
    Dim bAxisLogY As Boolean
    Dim axmin As Single
    Dim axmax As Single
    Dim aymin As Single
    Dim aymax As Single
    Dim bSinTaylor As Boolean
    Dim bCosTaylor As Boolean
    Dim bTransferFunction As Boolean
End Class
