' Declares the fields of a sheet dialog form that derives from DialogForm and carries the
' designer-generated attribute. It holds two user32 imports, public flags and strings that callers
' can set or read, statistics toggles, stored axis ranges for undo, and the menu and status-strip
' controls. The class is Partial, so the compiler merges every Partial declaration of frmSheet
' into one type, and each field here becomes state for that whole form.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSheet
    Inherits DialogForm

    ''' <summary>
    ''' Returns the handle of the current foreground window as an Integer, and Declare binds it to
    ''' the user32 export by name.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32" () As Integer

    ''' <summary>
    ''' Fills lpDest with the smallest rectangle that encloses both source rectangles; the
    ''' parameters are ByRef, so the result lands directly in the caller's lpDest variable.
    ''' </summary>
    Private Declare Sub UnionRect Lib "user32" (ByRef lpDest As modGdip.RECTL, ByRef lpSrc1 As modGdip.RECTL, ByRef lpSrc2 As modGdip.RECTL)

    ''' <summary>
    ''' Centered, UnloadOnClose, TableMode and Canceled start False, and the three strings start as
    ''' Nothing rather than empty, until a caller assigns them.
    ''' </summary>
    Public Centered As Boolean
    Public UnloadOnClose As Boolean
    Public ShowMessage As String
    Public XFuncStr As String
    Public YFuncStr As String
    Public TableMode As Boolean
    Public Canceled As Boolean

    ''' <summary>
    ''' Holds another instance of this same form type and is Nothing until something assigns it.
    ''' </summary>
    Public FormShouldShow As frmSheet

    'シートの統計情報
    Public bStatusSum As Boolean
    ''' <summary>
    ''' Each statistic has its own independent flag, so any mix of sum, mean, max and min can be on
    ''' at once, and all start False.
    ''' </summary>
    Public bStatusMean As Boolean
    Public bStatusMax As Boolean
    Public bStatusMin As Boolean

    'Undoのためにすべてのデータを保存
    Public pxMin, pxMax, pyMin, pyMax As Single
    Public bLogX As Boolean
    Public bLogY As Boolean
    Public vxMin, vxMax, vyMin, vyMax As Double
    Public SourceKey As String

    ''' <summary>
    ''' The counter starts at zero and the flag starts False.
    ''' </summary>
    Public NumSetUndo As Integer
    Public bSetUndo As Boolean

    ''' <summary>
    ''' Private, so only members of frmSheet can set it; like bCloseOnOK it starts False.
    ''' </summary>
    Private bSkipUpdate As Boolean

    Private bCloseOnOK As Boolean

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach through a Handles clause, and assigning a new control to one
    ''' of these fields moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents MenuColors_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuColors_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisps_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisps_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisps_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisps_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisps_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisps_Last As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCalcStat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuModes_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuModes_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuModeNW As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuModeNWs_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuModeNWs_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSetRowCols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents pnlSheetSize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlSelSize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlCellEdit As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlCellEqu As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuDisps_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisps_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDisps_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCalcRowCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCalcFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuColumnInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuHistogram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuReverse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSelectRange As ToolStripMenuItem
    Friend WithEvents xs As XSheet
    Friend WithEvents MenuCopyFromPages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyToPages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator

End Class
