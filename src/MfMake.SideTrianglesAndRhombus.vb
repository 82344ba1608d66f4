' Builds the left- and right-pointing side triangles and the rhombus that fit the bounding values
' dxmin, dxmax, dymin and dymax. It then passes them to DrawPolygon for either a Graphics object
' or a device-context handle, or returns them as plain coordinates. When Isotropic is set, the
' shapes are made regular (equilateral triangle, square diamond) from the horizontal extent alone,
' and GVAlign picks where they sit vertically; otherwise they stretch to the full box. The Draw
' methods also store the shape's area in m_Area, while the hRgn functions build the same outlines
' grown outward by nSize and return a polygon region handle. The EPS routines write PostScript
' colour, fill, dash and stroke commands to file number fidEPS for a path already written there.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports System.Math
Imports System.Drawing.Text
Imports System.Object

Partial Friend Class MfMake

    ' RenderOffset is added to the x and y coordinates before conversion to Int32,
    ' so the in-between-cell-regions do not remain.
    '  xn = x + RenderOffsetX
    '  yn = y + RenderOffsetY

    Private Sub DrawTriangleLeft(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single)
        ' The apex sits at dxmin and the vertical side at dxmax, taken as stored without sorting.
        ' Each point has RenderOffset added and is then multiplied by sc, and the Single points go
        ' to the Graphics overload of DrawPolygon.
        Dim dym As Single
        Dim dxm As Single
        Dim ptArray(2, 1) As Single
        If Isotropic Then
            ' isotropic case:  equilateral triangle inscribed to the centre circle
            Dim dx As Single = System.Math.Abs(dxmax - dxmin)
            ' dxm is half the vertical side: an equilateral triangle of width dx has side 2*dx/√3,
            ' so half of it is dx/√3. For example, dx = 30 gives dxm ≈ 17.32 and a side of about
            ' 34.64.
            dxm = CSng(dx / 1.73205080756888)
            ' Half base times height, (2*dxm)*dx/2, which reduces to dx*dxm; for dx = 30 that is
            ' about 519.6.
            m_Area = dx * dxm
            ' 0 centres the triangle in the box, 1 puts the corner at dym - dxm on dymin, and 2
            ' puts the corner at dym + dxm on dymax. Any other value leaves dym at its default of
            ' 0.
            Select Case GVAlign
                Case 0 : dym = (dymin + dymax) / 2
                Case 1 : dym = dymin + dxm
                Case 2 : dym = dymax - dxm
            End Select
            ptArray(0, 0) = sc * (dxmin + RenderOffsetX)
            ptArray(0, 1) = sc * (dym + RenderOffsetY)
            ptArray(1, 0) = sc * (dxmax + RenderOffsetX)
            ptArray(1, 1) = sc * (dym - dxm + RenderOffsetY)
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = sc * (dym + dxm + RenderOffsetY)
        Else
            ' The apex is at the middle of the box's dxmin edge and the two corners are at the
            ' dxmax corners of the box, so the area is half the box.
            dym = (dymin + dymax) / 2
            m_Area = System.Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            ptArray(0, 0) = sc * (dxmin + RenderOffsetX)
            ptArray(0, 1) = sc * (dym + RenderOffsetY)
            ptArray(1, 0) = sc * (dxmax + RenderOffsetX)
            ptArray(1, 1) = sc * (dymin + RenderOffsetY)
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = sc * (dymax + RenderOffsetY)
        End If
        DrawPolygon(g, ptArray, 3, sc, lw)
    End Sub

    ' *******************************************************************************************
    ' Public Sub GetTriangleLeft(ax, ay, bx, by, cx, cy)
    '   Get coordinates of equilateral triangle and assoc.circle
    ' *******************************************************************************************
    Public Sub GetTriangleLeft(ByRef ax As Double, ByRef ay As Double, _
                               ByRef bx As Double, ByRef by As Double, _
                               ByRef cx As Double, ByRef cy As Double)
        ' Gives the same vertices as DrawTriangleLeft, in Double and without the sc factor but
        ' with RenderOffset included. a is the apex and b, c are the ends of the vertical side;
        ' m_Area is left unchanged.
        Dim dym As Double
        Dim dxm As Double
        If Isotropic Then
            ' isotropic case:  equilateral triangle inscribed to the centre circle
            dxm = System.Math.Abs(dxmax - dxmin) / 1.73205080756888
            Select Case GVAlign
                Case 0
                    dym = (dymin + dymax) / 2
                Case 1
                    dym = dymin + dxm
                Case 2
                    dym = dymax - dxm
            End Select
            ax = dxmin + RenderOffsetX
            ay = dym + RenderOffsetY
            bx = dxmax + RenderOffsetX
            by = dym - dxm + RenderOffsetY
            cx = bx
            cy = dym + dxm + RenderOffsetY
        Else
            dym = (dymin + dymax) / 2
            ax = dxmin + RenderOffsetX
            ay = dym + RenderOffsetY
            bx = dxmax + RenderOffsetX
            by = dymin + RenderOffsetY
            cx = bx
            cy = dymax + RenderOffsetY
        End If
    End Sub

    Private Function hRgnTriangleLeft(ByVal nSize As Int32) As Int32
        ' Create polygon region (equilateral triangle) for clipping region
        Dim hrgn As Int32
        Dim xMin As Single
        Dim xMax As Single
        Dim yMin As Single
        Dim yMax As Single
        Dim dxm As Single
        Dim dym As Single, x1 As Single, dy1 As Single
        Dim ptArray(2, 1) As Int32
        ' The bounds are sorted here so that the nSize growth below always points away from the
        ' triangle, even when dxmax < dxmin or dymax < dymin.
        If Me.dxmax > Me.dxmin Then
            xMin = Me.dxmin
            xMax = Me.dxmax
        Else
            xMin = Me.dxmax
            xMax = Me.dxmin
        End If
        If Me.dymax > Me.dymin Then
            yMin = Me.dymin
            yMax = Me.dymax
        Else
            yMin = Me.dymax
            yMax = Me.dymin
        End If
        If Isotropic Then
            ' isotropic case:  equilateral triangle inscribed to centre circle
            x1 = xMax - xMin
            dxm = CSng(x1 / 1.73205080756888)
            Select Case GVAlign
                Case 0 : dym = (yMin + yMax) / 2
                Case 1 : dym = yMin + dxm
                Case 2 : dym = yMax - dxm
            End Select
            ' Each edge is moved outward by nSize. For an equilateral triangle this moves the apex
            ' 2*nSize, the vertical side nSize, and each corner √3*nSize along y. With nSize = 2:
            ' the apex moves 4 left, the side 2 right, and the corners about 3.46 further out.
            ' CInt rounds to nearest, ties to even.
            ptArray(0, 0) = CInt(xMin + RenderOffsetX - 2 * nSize)
            ptArray(0, 1) = CInt(dym + RenderOffsetY)
            ptArray(1, 0) = CInt(xMax + RenderOffsetX + nSize)
            ptArray(1, 1) = CInt(dym - dxm + RenderOffsetY - 1.73205080756888 * nSize)
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = CInt(dym + dxm + RenderOffsetY + 1.73205080756888 * nSize)
        Else
            dym = (yMin + yMax) / 2
            x1 = xMax - xMin
            dy1 = yMax - yMin
            ' l is the half-height and c is the length of a slanted edge. Shifting the apex by
            ' c*nSize/l and the corners by (c+l)*nSize/x1 keeps each new edge parallel to the old
            ' one at distance nSize. Example: width 40, height 60 gives l = 30 and c = 50; with
            ' nSize = 2, the apex moves 3.33 left and the corners move 4 beyond yMin/yMax. A zero
            ' width or height divides by zero, and CInt then overflows.
            Dim l As Single = 0.5 * dy1
            Dim c As Single = CSng(Math.Sqrt(x1 * x1 + l * l))
            ptArray(0, 0) = CInt(xMin + RenderOffsetX - c * nSize / l)
            ptArray(0, 1) = CInt(dym + RenderOffsetY)
            ptArray(1, 0) = CInt(xMax + RenderOffsetX + nSize)
            ptArray(1, 1) = CInt(yMin + RenderOffsetY - (c + l) * nSize / x1)
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = CInt(yMax + RenderOffsetY + (c + l) * nSize / x1)
        End If
        ' Three vertices with fill mode 2, the Win32 winding mode. The (n,1) array stores each
        ' vertex's x and y side by side, so its first element begins the point list. No sc factor
        ' is applied, unlike the Draw methods.
        hrgn = CreatePolygonRgn(ptArray(0, 0), 3, 2)
        hRgnTriangleLeft = hrgn
    End Function
    ''' <summary>
    ''' Mirror of hRgnTriangleLeft. The apex is at xMax, pushed right by 2*nSize (isotropic) or
    ''' c*nSize/l, and the vertical side at xMin is pushed left by nSize; the corner shifts are the
    ''' same.
    ''' </summary>
    Private Function hRgnTriangleRight(ByVal nSize As Int32) As Int32
        ' Create polygon region (equilateral triangle) for clipping region
        Dim hrgn As Int32
        Dim xMin As Single
        Dim xMax As Single
        Dim yMin As Single
        Dim yMax As Single
        Dim dxm As Single
        Dim dym As Single, x1 As Single, dy1 As Single
        Dim ptArray(2, 1) As Int32
        If Me.dxmax > Me.dxmin Then
            xMin = Me.dxmin
            xMax = Me.dxmax
        Else
            xMin = Me.dxmax
            xMax = Me.dxmin
        End If
        If Me.dymax > Me.dymin Then
            yMin = Me.dymin
            yMax = Me.dymax
        Else
            yMin = Me.dymax
            yMax = Me.dymin
        End If
        If Isotropic Then
            ' isotropic case:  equilateral triangle inscribed to centre circle
            x1 = xMax - xMin
            dxm = CSng(x1 / 1.73205080756888)
            Select Case GVAlign
                Case 0 : dym = (yMin + yMax) / 2
                Case 1 : dym = yMin + dxm
                Case 2 : dym = yMax - dxm
            End Select
            ptArray(0, 0) = CInt(xMax + RenderOffsetX + 2 * nSize)
            ptArray(0, 1) = CInt(dym + RenderOffsetY)
            ptArray(1, 0) = CInt(xMin + RenderOffsetX - nSize)
            ptArray(1, 1) = CInt(dym - dxm + RenderOffsetY - 1.73205080756888 * nSize)
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = CInt(dym + dxm + RenderOffsetY + 1.73205080756888 * nSize)
        Else
            dym = (yMin + yMax) / 2
            x1 = xMax - xMin
            dy1 = yMax - yMin
            Dim l As Single = 0.5 * dy1
            Dim c As Single = CSng(Math.Sqrt(x1 * x1 + l * l))
            ptArray(0, 0) = CInt(xMax + RenderOffsetX + c * nSize / l)
            ptArray(0, 1) = CInt(dym + RenderOffsetY)
            ptArray(1, 0) = CInt(xMin + RenderOffsetX - nSize)
            ptArray(1, 1) = CInt(yMin + RenderOffsetY - (c + l) * nSize / x1)
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = CInt(yMax + RenderOffsetY + (c + l) * nSize / x1)
        End If
        hrgn = CreatePolygonRgn(ptArray(0, 0), 3, 2)
        hRgnTriangleRight = hrgn
    End Function

    ''' <summary>
    ''' Device-context overload: same geometry as the Graphics overload, with the apex at dxmax and
    ''' the vertical side at dxmin. Each scaled coordinate is turned into Int32 by Sng2Int before
    ''' DrawPolygon, and m_Area is set the same way.
    ''' </summary>
    Private Sub DrawTriangleRight(ByRef phdc As Int32, ByVal sc As Single, ByVal lw As Single)
        Dim dym As Single
        Dim dxm As Single
        Dim ptArray(2, 1) As Int32
        If Isotropic Then
            ' isotropic case:  equilateral triangle inscribed to the centre circle
            Dim dx As Single = System.Math.Abs(dxmax - dxmin)
            dxm = CSng(dx / 1.73205080756888)
            m_Area = dx * dxm
            Select Case GVAlign
                Case 0 : dym = (dymin + dymax) / 2
                Case 1 : dym = dymin + dxm
                Case 2 : dym = dymax - dxm
            End Select
            ptArray(0, 0) = Sng2Int(sc * (dxmax + RenderOffsetX))
            ptArray(0, 1) = Sng2Int(sc * (dym + RenderOffsetY))
            ptArray(1, 0) = Sng2Int(sc * (dxmin + RenderOffsetX))
            ptArray(1, 1) = Sng2Int(sc * (dym - dxm + RenderOffsetY))
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = Sng2Int(sc * (dym + dxm + RenderOffsetY))
        Else
            dym = (dymin + dymax) / 2
            m_Area = System.Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            ptArray(0, 0) = Sng2Int(sc * (dxmax + RenderOffsetX))
            ptArray(0, 1) = Sng2Int(sc * (dym + RenderOffsetY))
            ptArray(1, 0) = Sng2Int(sc * (dxmin + RenderOffsetX))
            ptArray(1, 1) = Sng2Int(sc * (dymin + RenderOffsetY))
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = Sng2Int(sc * (dymax + RenderOffsetY))
        End If
        DrawPolygon(phdc, ptArray, 3, sc, lw)
    End Sub

    ''' <summary>
    ''' Graphics overload: it keeps the scaled points as Single, so no rounding happens before
    ''' DrawPolygon.
    ''' </summary>
    Private Sub DrawTriangleRight(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single)
        Dim dym As Single
        Dim dxm As Single
        Dim ptArray(2, 1) As Single
        If Isotropic Then
            ' isotropic case:  equilateral triangle inscribed to the centre circle
            Dim dx As Single = System.Math.Abs(dxmax - dxmin)
            dxm = CSng(dx / 1.73205080756888)
            m_Area = dx * dxm
            Select Case GVAlign
                Case 0 : dym = (dymin + dymax) / 2
                Case 1 : dym = dymin + dxm
                Case 2 : dym = dymax - dxm
            End Select
            ptArray(0, 0) = sc * (dxmax + RenderOffsetX)
            ptArray(0, 1) = sc * (dym + RenderOffsetY)
            ptArray(1, 0) = sc * (dxmin + RenderOffsetX)
            ptArray(1, 1) = sc * (dym - dxm + RenderOffsetY)
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = sc * (dym + dxm + RenderOffsetY)
        Else
            dym = (dymin + dymax) / 2
            m_Area = System.Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            ptArray(0, 0) = sc * (dxmax + RenderOffsetX)
            ptArray(0, 1) = sc * (dym + RenderOffsetY)
            ptArray(1, 0) = sc * (dxmin + RenderOffsetX)
            ptArray(1, 1) = sc * (dymin + RenderOffsetY)
            ptArray(2, 0) = ptArray(1, 0)
            ptArray(2, 1) = sc * (dymax + RenderOffsetY)
        End If
        DrawPolygon(g, ptArray, 3, sc, lw)
    End Sub

    ' *******************************************************************************************
    ' Public Sub GetTriangleRight(ax, ay, bx, by, cx, cy)
    '   Get coordinates of equilateral triangle and assoc.circle
    ' *******************************************************************************************
    Public Sub GetTriangleRight(ByRef ax As Double, ByRef ay As Double, _
                                ByRef bx As Double, ByRef by As Double, _
                                ByRef cx As Double, ByRef cy As Double)
        ' Mirror of GetTriangleLeft: a is the apex at dxmax and b, c lie on the vertical side at
        ' dxmin, unscaled, with RenderOffset included.
        Dim dym As Double
        Dim dxm As Double
        If Isotropic Then
            ' isotropic case:  equilateral triangle inscribed to the centre circle
            dxm = System.Math.Abs(dxmax - dxmin) / 1.73205080756888
            Select Case GVAlign
                Case 0
                    dym = (dymin + dymax) / 2
                Case 1
                    dym = dymin + dxm
                Case 2
                    dym = dymax - dxm
            End Select
            ax = dxmax + RenderOffsetX
            ay = dym + RenderOffsetY
            bx = dxmin + RenderOffsetX
            by = dym - dxm + RenderOffsetY
            cx = bx
            cy = dym + dxm + RenderOffsetY
        Else
            dym = (dymin + dymax) / 2
            ax = dxmax + RenderOffsetX
            ay = dym + RenderOffsetY
            bx = dxmin + RenderOffsetX
            by = dymin + RenderOffsetY
            cx = bx
            cy = dymax + RenderOffsetY
        End If
    End Sub

    ''' <summary>
    ''' The vertices run top middle, right, bottom middle, left, from sorted bounds. When bInside is
    ''' True, m_Area is not written and keeps whatever an earlier call set.
    ''' </summary>
    Private Sub DrawRhombus(ByRef phdc As Int32, ByVal sc As Single, ByVal lw As Single, Optional ByVal bInside As Boolean = False)
        Dim dym As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single
        Dim ptArray(3, 1) As Int32
        If dxmin < dxmax Then
            x1 = dxmin
            x2 = dxmax
        Else
            x1 = dxmax
            x2 = dxmin
        End If
        If dymin < dymax Then
            y1 = dymin
            y2 = dymax
        Else
            y1 = dymax
            y2 = dymin
        End If
        Dim xm As Single = 0.5 * (x1 + x2)
        Dim dxm As Single = 0.5 * (x2 - x1)
        ' Both half-diagonals equal dxm, half the width, giving a square turned 45°. Its area is
        ' width²/2; a width of 20 gives a diamond 20 tall with area 200.
        If Isotropic Then
            ' isotropic case:  Rhombus is a square -> size = 2*R
            If Not bInside Then
                m_Area = System.Math.Abs((dxmax - dxmin) * (dxmax - dxmin)) / 2
            End If
            ' Same GVAlign rule as the triangles, with dxm as the half-height; values other than 0
            ' to 2 leave dym at 0.
            Select Case GVAlign
                Case 0 : dym = (y1 + y2) / 2
                Case 1 : dym = y1 + dxm
                Case 2 : dym = y2 - dxm
            End Select
            ptArray(0, 0) = Sng2Int(sc * (xm + RenderOffsetX))
            ptArray(0, 1) = Sng2Int(sc * (dym - dxm + RenderOffsetY))
            ptArray(1, 0) = Sng2Int(sc * (x2 + RenderOffsetX))
            ptArray(1, 1) = Sng2Int(sc * (dym + RenderOffsetY))
            ptArray(2, 0) = ptArray(0, 0)
            ptArray(2, 1) = Sng2Int(sc * (dym + dxm + RenderOffsetY))
            ptArray(3, 0) = Sng2Int(sc * (x1 + RenderOffsetX))
            ptArray(3, 1) = ptArray(1, 1)
        Else
            ' The diagonals are the box width and height, so the area is width*height/2; a 20 by
            ' 10 box gives 100.
            dym = (y1 + y2) / 2
            If Not bInside Then
                m_Area = System.Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            End If
            ptArray(0, 0) = Sng2Int(sc * (xm + RenderOffsetX))
            ptArray(0, 1) = Sng2Int(sc * (y1 + RenderOffsetY))
            ptArray(1, 0) = Sng2Int(sc * (x2 + RenderOffsetX))
            ptArray(1, 1) = Sng2Int(sc * (dym + RenderOffsetY))
            ptArray(2, 0) = ptArray(0, 0)
            ptArray(2, 1) = Sng2Int(sc * (y2 + RenderOffsetY))
            ptArray(3, 0) = Sng2Int(sc * (x1 + RenderOffsetX))
            ptArray(3, 1) = ptArray(1, 1)
        End If
        DrawPolygon(phdc, ptArray, 4, sc, lw)
    End Sub

    ''' <summary>
    ''' Graphics overload of DrawRhombus: same vertex order and area rule, with Single points passed
    ''' unrounded.
    ''' </summary>
    Private Sub DrawRhombus(ByRef g As Graphics, ByVal sc As Single, ByVal lw As Single, Optional ByVal bInside As Boolean = False)
        Dim dym As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single
        Dim ptArray(3, 1) As Single
        If dxmin < dxmax Then
            x1 = dxmin
            x2 = dxmax
        Else
            x1 = dxmax
            x2 = dxmin
        End If
        If dymin < dymax Then
            y1 = dymin
            y2 = dymax
        Else
            y1 = dymax
            y2 = dymin
        End If
        ' The midpoint and half-width are formed in Double and narrowed back to Single before they
        ' feed the vertex coordinates.
        Dim dummy As Double
        dummy = 0.5 * (x1 + x2)
        Dim xm As Single = CSng(dummy)
        dummy = 0.5 * (x2 - x1)
        Dim dxm As Single = CSng(dummy)
        If Isotropic Then
            ' isotropic case:  Rhombus is a square -> size = 2*R
            If Not bInside Then
                m_Area = System.Math.Abs((dxmax - dxmin) * (dxmax - dxmin)) / 2
            End If
            Select Case GVAlign
                Case 0 : dym = (y1 + y2) / 2
                Case 1 : dym = y1 + dxm
                Case 2 : dym = y2 - dxm
            End Select
            ptArray(0, 0) = sc * (xm + RenderOffsetX)
            ptArray(0, 1) = sc * (dym - dxm + RenderOffsetY)
            ptArray(1, 0) = sc * (x2 + RenderOffsetX)
            ptArray(1, 1) = sc * (dym + RenderOffsetY)
            ptArray(2, 0) = ptArray(0, 0)
            ptArray(2, 1) = sc * (dym + dxm + RenderOffsetY)
            ptArray(3, 0) = sc * (x1 + RenderOffsetX)
            ptArray(3, 1) = ptArray(1, 1)
        Else
            dym = (y1 + y2) / 2
            If Not bInside Then
                m_Area = System.Math.Abs((dxmax - dxmin) * (dymax - dymin)) / 2
            End If
            ptArray(0, 0) = sc * (xm + RenderOffsetX)
            ptArray(0, 1) = sc * (y1 + RenderOffsetY)
            ptArray(1, 0) = sc * (x2 + RenderOffsetX)
            ptArray(1, 1) = sc * (dym + RenderOffsetY)
            ptArray(2, 0) = ptArray(0, 0)
            ptArray(2, 1) = sc * (y2 + RenderOffsetY)
            ptArray(3, 0) = sc * (x1 + RenderOffsetX)
            ptArray(3, 1) = ptArray(1, 1)
        End If
        DrawPolygon(g, ptArray, 4, sc, lw)
    End Sub

    ''' <summary>
    ''' Builds the rhombus from DrawRhombus grown outward by nSize on every edge, without sc, and
    ''' returns the new region handle.
    ''' </summary>
    Private Function hRgnRhombus(ByVal nSize As Int32) As Int32
        ' Create polygon region (rhombus)
        Dim hrgn As Int32
        Dim xMin As Single
        Dim xMax As Single
        Dim yMin As Single
        Dim yMax As Single
        Dim dym As Single, x1 As Single, x2 As Single, x3 As Single, dy3 As Single, l As Single
        Dim ptArray(3, 1) As Int32
        If Me.dxmin < Me.dxmax Then
            xMin = Me.dxmin
            xMax = Me.dxmax
        Else
            xMin = Me.dxmax
            xMax = Me.dxmin
        End If
        If Me.dymin < Me.dymax Then
            yMin = Me.dymin
            yMax = Me.dymax
        Else
            yMin = Me.dymax
            yMax = Me.dymin
        End If
        x1 = (xMin + xMax) / 2
        x2 = (xMax - xMin) / 2
        If Isotropic Then
            ' isotropic case:  Rhombus is a equilateral
            Select Case GVAlign
                Case 0 : dym = (yMin + yMax) / 2
                Case 1 : dym = yMin + x2
                Case 2 : dym = yMax - x2
            End Select
            ' Moving each edge of a square diamond out by nSize moves every vertex √2*nSize along
            ' its axis; nSize = 3 moves each vertex about 4.24.
            ptArray(0, 0) = CInt(x1 + RenderOffsetX)
            ptArray(0, 1) = CInt(dym - x2 - 1.4142135623731 * nSize + RenderOffsetY)
            ptArray(1, 0) = CInt(xMax + 1.4142135623731 * nSize + RenderOffsetX)
            ptArray(1, 1) = CInt(dym + RenderOffsetY)
            ptArray(2, 0) = ptArray(0, 0)
            ptArray(2, 1) = CInt(dym + x2 + 1.4142135623731 * nSize + RenderOffsetY)
            ptArray(3, 0) = CInt(xMin - 1.4142135623731 * nSize + RenderOffsetX)
            ptArray(3, 1) = ptArray(1, 1)
        Else
            dym = (yMin + yMax) / 2
            ' l is the full diagonal of the box. Top and bottom move by l/x3*nSize and the sides
            ' by l/dy3*nSize, so each edge stays parallel at distance nSize. Example: a 30 by 40
            ' box gives l = 50; with nSize = 3, top and bottom move 5 and the sides 3.75. A zero
            ' width or height divides by zero.
            x3 = xMax - xMin
            dy3 = yMax - yMin
            l = Math.Sqrt(x3 * x3 + dy3 * dy3)
            ptArray(0, 0) = CInt(x1 + RenderOffsetX)
            ptArray(0, 1) = CInt(yMin - l / x3 * nSize + RenderOffsetY)
            ptArray(1, 0) = CInt(xMax + l / dy3 * nSize + RenderOffsetX)
            ptArray(1, 1) = CInt(dym + RenderOffsetY)
            ptArray(2, 0) = ptArray(0, 0)
            ptArray(2, 1) = CInt(yMax + l / x3 * nSize + RenderOffsetY)
            ptArray(3, 0) = CInt(xMin - l / dy3 * nSize + RenderOffsetX)
            ptArray(3, 1) = ptArray(1, 1)
        End If
        ' Four vertices in the same interleaved x,y layout, with fill mode 2.
        hrgn = CreatePolygonRgn(ptArray(0, 0), 4, 2)
        hRgnRhombus = hrgn
    End Function

    ''' <summary>
    ''' Red is read from the low byte, green from the next and blue from the third. Each is scaled
    ''' to 0 to 1 and written as "r g b setrgbcolor" in invariant culture so decimals use a point.
    ''' For example, &amp;H8000FF gives red 1, green 0 and blue about 0.502.
    ''' </summary>
    Private Sub EPSSetColor(ByVal cColor As Int32)
        ' A set high bit marks a system colour: the low byte is used as the GetSysColor index and
        ' the returned colour replaces cColor.
        If (cColor And &H80000000) Then cColor = GetSysColor(cColor And &HFF)
        PrintLine(fidEPS, (CShort(cColor And &HFF) / 255).ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & (((cColor And &HFF00) \ &H100) / 255).ToString(System.Globalization.CultureInfo.InvariantCulture) & " " & (((cColor And &HFF0000) \ &H10000) / 255).ToString(System.Globalization.CultureInfo.InvariantCulture) & " setrgbcolor")
    End Sub

    ''' <summary>
    ''' Works on a path already written to the EPS output: it fills it first, then strokes its
    ''' border.
    ''' </summary>
    Private Sub EPSDrawFigure(ByVal eFillStyle As Int32, ByVal eFillColor As Int32, ByVal eLineWidth As Single, ByVal eLineStyle As Int32, ByVal eLineColor As Int32)

        ' fill first
        Select Case eFillStyle
            ' Only fill style 0 produces a fill; any other value goes straight to the border.
            Case 0
                EPSSetColor(eFillColor)
                ' With line style 5 no stroke follows, so fill may consume the path. Otherwise
                ' gsave/grestore restore the path after filling so stroke still has it.
                If eLineStyle = 5 Then
                    ' m_PolyFillMode 1 selects the even-odd rule; every other value uses the
                    ' nonzero winding fill.
                    Select Case m_PolyFillMode
                        Case 1 : PrintLine(fidEPS, "eofill")
                        Case Else : PrintLine(fidEPS, "fill")
                    End Select
                Else
                    PrintLine(fidEPS, "gsave")
                    Select Case m_PolyFillMode
                        Case 1 : PrintLine(fidEPS, "eofill")
                        Case Else : PrintLine(fidEPS, "fill")
                    End Select
                    PrintLine(fidEPS, "grestore")
                End If
        End Select

        ' then border
        If eLineStyle = 5 Then Exit Sub
        EPSSetColor(eLineColor)
        ' The line width is divided by ppEPS before it is written, again in invariant culture.
        PrintLine(fidEPS, (eLineWidth / ppEPS).ToString(System.Globalization.CultureInfo.InvariantCulture) & " setlinewidth")
        ' Dash lengths are in the current user-space units, and style 0 is solid. A style outside
        ' 0 to 4 writes no setdash, so the last dash pattern in the PostScript graphics state
        ' stays in effect.
        Select Case eLineStyle
            Case 0 : PrintLine(fidEPS, "[] 0 setdash")
            Case 1 : PrintLine(fidEPS, "[18 6] 0 setdash")
            Case 2 : PrintLine(fidEPS, "[3 3] 0 setdash")
            Case 3 : PrintLine(fidEPS, "[12 6 3 6] 0 setdash")
            Case 4 : PrintLine(fidEPS, "[12 3 3 3 3 3] 0 setdash")
        End Select
        PrintLine(fidEPS, "stroke")
    End Sub

    ''' <summary>
    ''' Stroke-only counterpart of EPSDrawFigure's border step, with the same colour, width and dash
    ''' rules; line style 5 writes nothing.
    ''' </summary>
    Private Sub EPSDrawLine(ByVal eLineWidth As Single, ByVal eLineStyle As Int32, ByVal eLineColor As Int32)

        ' then border
        If eLineStyle = 5 Then Exit Sub
        EPSSetColor(eLineColor)
        PrintLine(fidEPS, (eLineWidth / ppEPS).ToString(System.Globalization.CultureInfo.InvariantCulture) & " setlinewidth")
        Select Case eLineStyle
            Case 0 : PrintLine(fidEPS, "[] 0 setdash")
            Case 1 : PrintLine(fidEPS, "[18 6] 0 setdash")
            Case 2 : PrintLine(fidEPS, "[3 3] 0 setdash")
            Case 3 : PrintLine(fidEPS, "[12 6 3 6] 0 setdash")
            Case 4 : PrintLine(fidEPS, "[12 3 3 3 3 3] 0 setdash")
        End Select
        PrintLine(fidEPS, "stroke")
    End Sub

End Class
