' Defines a drawable figure object and its shared state. Each object sits in a doubly linked chain
' (MfPrev/MfNext) and can also sit in a parent/child tree through MfParent and the Children
' collection. It holds drawing attributes, vertex buffers with their counts and extents, and a set
' of GDI/kernel32 declarations used to draw, clip and copy point data. The two clip wrappers
' normalise GDI's return value when drawing into a metafile DC. The child-management methods keep
' MfParent and Children consistent and pass removed objects to RemoveMfItem. ClearData empties the
' vertex buffers by releasing the arrays and zeroing their counts.
Option Strict Off
Option Explicit On
Imports Microsoft
Imports MetafileComposer.modMain

Partial Friend Class MfMake

#Region "Win32 constant (for region managiment)"
    ''' <summary>
    ''' Same values as the Win32 region-complexity results (ERROR, NULLREGION, SIMPLEREGION,
    ''' COMPLEXREGION) returned by clip and region calls such as SelectClipRgn, ExtSelectClipRgn,
    ''' CombineRgn and GetRgnBox. The wrappers below return SIMPLEREGION for metafile DCs.
    ''' </summary>
    Private Const ERRORAPI As Short = 0
    Private Const NULLREGION As Short = 1
    Private Const SIMPLEREGION As Short = 2
    Private Const COMPLEXREGION As Short = 3

    ''' <summary>
    ''' Same values as the Win32 combine modes passed to CombineRgn and as nClipMode to
    ''' ExtSelectClipRgn. RGN_COPY takes the first region only, and RGN_DIFF keeps the parts of the
    ''' first region that are not in the second.
    ''' </summary>
    Private Const RGN_AND As Short = 1
    Private Const RGN_OR As Short = 2
    Private Const RGN_XOR As Short = 3
    Private Const RGN_DIFF As Short = 4
    Private Const RGN_COPY As Short = 5
#End Region

    ''' <summary>
    ''' Neighbours in the object chain. Nothing is returned at either end.
    ''' </summary>
    Public MfPrev As MfMake
    Public MfNext As MfMake
    ''' <summary>
    ''' Parent in the child tree. DeleteChild, DeleteChild1 and DetachParent set it to Nothing
    ''' whenever they remove this object from a parent's Children, so the link and the collection
    ''' agree.
    ''' </summary>
    Public MfParent As MfMake
    Public MfOldParent As MfMake
    Public MfCopySource As MfMake
    Public KeepLimit As Integer
    Public PointMode As InterpolateConstants
    Public m_LineColor As Integer
    Public m_LineStyle As Integer
    Public m_FillColor As Integer
    Public m_FillStyle As Integer
    Public m_PolyFillMode As Integer
    Public m_BkColor As Integer
    Public m_BkMode As Integer
    Public m_LineWidth As Single
    Public m_LinePitch As Single
    Public m_PitchMode As Integer
    Public m_FillPitch As Single
    Public m_FillWidth As Single
    Public m_FillAlpha As Integer
    Public m_LineAlphaInverse As Integer
    Public Closed As Boolean
    Public AutoRange As Boolean
    Public NoPeriodic As Boolean
    Public FontEscapement As Single
    Public m_Font As System.Drawing.Font
    Public m_TextColor As Integer
    Public m_TextCharacterExtra As Integer
    Public m_TextAlign As TextAlignConstants
    Public LogX As Boolean
    Public LogY As Boolean
    Public LogZ As Boolean
    Public GVAlign As Integer
    Public Invisible As Boolean
    Public Isotropic As Boolean
    Public WrapMode As WrapModeConstants
    Public WrapOption As Integer
    Public BreakHeight As Single
    Public IsLineMarker As Boolean
    Public EchoNumEchos As Integer
    Public EchoY As Single
    Public EchoX As Single
    Public EchoSize As Single
    Public EchoSizeMode As Integer
    Public EchoGreen As Single
    Public EchoRed As Single
    Public EchoBlue As Single
    Public EchoLineMode As Integer
    Public EchoBackword As Boolean
    Public IsLooped As Boolean
    Public Backmost As Boolean
    Public PreserveDef As Boolean
    Public ClickCount As Integer
    Public ClickTiming As Integer
    Public ClickAnimation As Integer
    Public ClickAnimationTime As Integer
    Public HideCount As Integer
    Public HideAnimation As Integer
    Public HideAnimationTime As Integer
    Public HideTiming As Integer
    Public HideAnimationPix As Integer
    Public m_Locked As Boolean
    Public m_PosLocked As Boolean
    Private m_PageObject As MfPageObj
    Private m_Area As Single
    Public ID As Integer
    Public FigType As FigTypeConstants
    Public Selected As Boolean
    Public SelectedHeadOrTail As Boolean
    Public Activate As Boolean
    Public PosX1 As Single
    Public PosY1 As Single
    Public PosX2 As Single
    Public PosY2 As Single
    Public RenderOffsetY As Single
    Public m_ArrowLength As Single
    Public m_ArrowAngle As Single
    Public m_ArrowLineWidth As Single
    Public m_ArrowRotation As Single
    Public m_ArrowStyle As Integer
    Public GeometricPen As GeometricPenConstants
    Public PicSizeMode As Integer
    Public PicSizePercent As Single
    Public PicSizeClip As Integer
    Public UseTrpColor As Boolean
    Public TrpColor As Integer
    Public AlphaInverse As Integer
    Public UseVector As VectorStyleConstants
    Public StartVector As Single
    Public EndVector As Single
    Public StartVecLength As Single
    Public EndVecLength As Single
    Public AllowSWBorder As Boolean
    Public ObjectVersion As Single
    Public ThreeDDistance As Single
    Public FillColor2 As Integer
    Public PicDirection As Integer
    Public LastTabWidth As Single
    Public LastBreakHeight As Single
    Public LastFontFactor As Single
    Public GradationMode As Integer
    Public hBitmap As Integer
    Public DropShadowMode As Integer
    Public m_DropShadowWidth As Integer
    Public m_DropShadowColor As Integer
    Public DropShadowDistance As Integer
    Public DropShadowAngle As Integer
    Public DropShadowFrame As Integer
    Public Operated As Boolean
    Public IsBroken As Boolean
    Private LineWise As Boolean
    Private m_Selected As Boolean
    Private bWasZero As Boolean
    Private CaptionWidth As Single
    Private CaptionHeight As Single
    Private Const BIN100 As Integer = 100 'バッファの増分 (データは100単位で拡張される)
    ''' <summary>
    ''' BIN100 - 1. As a VB upper bound, an array dimensioned with it holds exactly BIN100 elements,
    ''' indices 0 to 99.
    ''' </summary>
    Private Const BIN99 As Integer = 99
    Public tLastBold As Boolean
    Public tLastCharSet As Integer
    Public tLastColor As Integer
    Public tLastBkColor As Integer
    Public tLastFactor As Single
    Public tLastFontName As String
    Public tLastItalic As Boolean
    Public tLastUnder As Boolean
    Public tLastStrike As Boolean
    Public tLastWidth As Single
    Public tLastOffsetX As Single
    Public tLastOffsetY As Single
    ''' <summary>
    ''' User-facing message text saying no more vertices can be deleted.
    ''' </summary>
    Private Const CANNOT_DELETE_MORE As String = "これ以上は頂点を削除できません。"
    ''' <summary>
    ''' dy and dn together with dx form the main vertex buffer and its used-element count. ClearData
    ''' erases dx and dy and sets dn to 0, so code that trusts dn reads the buffer as empty.
    ''' </summary>
    Private dy() As Single
    Private dn As Integer
    Private dnn As Integer
    Private nsplit As Integer
    Private dsplit() As Integer
    ''' <summary>
    ''' A second point buffer with its own count zn. zpp keeps one byte per point. ClearData resets
    ''' all three arrays together with zn.
    ''' </summary>
    Private zpx() As Single
    Private zpy() As Single
    Private zpp() As Byte
    Private zn As Integer
    ''' <summary>
    ''' Saved copies of the vertex buffers and their extents. ClearData does not touch them, so a
    ''' clear leaves any saved copy in place.
    ''' </summary>
    Private dxSave() As Single
    Private dySave() As Single
    Private zpxSave() As Single
    Private zpySave() As Single
    Private dxmax As Single
    Private dxmin As Single
    Private dymax As Single
    Private dymin As Single
    Private dxMaxSave As Single
    Private dxMinSave As Single
    Private dyMaxSave As Single
    Private dyMinSave As Single
    Private fxMax As Single
    Private fyMax As Single
    Private fyMin As Single
    Private fzMax As Single
    Private fzMin As Single
    Private fxStart As Single
    Private fxTerm As Single
    Private fyStart As Single
    Private fyTerm As Single
    Private FromCalcPoint As Boolean
    Private tempv1 As Single
    Private tempv2 As Single
    Private Convert2Line As Boolean
    Private sctl As MfStr
    ''' <summary>
    ''' Double-precision point arrays with count vtn. They are kept separate from the Single dx/dy
    ''' buffers and are not reset by ClearData.
    ''' </summary>
    Private vtx() As Double
    Private vty() As Double
    Private vtz() As Double
    Private vtn As Integer
    Private pRenderOffsetX As Single
    Private pRenderOffsetY As Single
    Private bDrawRect As Boolean
    Private bFontRotated As Boolean
    Private TextOutColor As Integer
    Private dn_max As Integer

#Region "Win32 Function"
    ''' <summary>
    ''' Handles and coordinates are 32-bit Integers. Point-list parameters are declared ByRef As
    ''' Integer so a caller passes the first element of an Integer array. GDI then reads the
    ''' following memory as consecutive X,Y pairs, so an array for n points needs 2*n elements.
    ''' </summary>
    Private Declare Function Polyline Lib "gdi32" (hdc As Integer, ByRef lpp As Integer, np As Integer) As Integer

    Private Declare Function PolylineTo Lib "gdi32" (hdc As Integer, ByRef lpp As Integer, np As Integer) As Integer

    Private Declare Function MoveToEx Lib "gdi32" (hdc As Integer, X As Integer, Y As Integer, lp As Integer) As Integer

    Private Declare Function LineTo Lib "gdi32" (hdc As Integer, X As Integer, Y As Integer) As Integer

    Private Declare Function Polygon Lib "gdi32" (hdc As Integer, ByRef lpp As Integer, np As Integer) As Integer

    ''' <summary>
    ''' npt receives the first element of an Integer array of per-polygon point counts. npoly is the
    ''' length of that counts array, not the total number of points.
    ''' </summary>
    Private Declare Function PolyPolygon Lib "gdi32" (hdc As Integer, ByRef lpts As Integer, ByRef npt As Integer, npoly As Integer) As Integer

    Private Declare Function SetPolyFillMode Lib "gdi32" (hdc As Integer, nPolyFillMode As Integer) As Integer

    Private Declare Function Rectangle Lib "gdi32" (hdc As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer) As Integer

    Private Declare Function Ellipse Lib "gdi32" (hdc As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer) As Integer

    Private Declare Function RoundRect Lib "gdi32" (hdc As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer, x3 As Integer, y3 As Integer) As Integer

    Private Declare Function Pie Lib "gdi32" (hdc As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer, x3 As Integer, y3 As Integer, X4 As Integer, Y4 As Integer) As Integer

    Private Declare Function [Arc] Lib "gdi32" (hdc As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer, x3 As Integer, y3 As Integer, X4 As Integer, Y4 As Integer) As Integer

    Private Declare Function SetBkColor Lib "gdi32" (hdc As Integer, crColor As Integer) As Integer

    Private Declare Function SetBkMode Lib "gdi32" (hdc As Integer, nBkMode As Integer) As Integer

    ''' <summary>
    ''' The ANSI entry point is used. cbString counts bytes of the converted string, and lpSize
    ''' receives cx then cy in two consecutive Integers.
    ''' </summary>
    Private Declare Function GetTextExtentPoint32 Lib "gdi32" Alias "GetTextExtentPoint32A" (hdc As Integer, lpsz As String, cbString As Integer, ByRef lpSize As Integer) As Integer

    Private Declare Function SetTextColor Lib "gdi32" (hdc As Integer, crColor As Integer) As Integer

    Private Declare Function GetTextColor Lib "gdi32" (hdc As Integer) As Integer

    Private Declare Function SetTextAlign Lib "gdi32" (hdc As Integer, wFlags As Integer) As Integer

    Private Declare Function SetTextCharacterExtra Lib "gdi32" (hdc As Integer, nUnits As Integer) As Integer
    Private Declare Function GetTextCharacterExtra Lib "gdi32" (hdc As Integer) As Integer

    Private Declare Function SelectObject Lib "gdi32" (hdc As Integer, hObject As Integer) As Integer

    Private Declare Function DeleteObject Lib "gdi32" (hObject As Integer) As Integer

    ''' <summary>
    ''' RtlMoveMemory declared with different ByRef element types so typed arrays can be
    ''' block-copied without conversion. The bytes argument is a byte count: copying n Singles or
    ''' Integers needs 4*n.
    ''' </summary>
    Private Declare Sub RtlMoveMemoryII Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As Integer, ByRef lpSrc As Integer, bytes As Integer)
    Private Declare Sub RtlMoveMemorySS Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As Single, ByRef lpSrc As Single, bytes As Integer)
    Private Declare Sub RtlMoveMemoryBS Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As Byte, ByRef lpSrc As Single, bytes As Integer)
    Private Declare Sub RtlMoveMemoryBB Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As Byte, ByRef lpSrc As Byte, bytes As Integer)
    Private Declare Sub RtlMoveMemoryBI Lib "kernel32" Alias "RtlMoveMemory" (ByRef lpDest As Byte, ByRef lpSrc As Integer, bytes As Integer)

    Private Declare Sub GetCurrentPositionEx Lib "gdi32" (hdc As Integer, ByRef pt As Integer)

    Private Declare Function PolyPolyline Lib "gdi32" (hdc As Integer, ByRef lppt As Integer, ByRef lpdwPolyPoints As Integer, ccount As Integer) As Integer

    Private Declare Function GetDeviceCaps Lib "gdi32" (hdc As Integer, nIndex As Integer) As Integer

    Private Declare Function GetRgnBox Lib "gdi32" (hrgn As Integer, ByRef lpRect As Integer) As Integer

    Private Declare Function CreateRectRgn Lib "gdi32" (X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer) As Integer

    Private Declare Function SetRectRgn Lib "gdi32" (hRgn As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer) As Integer

    Private Declare Function CreateRoundRectRgn Lib "gdi32" (X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer, x3 As Integer, y3 As Integer) As Integer

    Private Declare Function CreateEllipticRgn Lib "gdi32" (X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer) As Integer

    Private Declare Function SelectClipRgnAPI Lib "gdi32" Alias "SelectClipRgn" (hdc As Integer, hrgn As Integer) As Integer

    Private Declare Function GetClipRgn Lib "gdi32" (hdc As Integer, hrgn As Integer) As Integer

    Private Declare Function ExtSelectClipRgnAPI Lib "gdi32" Alias "ExtSelectClipRgn" (hdc As Integer, hrgn As Integer, nClipMode As Integer) As Integer

    Private Declare Function IntersectClipRect Lib "gdi32" (hdc As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer) As Integer

    Private Declare Function PaintRgn Lib "gdi32" (hdc As Integer, hrgn As Integer) As Integer

    Private Declare Function FillRgn Lib "gdi32" (hdc As Integer, hrgn As Integer, hBrush As Integer) As Integer

    Private Declare Function CreatePolygonRgn Lib "gdi32" (ByRef lppt As Integer, npt As Integer, pfm As Integer) As Integer

    Private Declare Function CreatePolyPolygonRgn Lib "gdi32" (ByRef lppts As Integer, ByRef lpnpt As Integer, npoly As Integer, pfm As Integer) As Integer

    Private Declare Function CreateSolidBrush Lib "gdi32" (vColor As Integer) As Integer

    Private Declare Sub SetRect Lib "user32" (ByRef lpRect As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer)

    Private Declare Function LPtoDP Lib "gdi32" (hdc As Integer, ByRef lpPoints As Integer, nCount As Integer) As Integer

    Private Declare Function PtInRegion Lib "gdi32" (hrgn As Integer, X As Integer, Y As Integer) As Integer

    Private Declare Function OffsetRgn Lib "gdi32" (hrgn As Integer, X As Integer, Y As Integer) As Integer

    Private Declare Function FrameRgn Lib "gdi32" (hdc As Integer, hrgn As Integer, hBrush As Integer, nWidth As Integer, nHeight As Integer) As Integer

    Private Declare Function CombineRgn Lib "gdi32" (hrgn As Integer, hRgn1 As Integer, hRgn2 As Integer, nMode As Integer) As Integer

    Private Declare Function GetPixel Lib "gdi32" (hdc As Integer, X As Integer, Y As Integer) As Integer

    Private Declare Function EqualRgn Lib "gdi32" (hRgn1 As Integer, hRgn2 As Integer) As Integer

    Private Declare Function GetStockObject Lib "gdi32" (nIndex As Integer) As Integer

    Private Declare Function GetObjectType Lib "gdi32" (hObj As Integer) As Integer

    Private Declare Function CreatePatternBrush Lib "gdi32" (hBmp As Integer) As Integer

    Private Declare Function DrawFocusRect Lib "user32" (hdc As Integer, ByRef rc As Integer) As Integer

    Private Declare Function GetTickCount Lib "kernel32" () As Integer

    Private Declare Function BeginPath Lib "gdi32" (hdc As Integer) As Integer
    Private Declare Function WidenPath Lib "gdi32" (hdc As Integer) As Integer
    Private Declare Function EndPath Lib "gdi32" (hdc As Integer) As Integer
    Private Declare Function AbortPath Lib "gdi32" (hdc As Integer) As Integer
    Private Declare Function FlattenPath Lib "gdi32" (hdc As Integer) As Integer
    Private Declare Function PtInPath Lib "gdi32" (hdc As Integer, X As Integer, Y As Integer) As Integer
    ''' <summary>
    ''' Two declarations of GetPath. The ByRef form fills caller arrays of points and type bytes.
    ''' GetPathN takes its pointers by value, so passing 0 with nSize 0 makes GDI return only the
    ''' number of points in the current path.
    ''' </summary>
    Private Declare Function GetPath Lib "gdi32" (hdc As Integer, ByRef lpPoints As Integer, ByRef lpTypes As Byte, nSize As Integer) As Integer
    Private Declare Function GetPathN Lib "gdi32" Alias "GetPath" (hdc As Integer, lpPoints As Integer, lpTypes As Integer, nSize As Integer) As Integer
    Private Declare Function StrokeAndFillPath Lib "gdi32" (hdc As Integer) As Integer
    Private Declare Function PathToRegion Lib "gdi32" (hdc As Integer) As Integer
    Private Declare Function CloseFigure Lib "gdi32" (hdc As Integer) As Integer
    ''' <summary>
    ''' lpBrush receives the first Integer of a LOGBRUSH laid out as style, color and hatch. lpStyle
    ''' is passed by value, so a custom dash array cannot be supplied through this declaration.
    ''' </summary>
    Private Declare Function ExtCreatePen Lib "gdi32" (ps As Integer, lw As Integer, ByRef lpBrush As Integer, nstyle As Integer, lpStyle As Integer) As Integer
    Private Declare Function CreatePen Lib "gdi32" (nPenStyle As Integer, nWidth As Integer, crColor As Integer) As Integer
    Private Declare Function CreateBrushIndirect Lib "gdi32" (ByRef lpLogBrush As Integer) As Integer
    Private Declare Function GetTextExtentExPointA Lib "gdi32" (hdc As Integer, lpszStr As String, cbytes As Integer, nMaxExtent As Integer, lpFit As Integer, ByRef alpDx As Integer, ByRef lpSize As Integer) As Integer

    Private Declare Function GetSysColor Lib "user32" (nIndex As Integer) As Integer

#End Region

    ''' <summary>
    ''' Wraps ExtSelectClipRgn. GetObjectType returning 4 (OBJ_METADC in Win32) means the DC records
    ''' into a metafile. In that case the API's result is discarded and SIMPLEREGION is reported, so
    ''' callers that treat ERRORAPI or NULLREGION as "nothing to draw" still emit their drawing. For
    ''' any other DC the API result passes through unchanged.
    ''' </summary>
    Private Function ExtSelectClipRgn(hdc As Integer, hrgn As Integer, nClipMode As Integer) As Integer

        If GetObjectType(hdc) = 4 Then
            ExtSelectClipRgnAPI(hdc, hrgn, nClipMode)
            ExtSelectClipRgn = SIMPLEREGION
        Else
            ExtSelectClipRgn = ExtSelectClipRgnAPI(hdc, hrgn, nClipMode)
        End If
    End Function

    ''' <summary>
    ''' Same metafile-DC handling as ExtSelectClipRgn above, applied to plain SelectClipRgn.
    ''' </summary>
    Private Function SelectClipRgn(hDC As Integer, hRgn As Integer) As Integer

        If GetObjectType(hDC) = 4 Then
            SelectClipRgnAPI(hDC, hRgn)
            SelectClipRgn = SIMPLEREGION
        Else
            SelectClipRgn = SelectClipRgnAPI(hDC, hRgn)
        End If
    End Function

    ''' <summary>
    ''' Removes the whole subtree below this object, depth first. Each child first clears its own
    ''' children, then is handed to RemoveMfItem with False. When bKeepParent is True, every
    ''' MfParent link and every Children collection is left as it was, so the tree shape survives
    ''' while the items are removed through RemoveMfItem. When it is False, the links are cut and
    ''' this object's Children is emptied only after the loop, so the collection is never changed
    ''' while For Each walks it.
    ''' </summary>
    Public Sub DeleteChildren(Optional ByVal bKeepParent As Boolean = False)

        Dim m As MfMake

        For Each m In Children
            m.DeleteChildren(bKeepParent)
            If Not bKeepParent Then m.MfParent = Nothing
            RemoveMfItem(m, False)
        Next
        If Not bKeepParent Then Children.Clear()

    End Sub
    ''' <summary>
    ''' Unlinks one child in both directions. Unlike DeleteChildren, it does not recurse into the
    ''' child's own children and does not call RemoveMfItem.
    ''' </summary>
    Public Sub DeleteChild(ByRef m As MfMake)
        m.MfParent = Nothing
        Children.Remove(m)
    End Sub
    ''' <summary>
    ''' The same unlinking done from the child's side. If there is no parent it does nothing, so
    ''' repeated calls are harmless.
    ''' </summary>
    Public Sub DetachParent()
        If Not MfParent Is Nothing Then
            MfParent.Children.Remove(Me)
            MfParent = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Detaches and returns the child at index 1 of Children. The parent link is cleared before
    ''' removal, so the returned object is free of this parent. Children must hold an element at
    ''' that index, because no check is made for an empty collection.
    ''' </summary>
    Public Function DeleteChild1() As MfMake
        Dim m As MfMake
        m = Children.Item(1)
        m.MfParent = Nothing
        Children.Remove(1)
        DeleteChild1 = m
    End Function
    ''' <summary>
    ''' Erase releases the arrays rather than zeroing their elements, so code that refills them must
    ''' dimension them again before writing. The counts are reset together with the arrays so they
    ''' never claim elements that no longer exist. Extents and saved copies are left unchanged.
    ''' </summary>
    Public Sub ClearData()
        Erase dx
        Erase dy
        dn = 0
        Erase zpx
        Erase zpy
        Erase zpp
        zn = 0
    End Sub

End Class
