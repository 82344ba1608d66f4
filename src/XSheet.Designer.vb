<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class XSheet
    Inherits System.Windows.Forms.UserControl

    Private Const TIME_ONESHOT As Integer = 0
    Private Const EDIT_WIDTH As Short = 1000
    Private Const DT_TOP As Integer = 0
    Private Const DT_LEFT As Integer = 0
    Private Const DT_CENTER As Integer = 1
    Private Const DT_RIGHT As Integer = 2
    Private Const DT_VCENTER As Integer = 4
    Private Const DT_BOTTOM As Integer = 8
    Private Const DT_WORDBREAK As Integer = 16
    Private Const DT_SINGLELINE As Integer = 32
    Private Const DT_EXPANDTABS As Integer = 64
    Private Const DT_NOCLIP As Integer = 256
    Private Const DT_EXTERNALLEADING As Integer = 512
    Private Const DT_CALCRECT As Integer = 1024
    Private Const DT_NOPREFIX As Integer = 2048
    Private Const DT_INTERNAL As Integer = 4096
    Private Const WM_HSCROLL As Integer = 276
    Private Const WM_VSCROLL As Integer = 277
    Private Const WM_MOUSEWHEEL As Integer = 522
    Private Const WM_NCMOUSEMOVE As Integer = 160
    Private Const PARAM_LACK As String = "*引数不足*"
    Private Const PARAM_TOOMANY As String = "*引数過多*"
    Private Const PARAM_INVALID As String = "*引数不正*"
    Private Const PARAM_SELFREF As String = "*自己参照*"
    Private Const PARAM_CANNOTREF As String = "*参照不能*"
    Private Const DIV_BYZERO As String = "*0除算*"
    Private Const CALC_ERROR As String = "*計算不能*"
    Private Const DATA_LACK As String = "*データ欠損*"
    Private Const NO_CONVERGE As String = "*収束しません*"
    Private Const CHAR_TERM As String = "[ (*+,-/<=>^]"
    Private Const ERR_PASTE As String = "貼り付けに失敗しました。<BR>貼り付け元のセルの数などを確認してください。"
    Private Const ASK_EXPAND As String = "クリップボードのデータがテーブルのサイズを越えています。<BR>テーブルのサイズを拡大しますか。"

    Private nRowTop As Integer
    Private nColLeft As Integer
    Private nRowCount As Integer
    Private nColCount As Integer
    Private nCellHeight As Integer
    Private nCellWidth As Integer
    Private nIndexWidth As Integer
    Private nInputHeight As Integer
    Private dv(,) As Single
    Private de(,) As Short
    Private dt(,) As String
    Private ce(,) As String
    Private dAlign(,) As Short
    Private dInfo(,) As String
    Private dBold(,) As Boolean
    Private dItalic(,) As Boolean
    Private dColor(,) As String
    Private dFormat(,) As String
    Private cStrs() As String
    Private nSelX As Integer
    Private nSelY As Integer
    Private cColColor() As Integer
    Private bmpSheet As System.Drawing.Bitmap
    Private graSheet As System.Drawing.Graphics
    Private vbCustom As System.Windows.Forms.Cursor
    Private bKeepTextFocus As Boolean
    Private bPreventMove As Boolean
    Private bSkipResize As Boolean
    Private bSortInv As Boolean
    Public bPreventEdit As Boolean
    Public ConvertFrom As String
    Public ConvertTo As String
    Public MfSource As MfMake
    Private bInitialized As Boolean
    Private bFocus As Boolean
    Private bMouseDown As Boolean
    Private nSelStartX As Integer
    Private nSelStartY As Integer
    Private nSelEndX As Integer
    Private nSelEndY As Integer
    Private bSingleCell As Boolean
    Private nSelCopyX As Integer
    Private nSelCopyY As Integer
    Private sCellFormat As String
    Private bAutoExpand As Boolean
    Private bFocusByMouse As Boolean
    Private bTextMode As Boolean
    Private bTableMode As Boolean
    Private bEnterEqu As Boolean
    Private sEnterEqu As String
    Private iEnterEqu As Integer
    Private nEnterX As Integer
    Private nEnterY As Integer
    Private UserWidth As Integer
    Private UserHeight As Integer
    Private bCopyingCell As Boolean
    Private MouseDragX As Single
    Private MouseDragY As Single
    Private bDragging As Boolean
    Private bUseColColor As Boolean
    Private sCondStyle As String
    Public StatNum As Integer
    Public StatMax As Double
    Public StatMin As Double
    Public StatSum As Double
    Public StatMean As Double
    Public StatStdP As Double
    Public StatStd As Double
    Public StatVarP As Double
    Public StatVar As Double
    Public ColStr As String
    Public RowStr As String
    Public InfoString As Boolean
    Public SelDifferent As Boolean
    Public Shrinkable As Boolean
    Public ShrinkableRow As Boolean
    Public ShrinkableColumn As Boolean
    Public PadWithZero As Boolean
    Public ChangedRowIndex As Integer
    Public ChangedColIndex As Integer
    Public PreventColStrChanges As Boolean
    Public cStyle(100) As ConditionalStyle
    Public nStyle As Integer
    Public cBkStyle(100) As BackStyle
    Public nBkStyle As Integer
    Public Working As Boolean
    Private bBeginEdit As Boolean
    Private nAbsoluteRef As Integer
    Private bF2Editing As Boolean
    Private bTextKeyDown As Boolean
    Private nDeleteMode As Integer
    Private Shape1 As Shape

    Public Event RowColCountChange As RowColCountChangeEventHandler
    Public Event SelChange As SelChangeEventHandler
    Public Event MouseClient As MouseClientEventHandler
    Public Event CellChanged As CellChangedEventHandler

    Private Declare Function TukeyClassicPValuesMatrix Lib "statextn.dll" (ByRef means As Double, ByRef ns As Integer, ByVal nGroups As Integer, ByVal mse As Double, ByVal dfError As Double, ByRef pOut As Double, ByRef qOut As Double) As Integer
    Private Declare Function TukeyKramerPValuesMatrix Lib "statextn.dll" (ByRef means As Double, ByRef ns As Integer, ByVal nGroups As Integer, ByVal mse As Double, ByVal dfError As Double, ByRef pOut As Double, ByRef qOut As Double) As Integer
    Private Declare Function TukeyClassicPValueFromQ Lib "statextn.dll" (ByVal q As Double, ByVal nMeans As Integer, ByVal dfError As Double) As Double
    Private Declare Function TukeyPValuesMatrix Lib "statextn.dll" (ByRef means As Double, ByRef ns As Integer, ByVal nGroups As Integer, ByVal mse As Double, ByVal dfError As Double, ByVal nSim As Integer, ByVal seed As UInteger, ByRef pOut As Double) As Integer
    Private Declare Function PairedTukeyLikePValuesMatrix Lib "statextn.dll" (ByRef y As Double, ByVal nSubj As Integer, ByVal nGroups As Integer, ByVal nSim As Integer, ByVal seed As UInteger, ByRef pOut As Double, ByRef tOut As Double) As Integer
    Private Declare Function RMTukeyLikePValuesMatrix Lib "statextn.dll" (ByRef means As Double, ByVal nGroups As Integer, ByVal mse As Double, ByVal dfError As Double, ByVal nPerGrp As Integer, ByVal nSim As Integer, ByVal seed As UInteger, ByRef pOut As Double, ByRef tOut As Double) As Integer
    Private Declare Function DunnettPValuesMatrix Lib "statextn.dll" (ByRef means As Double, ByRef ns As Integer, ByVal nGroups As Integer, ByVal mse As Double, ByVal dfError As Double, ByVal iControl As Integer, ByVal nSim As Integer, ByVal seed As UInteger, ByRef pOut As Double) As Integer
    Private Declare Function PairedDunnettPValuesMatrix Lib "statextn.dll" (ByRef data As Double, ByVal nSubjects As Integer, ByVal nGroups As Integer, ByVal iControl As Integer, ByVal nSim As Integer, ByVal seed As UInteger, ByRef pOut As Double) As Integer
    Private Declare Function RMDunnettLikePValuesMatrix Lib "statextn.dll" (ByRef means As Double, ByVal nGroups As Integer, ByVal mse As Double, ByVal dfError As Double, ByVal nPerGrp As Integer, ByVal iControl As Integer, ByVal nSim As Integer, ByVal seed As UInteger, ByRef pOut As Double) As Integer
    Private Declare Function timeSetEvent Lib "winmm" (ByVal uDelay As Integer, ByVal uResolution As Integer, ByVal lpCallBack As TimeProc, ByVal dwUser As Integer, ByVal fuEvent As Integer) As Integer
    Private Declare Function GetWindowLongA Lib "user32" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function SetWindowLongA Lib "user32" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal nNewValue As Integer) As Integer
    Private Declare Function DrawEdge Lib "user32" (ByVal hdc As Integer, ByRef qrc As Integer, ByVal edge As Integer, ByVal grfFlags As Integer) As Integer
    Private Declare Function FillRect Lib "user32" (ByVal hdc As Integer, ByRef lpRect As Integer, ByVal hBrush As Integer) As Integer
    Private Declare Function CreateSolidBrush Lib "gdi32" (ByVal crColor As Integer) As Integer
    Private Declare Function GetSysColor Lib "user32" (ByVal nIndex As Integer) As Integer
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
    Private Declare Function GdiRectangle Lib "gdi32" Alias "Rectangle" (ByVal hdc As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer) As Integer
    Private Declare Function InvertRect Lib "user32" (ByVal hdc As Integer, ByRef lpRect As Integer) As Integer
    Private Declare Function PtInRect Lib "user32" (ByRef lpRect As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
    Private Declare Function IsRectEmpty Lib "user32" (ByRef lpRect As Integer) As Integer
    Private Declare Function SetTextColor Lib "gdi32" (ByVal hdc As Integer, ByVal cCol As Integer) As Integer
    Private Declare Function CreateCaret Lib "user32" (ByVal hWnd As Integer, ByVal hBmp As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    Private Declare Function DestroyCaret Lib "user32" () As Integer
    Private Declare Function SetCaretPos Lib "user32" (ByVal X As Integer, ByVal Y As Integer) As Integer
    Private Declare Function ShowCaret Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function HideCaret Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function GetTextExtentPoint32A Lib "gdi32" (ByVal hdc As Integer, ByVal lpstr As String, ByVal nBytes As Integer, ByRef lpReturn As Integer) As Integer
    Private Declare Function lstrlenA Lib "kernel32" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpstr As String) As Integer
    Private Declare Sub RtlMoveMemorySS Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As Single, ByRef lpSrc As Single, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemoryHH Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As Short, ByRef lpSrc As Short, ByVal nBytes As Integer)
    Private Declare Sub RtlMoveMemorySSPtr Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As Single, ByVal lpSrc As Integer, ByVal nBytes As Integer)
    Private Declare Function InflateRect Lib "user32" (ByRef lpRect As Integer, ByVal dx As Integer, ByVal dy As Integer) As Integer
    Private Declare Function SendMessageA Lib "user32" (ByVal hWnd As Integer, ByVal wmsg As Integer, ByVal wparam As Integer, ByVal lparam As Integer) As Integer
    Private Declare Sub GetClientRect Lib "user32" (ByVal hWnd As Integer, ByRef rc As Integer)
    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
    Private Declare Sub lstrcpyW Lib "kernel32" (ByRef Dest As Short, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpSrc As String)
    Private Declare Function EqualRect Lib "user32" (ByRef lpRect1 As Integer, ByRef lpRect2 As Integer) As Integer
    Private Declare Function DrawTextA Lib "user32" (ByVal hdc As Integer, ByVal lpstr As String, ByVal nCount As Integer, ByRef lpRect As Integer, ByVal wFormat As Integer) As Integer

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        bInitialized = True
    End Sub

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            UserControl_Terminate()
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents MenuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteExcg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertCols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAddCols As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuInsertRows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAddRows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSeparatorInsert As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSetColWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuReverse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAxisBar As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuAxisX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAxisY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteEvery2Col As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuReverseUD As ToolStripMenuItem
    Friend WithEvents MenuReverseLR As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents MenuShiftUp As ToolStripMenuItem
    Friend WithEvents MenuShiftDown As ToolStripMenuItem
    Friend WithEvents MenuShiftLeft As ToolStripMenuItem
    Friend WithEvents MenuShiftRight As ToolStripMenuItem
    Friend WithEvents MenuSetFontSize As ToolStripMenuItem
    Friend WithEvents MenuCopyMean As ToolStripMenuItem
End Class
