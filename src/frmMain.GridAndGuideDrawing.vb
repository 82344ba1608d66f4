' Draws table-cell highlights, guide lines and a dotted grid on the drawing canvas, and also
' resets the cursor when Shift is released and disposes the form. CellSelect turns table row and
' column indices into canvas positions using the figure's "|"-separated size strings, then
' outlines the cell range in red on the screen after a refresh. DrawGuidelines and DrawGrids both
' write into the canvas bitmap instead: the first draws dotted guide lines with GDI+, and the
' second writes grid dots straight into the pixel memory of a 32-bit DIB section. DrawGrids takes
' its color from GridColorRGB, which depends on nGridColor, nGridShow and zoom. Positions are kept
' unzoomed and multiplied by ZoomCanvas at draw time.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	'----------------------------------------------------------------
    '-----------------------------------------------------------------
    Private components As System.ComponentModel.IContainer

    '--------------------------------------------------------------
    Private Sub CellSelect(ByVal m As MfMake, ByVal nIndexC1 As Integer, ByVal nIndexR1 As Integer, _
                           ByVal nIndexC2 As Integer, ByVal nIndexR2 As Integer)

        ' Turns a rectangular range of table cells into canvas coordinates and outlines it. Only
        ' tables of fundamental figures are handled; other figures are ignored. The indices are
        ' swapped when needed, so the range works whichever corner came first. Row 0 and column 0
        ' are the caption bar, which may have its own height and width.
        Dim XFuncTbl() As String, YFuncTbl() As String
        Dim pX() As Single, c As Integer
        Dim dStepColW As Single, dStepColW2 As Single
        Dim dStepRowH As Single, dStepRowH2 As Single
        Dim nI As Integer
        Dim g As Graphics

        If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            If m.FundType = "table" Then
                If nIndexR1 > nIndexR2 Then LSwap(nIndexR1, nIndexR2)
                If nIndexC1 > nIndexC2 Then LSwap(nIndexC1, nIndexC2)
                ' XFuncStr fields hold the column width (0) and the row height (1). With at least
                ' 43 fields, a nonzero field 39 or 41 switches on a separate caption row height
                ' (field 40) or caption column width (field 42). Fewer than two fields leaves
                ' nothing to draw.
                XFuncTbl = Split(m.XFuncStr, "|")
                c = UBound(XFuncTbl)
                If c < 1 Then Exit Sub
                dStepColW = Eval(XFuncTbl(0)).Real
                dStepRowH = Eval(XFuncTbl(1)).Real
                dStepRowH2 = dStepRowH : dStepColW2 = dStepColW
                'If Captions bar Height  & Width are different
                If UBound(XFuncTbl) >= 42 Then
                    If Val(XFuncTbl(39)) Then
                        dStepRowH2 = Eval(XFuncTbl(40)).Real
                    End If
                    If Val(XFuncTbl(41)) Then
                        dStepColW2 = Eval(XFuncTbl(42)).Real
                    End If
                End If

                ' pX holds X1, Y1, X2, Y2. Y1 is the top of row R1 and Y2 is the bottom of row R2.
                ' With caption height 20, row height 10 and R1=R2=3, Y1 = MinY+20+10*2 = MinY+40
                ' and Y2 = MinY+20+10*3 = MinY+50.
                ReDim pX(3)
                pX(0) = m.MinX() : pX(2) = pX(0) 'X1 & X2
                pX(1) = m.MinY()   'Y1
                If nIndexR1 > 0 Then pX(1) += dStepRowH2 'adjst row captions
                If nIndexR1 > 1 Then pX(1) += dStepRowH * (nIndexR1 - 1) 'adjst rows
                pX(3) = m.MinY() + dStepRowH2  'Y2 'adjst row captions
                If nIndexR2 > 0 Then pX(3) += dStepRowH * nIndexR2 'adjst rows
                If Not String.IsNullOrEmpty(m.YFuncStr) Then
                    ' When YFuncStr is set, each column's width comes from its own field, starting
                    ' at index 2 for the caption column. X1 adds the widths of the columns before
                    ' C1, and X2 adds the widths through C2.
                    YFuncTbl = Split(m.YFuncStr, "|")
                    'adjst cols
                    If nIndexC1 > 0 Then
                        For nI = 0 To nIndexC1 - 1
                            pX(0) += CSng(YFuncTbl(2 + nI))  'X1
                        Next
                    End If
                    For nI = 0 To nIndexC2
                        pX(2) += CSng(YFuncTbl(2 + nI))  'X2
                    Next
                Else  'fixed col width
                    ' Fixed widths follow the same caption-plus-steps pattern as the rows.
                    If nIndexC1 > 0 Then pX(0) += dStepColW2 'adjust cols captions
                    If nIndexC1 > 1 Then pX(0) += dStepColW * (nIndexC1 - 1)  'adjst cols
                    pX(2) += dStepColW2 'adjust cols captions
                    If nIndexC2 > 0 Then pX(2) += dStepColW * nIndexC2  'adjst cols
                End If

                ' Refresh repaints at once and erases any earlier outline. The rectangle is drawn
                ' on the screen only, not into the image, so the next repaint removes it.
                picCanvas.Refresh()
                '------
                g = picCanvas.CreateGraphics()
                Using g
                    g.DrawRectangle(Pens.Red, New System.Drawing.Rectangle(CInt2(ZoomCanvas * pX(0)), CInt2(ZoomCanvas * pX(1)), _
                                                           CInt2(ZoomCanvas * (pX(2) - pX(0))), CInt2(ZoomCanvas * (pX(3) - pX(1)))))
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' Releasing Shift drops the table-copy cursor and clears the help text, unless a cell copy is
    ''' in progress. The cursor is reset only when it is the copy cursor for the current cursor
    ''' mode, so other modes' cursors are left alone.
    ''' </summary>
    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ShiftKey And bCellCopy = False Then
            If picCanvas.Cursor Is curPointTblCopy(nCursorMode) Then
                StatusBarHelp("")
                picCanvas.Cursor = Cursors.Default
            End If
        End If
    End Sub
    '-----------------
    Private Sub DrawGuidelines()
        ' Guides are drawn into the canvas image itself with a 2-on/2-off dash and span the whole
        ' zoomed canvas. A flag of 0 turns on the vertical guide or the horizontal guide.
        Using g As Graphics = Graphics.FromImage(picCanvas.Image)
            Using myPen As New Pen(ColorFromRGB(pubGuideColor)) With {.DashPattern = New Single() {2, 2}}   'Dot
                If GuideXFlag = 0 Then
                    g.DrawLine(myPen, ZoomCanvas * pubGuideX, 0, ZoomCanvas * pubGuideX, ZoomCanvas * CanvasHeight)
                End If
                If GuideYFlag = 0 Then
                    g.DrawLine(myPen, 0, ZoomCanvas * pubGuideY, ZoomCanvas * CanvasWidth, ZoomCanvas * pubGuideY)
                End If
            End Using
        End Using
    End Sub
    'draw grid
    Private Function DrawGrids(ByVal hBitmap As IntPtr) As Boolean
        ' Writes grid dots straight into the pixel memory of a DIB section. Returns True when it
        ' can't draw (GetObjectW fails or the bitmap isn't 32 bits per pixel) and False once the
        ' grid is drawn.
        Dim ds As tagDIBSECTION
        Dim nBytes As Integer, Color32 As Integer, nBits As Short
        Dim tx As Integer, ty As Integer, px As Integer, py As Integer
        Dim bBot2Top As Boolean, cx As Integer, cy As Integer, nGridStep As Integer
        Dim p As IntPtr

        ' dsBitfields is sized to three masks before measuring, so Marshal.SizeOf covers the full
        ' DIBSECTION that GetObjectW fills.
        ReDim ds.dsBitfields(2)
        nBytes = Marshal.SizeOf(ds)
        If GetObjectW(hBitmap, nBytes, ds) = 0 Then
            DrawGrids = True : Exit Function
        Else
            ' bmWidthBytes is the row stride in bytes and is used for row offsets. biHeight may be
            ' negative, so its absolute value gives the row count.
            cx = ds.dsBm.bmWidth
            cy = Math.Abs(ds.dsBmih.biHeight)
            nBytes = ds.dsBm.bmWidthBytes
            nBits = ds.dsBm.bmBitsPixel
            ' A negative biHeight means rows are stored top first, so row py is addressed
            ' directly. Otherwise the rows are stored bottom-up and the other branch addresses row
            ' ty - py. Either way the grid starts at the visual top left.
            bBot2Top = ds.dsBmih.biHeight < 0
            If nBits <> 32 Then DrawGrids = True : Exit Function
            ' GridColorRGB has red in the low byte. These three steps swap red and blue to match
            ' the blue-green-red byte order of 32-bit pixels; for example &H0000FF (red) becomes
            ' &HFF0000.
            Color32 = (GridColorRGB And &HFF) << 16
            Color32 = Color32 Or (GridColorRGB And &HFF00)
            Color32 = Color32 Or (GridColorRGB And &HFF0000) >> 16

            ' Dots go every nGridStep pixels from 0 to the last pixel. The step is the grid size
            ' scaled by zoom and rounded, so size 5 at zoom 2 gives 10.
            tx = cx - 1 : ty = cy - 1 : nGridStep = CInt2(nGridSize * ZoomCanvas)
            If bBot2Top Then
                For py = 0 To ty Step nGridStep
                    For px = 0 To tx Step nGridStep
                        p = IntPtr.Add(ds.dsBm.bmBits, py * nBytes + 4 * px)
                        ' The existing pixel's top (alpha) byte is kept, and only its color bytes
                        ' are replaced.
                        Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                        Marshal.WriteInt32(p, c Or Color32)
                    Next
                Next
                ' At zoom 2 or more, each dot gets one pixel on each side in x and y, making a
                ' small cross; with nGridStep 10, dots at 0, 10 and 20 gain pixels at 1, 11, 21
                ' and 9, 19, 29.
                If ZoomCanvas >= 2.0 And bZoomGrid Then
                    For py = 0 To ty Step nGridStep
                        For px = 1 To tx Step nGridStep
                            p = IntPtr.Add(ds.dsBm.bmBits, py * nBytes + 4 * px)
                            Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                            Marshal.WriteInt32(p, c Or Color32)
                        Next
                        For px = nGridStep - 1 To tx Step nGridStep
                            p = IntPtr.Add(ds.dsBm.bmBits, py * nBytes + 4 * px)
                            Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                            Marshal.WriteInt32(p, c Or Color32)
                        Next
                    Next
                    For px = 0 To tx Step nGridStep
                        For py = 1 To ty Step nGridStep
                            p = IntPtr.Add(ds.dsBm.bmBits, py * nBytes + 4 * px)
                            Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                            Marshal.WriteInt32(p, c Or Color32)
                        Next
                        For py = nGridStep - 1 To ty Step nGridStep
                            p = IntPtr.Add(ds.dsBm.bmBits, py * nBytes + 4 * px)
                            Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                            Marshal.WriteInt32(p, c Or Color32)
                        Next
                    Next
                End If
            Else
                ' Same dot and cross pattern as the first branch, with rows counted from the end
                ' of the buffer.
                For py = 0 To ty Step nGridStep
                    For px = 0 To tx Step nGridStep
                        p = IntPtr.Add(ds.dsBm.bmBits, (ty - py) * nBytes + 4 * px)
                        Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                        Marshal.WriteInt32(p, c Or Color32)
                    Next
                Next
                If ZoomCanvas >= 2.0 And bZoomGrid Then
                    For py = 0 To ty Step nGridStep
                        For px = 1 To tx Step nGridStep
                            p = IntPtr.Add(ds.dsBm.bmBits, (ty - py) * nBytes + 4 * px)
                            Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                            Marshal.WriteInt32(p, c Or Color32)
                        Next
                        For px = nGridStep - 1 To tx Step nGridStep
                            p = IntPtr.Add(ds.dsBm.bmBits, (ty - py) * nBytes + 4 * px)
                            Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                            Marshal.WriteInt32(p, c Or Color32)
                        Next
                    Next
                    For px = 0 To tx Step nGridStep
                        For py = 1 To ty Step nGridStep
                            p = IntPtr.Add(ds.dsBm.bmBits, (ty - py) * nBytes + 4 * px)
                            Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                            Marshal.WriteInt32(p, c Or Color32)
                        Next
                        For py = nGridStep - 1 To ty Step nGridStep
                            p = IntPtr.Add(ds.dsBm.bmBits, (ty - py) * nBytes + 4 * px)
                            Dim c As Integer = Marshal.ReadInt32(p) And &HFF000000
                            Marshal.WriteInt32(p, c Or Color32)
                        Next
                    Next
                End If
            End If
            ' False tells the caller the grid was drawn.
            DrawGrids = False
        End If
    End Function
    ''' <summary>
    ''' A negative nGridColor gives the gray level -nGridColor directly. Otherwise the gray is 168 +
    ''' 32 per step, so 1 gives 200. With nGridShow 2 it darkens by 16 per zoom unit, so 200 at zoom
    ''' 2 becomes 168, and it never goes below 0.
    ''' </summary>
    Private Function GridColorRGB() As Integer
        Dim cc As Integer
        If nGridColor < 0 Then
            GridColorRGB = RGB(-nGridColor, -nGridColor, -nGridColor)
        Else
            cc = 168 + 32 * nGridColor
            If nGridShow = 2 Then
                cc -= CInt2(16.0F * ZoomCanvas) : If cc < 0 Then cc = 0
            End If
            GridColorRGB = RGB(cc, cc, cc)
        End If
    End Function
    ''' <summary>
    ''' The components container is released only on an explicit dispose. The Finally block disposes
    ''' the base form even if releasing the components throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
