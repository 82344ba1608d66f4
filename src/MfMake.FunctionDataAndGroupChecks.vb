' Provides MfMake members that walk the figure tree and work on point data: collecting x values
' and summing phase statistics across nested groups, interpolating and extending lines, clipping
' ranges, comparing styles, reading and setting group types, building marker functions and solving
' function objects for y. A group (FIG_GROUP) with an empty FundType passes the same ByRef arrays
' and counters to each child in turn, so every line below it fills one shared set of buffers. Any
' child that is neither a line nor such a group stops the walk with False. The phase routines
' match points to xr entries within xLimit, the same rule AddXCoordinate uses to build its list.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Friend Class MfMake
	
	
    ''' <summary>
    ''' Builds in xr the distinct x values of every line reachable through plain groups, treating
    ''' values within xLimit as the same; n counts used entries and xr is kept one slot longer than
    ''' n so a new value can go straight into xr(n). Example: xr={0,1}, n=2, xLimit=0.1, dx={0.05,2}
    ''' adds only 2, giving n=3.
    ''' </summary>
    Public Function AddXCoordinate(ByRef xr() As Single, ByRef n As Integer, ByVal xLimit As Single) As Boolean
        If (FigType = FigTypeConstants.FIG_LINE) Then
            Dim i, j As Integer
            ' The first line's dx is copied whole, without merging near duplicates inside it.
            If (n = 0) Then
                n = dn
                ReDim Preserve xr(n)
                For i = 0 To dn - 1
                    xr(i) = dx(i)
                Next
            Else
                For i = 0 To dn - 1
                    For j = 0 To n - 1
                        ' If j reaches n after this loop, no existing entry lies within xLimit.
                        If (Math.Abs(dx(i) - xr(j)) <= xLimit) Then Exit For
                    Next
                    If (j = n) Then
                        xr(n) = dx(i)
                        n = n + 1
                        ReDim Preserve xr(n)
                    End If
                Next
            End If
        ElseIf (FigType = FigTypeConstants.FIG_GROUP And FundType = "") Then
            Dim obj As MfMake
            For Each obj In Children
                If (Not obj.AddXCoordinate(xr, n, xLimit)) Then
                    Return False
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function
	
    ' cumulate the amplitude data for each phase of the fft-data
    Public Function CumulateDataPhase(ByRef xr() As Single, ByRef ycos() As Single, ByRef ysin() As Single, ByRef ycount() As Integer, ByRef ncum As Integer, ByVal n As Integer, ByVal xLimit As Single, ByVal bAllowDiffX As Boolean, ByVal uymin As Single, ByVal uymax As Single) As Boolean
        ' Maps each dy from the range uymax..uymin onto an angle from -π to π and adds its cosine
        ' and sine to the point's slot; ncum rises once per line. Example with uymin=-180 and
        ' uymax=180: dy=180 gives -π, dy=0 gives 0, dy=90 gives -π/2.
        If (FigType = FigTypeConstants.FIG_LINE) Then
            Dim i, j As Integer, theta As Single
            If (bAllowDiffX) Then
                For i = 0 To dn - 1
                    For j = 0 To n - 1
                        ' Each point goes to the first xr slot within xLimit, and ycount records
                        ' how many points landed there. A point with no slot returns False, and
                        ' the sums already added stay in place.
                        If (Math.Abs(xr(j) - dx(i)) <= xLimit) Then
                            theta = 2 * Math.PI * (dy(i) - uymax) / (uymin - uymax) - Math.PI
                            ycos(j) = ycos(j) + Math.Cos(theta)
                            ysin(j) = ysin(j) + Math.Sin(theta)
                            ycount(j) = ycount(j) + 1
                            Exit For
                        End If
                    Next
                    If (j = n) Then
                        Return False
                    End If
                Next
                ncum = ncum + 1
            Else
                ' Points are matched by index here, so the line needs at least n points; ycount is
                ' not touched in this branch.
                If (n > dn) Then Return False
                For i = 0 To n - 1
                    theta = 2 * Math.PI * (dy(i) - uymax) / (uymin - uymax) - Math.PI
                    ycos(i) = ycos(i) + Math.Cos(theta)
                    ysin(i) = ysin(i) + Math.Sin(theta)
                Next
                ncum = ncum + 1
            End If
        ElseIf (FigType = FigTypeConstants.FIG_GROUP And FundType = "") Then
            Dim obj As MfMake
            For Each obj In Children
                If (Not obj.CumulateDataPhase(xr, ycos, ysin, ycount, ncum, n, xLimit, bAllowDiffX, uymin, uymax)) Then
                    Return False
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses the same slot matching as CumulateDataPhase, but adds to yvar the square of AngDiff
    ''' applied to the point's angle and the slot's ymean; no count is kept.
    ''' </summary>
    Public Function VarianceDataPhase(ByRef xr() As Single, ByRef yvar() As Single, ByRef ymean() As Single, ByVal n As Integer, ByVal xLimit As Single, ByVal bAllowDiffX As Boolean, ByVal uymin As Single, ByVal uymax As Single) As Boolean
        If (FigType = FigTypeConstants.FIG_LINE) Then
            Dim i, j As Integer, theta As Double
            If (bAllowDiffX) Then
                For i = 0 To dn - 1
                    For j = 0 To n - 1
                        If (Math.Abs(xr(j) - dx(i)) <= xLimit) Then
                            theta = AngDiff(2 * Math.PI * (dy(i) - uymax) / (uymin - uymax) - Math.PI, ymean(j))
                            yvar(j) = yvar(j) + theta * theta
                            Exit For
                        End If
                    Next
                    If (j = n) Then
                        Return False
                    End If
                Next
            Else
                ' The index-matched branch needs n <= dn.
                If (n > dn) Then Return False
                For i = 0 To n - 1
                    theta = AngDiff(2 * Math.PI * (dy(i) - uymax) / (uymin - uymax) - Math.PI, ymean(i))
                    yvar(i) = yvar(i) + theta * theta
                Next
            End If
        ElseIf (FigType = FigTypeConstants.FIG_GROUP And FundType = "") Then
            Dim obj As MfMake
            For Each obj In Children
                If (Not obj.VarianceDataPhase(xr, yvar, ymean, n, xLimit, bAllowDiffX, uymin, uymax)) Then
                    Return False
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' For a group, this is the largest value over its children, found recursively, or the group's
    ''' own m_LineWidth when it has no children. For any other node, it is the largest m_LineWidth
    ''' along the chain from MfHead through MfNext. Because th starts at 0, all-zero or negative
    ''' widths give 0.
    ''' </summary>
    Public ReadOnly Property ThickLineWidth() As Single
        Get
            Dim obj As MfMake
            Dim th As Single, LW As Single
            If (FigType = FigTypeConstants.FIG_GROUP) Then
                If (ChildrenCount() > 0) Then
                    Dim child As MfMake
                    For Each child In Children
                        LW = child.ThickLineWidth
                        If (LW > th) Then th = LW
                    Next
                Else
                    th = m_LineWidth
                End If
            Else
                obj = MfHead
                Do
                    If (obj.m_LineWidth > th) Then
                        th = obj.m_LineWidth
                    End If
                    obj = obj.MfNext
                Loop While Not obj Is Nothing
            End If
            Return th
        End Get
    End Property

    ''' <summary>
    ''' Draws the first character of wchar at the device origin and advances hdc_ref.CurrentX by its
    ''' width. Alignment flag 1 (TA_UPDATECP) makes TextOutW move the current position, so the
    ''' position read back after starting at (0,0) is the advance.
    ''' </summary>
    Private Sub TextOutW(ByVal hdc_ref As MfCompDC, ByVal X As Single, ByVal Y As Single, ByVal wchar As String, ByVal nchar As Int32)
        ' ToHfont creates a new GDI font handle, which DeleteObject frees at the end; the old font
        ' is reselected and the hdc released first, because the Graphics stays locked between
        ' GetHdc and ReleaseHdc.
        Dim hFont As Int32 = CInt(sctl.Font.ToHfont())
        Dim hdc As Int32 = hdc_ref.g.GetHdc().ToInt32()
        Dim hOldFont As Int32 = SelectObject(hdc, hFont)
        SetTextAlign(hdc, 1)
        MoveToEx(hdc, 0, 0, 0)
        modMain.TextOutW(hdc, 0, 0, wchar, 1)
        Dim pt(1) As Int32
        GetCurrentPositionEx(hdc, pt(0))
        hdc_ref.CurrentX = hdc_ref.CurrentX + pt(0)
        SelectObject(hdc, hOldFont)
        hdc_ref.g.ReleaseHdc()
        DeleteObject(hFont)
    End Sub

    ''' <summary>
    ''' For each line, inserts nPoints-1 evenly spaced points between every pair of neighbours,
    ''' giving nPoints*(dn-1)+1 points, then runs CalcPoints. A group passes the call on only when
    ''' its FundType is empty; other figure types are left unchanged.
    ''' </summary>
    Public Sub Interpolate(ByVal nPoints As Int32)
        If (FigType = FigTypeConstants.FIG_GROUP) Then
            If (FundType = "") Then
                Dim obj As MfMake
                For Each obj In Children
                    obj.Interpolate(nPoints)
                Next
            End If
            Exit Sub
        ElseIf (FigType <> FigTypeConstants.FIG_LINE) Then
            Exit Sub
        End If
        Dim i, j As Integer
        Dim N As Int32 = nPoints * (dn - 1) + 1
        ' The buffer is sized to end at 100*k+99: dn=5 with nPoints=4 gives N=17 and m=99, while
        ' N=250 gives m=299.
        Dim m As Int32 = 100 * Int(N / 100) + 99
        Dim dx1(m) As Single
        Dim dy1(m) As Single
        Dim k As Int32
        k = 0
        For i = 0 To dn - 2
            dx1(k) = dx(i)
            dy1(k) = dy(i)
            k = k + 1
            For j = 1 To nPoints - 1
                ' This is a linear blend: with nPoints=4, j=1 gives 3/4 of point i plus 1/4 of
                ' point i+1.
                dx1(k) = (dx(i) * (nPoints - j) + dx(i + 1) * j) / nPoints
                dy1(k) = (dy(i) * (nPoints - j) + dy(i + 1) * j) / nPoints
                k = k + 1
            Next j
        Next i
        ' The last original point is appended once, so both endpoints survive unchanged.
        dx1(k) = dx(dn - 1)
        dy1(k) = dy(dn - 1)
        k = k + 1
        ReDim dx(m)
        ReDim dy(m)
        dn = k
        ' Copies 4 bytes per Single into the newly sized dx and dy; k equals the new count N.
        RtlMoveMemorySS(dx(0), dx1(0), 4 * k)
        RtlMoveMemorySS(dy(0), dy1(0), 4 * k)
        CalcPoints(False)
    End Sub

    ''' <summary>
    ''' Children is a 1-based collection, where Item(1) is the first child, and may be Nothing, in
    ''' which case the count is 0.
    ''' </summary>
    Public Function ChildrenCount() As Integer
        If Children Is Nothing Then Return 0
        Return Children.Count()
    End Function

    ''' <summary>
    ''' Keeps the first nLast children and removes from the end downward, so lower indices stay
    ''' valid while removing; if nLast exceeds the count, nothing happens. With bRemoveMfItem, each
    ''' child is first passed to RemoveMfItem.
    ''' </summary>
    Public Sub LimitChildren(ByVal nLast As Integer, Optional ByVal bRemoveMfItem As Boolean = False)
        Dim nc As Integer = ChildrenCount()
        If (nLast <= nc) Then
            Dim i As Integer
            For i = nc To nLast + 1 Step -1
                If (bRemoveMfItem) Then
                    Dim ch As MfMake = Children.Item(i)
                    RemoveMfItem(ch, False)
                End If
                Children.Remove(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the zn values of zpx as percentages of the span vMinX..vMaxX, separated by "|". For
    ''' example, with a range of 10 to 20, a zpx of 15 becomes 50. zpx(0) is read before the loop,
    ''' so zn must be at least 1.
    ''' </summary>
    Public Function ZpxStr(ByVal vMinX As Single, ByVal vMaxX As Single) As String
        Dim sbr As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim i As Integer
        Dim scale As Single = 100 / (vMaxX - vMinX)
        sbr.Append(scale * (zpx(0) - vMinX))
        For i = 1 To zn - 1
            sbr.Append("|" & scale * (zpx(i) - vMinX))
        Next
        Return sbr.ToString
    End Function

    ''' <summary>
    ''' Works like ZpxStr, using zpy and the y span.
    ''' </summary>
    Public Function ZpyStr(ByVal vMinY As Single, ByVal vMaxY As Single) As String
        Dim sbr As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim i As Integer
        Dim scale As Single = 100 / (vMaxY - vMinY)
        sbr.Append(scale * (zpy(0) - vMinY))
        For i = 1 To zn - 1
            sbr.Append("|" & scale * (zpy(i) - vMinY))
        Next
        Return sbr.ToString
    End Function

    ''' <summary>
    ''' Tests whether dx is evenly spaced from dx(0) to dx(dn-1), with each point within 0.1% of the
    ''' range from its ideal position. {0,1,2,3} passes, while {0,1.5,2,3} fails (0.5/3). A non-line
    ''' returns the default False.
    ''' </summary>
    Public Function CanExtrapolateX() As Boolean
        If (FigType = FigTypeConstants.FIG_LINE) Then
            Dim i, m As Integer
            Dim x0, xi, xr As Single
            m = dn - 1
            x0 = dx(0)
            xr = dx(m) - x0
            For i = 0 To m
                xi = x0 + i * xr / m
                If (Math.Abs((dx(i) - xi) / xr) > 0.001) Then Return False
            Next
            Return True
        End If
    End Function

    ''' <summary>
    ''' When dx passes the same spacing test as CanExtrapolateX, grows the line to new_dn points and
    ''' continues the spacing: {0,1,2,3} grown to 6 gives dx(4)=4 and dx(5)=5. Returns False if
    ''' new_dn is not larger, the spacing is uneven, or the node is not a line; only dx is filled
    ''' here.
    ''' </summary>
    Public Function ExtrapolateX(ByVal new_dn As Integer) As Boolean
        If (FigType = FigTypeConstants.FIG_LINE) Then
            If (new_dn <= dn) Then
                Return False
            End If
            Dim i, m As Integer
            Dim x0, xi, xr As Single
            m = dn - 1
            x0 = dx(0)
            xr = dx(m) - x0
            For i = 0 To m
                xi = x0 + i * xr / m
                If (Math.Abs((dx(i) - xi) / xr) > 0.001) Then Return False
            Next
            SetDataCount(new_dn)
            For i = m + 1 To new_dn - 1
                dx(i) = x0 + i * xr / m
            Next
            Return True
        End If
    End Function

    ''' <summary>
    ''' Folds FundType over all fundamental descendants except "string" ones, recursing into
    ''' subgroups. Start with "INIT": the first type found replaces it, and any later different type
    ''' turns the result into "", which then stays "". Types a,a give "a"; a,b give ""; "INIT" comes
    ''' back when none are found.
    ''' </summary>
    Public Function GroupFundType(ByVal ft As String) As String
        If (FigType = FigTypeConstants.FIG_GROUP) Then
            For Each ch As MfMake In Children
                If (ch.FigType = FigTypeConstants.FIG_GROUP) Then
                    ft = ch.GroupFundType(ft)
                ElseIf (ch.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso ch.FundType <> "string") Then
                    If (ft = "INIT") Then
                        ft = ch.FundType
                    ElseIf (ft <> ch.FundType) Then
                        ft = ""
                    End If
                End If
            Next
        End If
        Return ft
    End Function

    ''' <summary>
    ''' Writes ft to the same nodes GroupFundType reads: every descendant fundamental except
    ''' "string" ones.
    ''' </summary>
    Public Sub GroupFundTypeSet(ByVal ft As String)
        If (FigType = FigTypeConstants.FIG_GROUP) Then
            For Each ch As MfMake In Children
                If (ch.FigType = FigTypeConstants.FIG_GROUP) Then
                    ch.GroupFundTypeSet(ft)
                ElseIf (ch.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso ch.FundType <> "string") Then
                    ch.FundType = ft
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Splits w at the first space and returns True when the rest does not contain the first word
    ''' in angle brackets, ignoring case. "abc x&lt;ABC&gt;" gives False, "abc xyz" gives True, and
    ''' no space gives False.
    ''' </summary>
    Private Function CheckDef(ByVal w As String) As Boolean
        Dim p As Int32 = InStr(w, " ")
        If (p = 0) Then
            Return False
        End If
        Dim pt As String = "<" & UCase(Left(w, p - 1)) & ">"
        Return InStr(UCase(Mid(w, p + 1)), pt) = 0
    End Function

    ''' <summary>
    ''' True only for a plain group (empty FundType) with at least one child, where every child is a
    ''' group whose FundType equals TypeOfGroup.
    ''' </summary>
    Public Function IsGroupOf(ByVal TypeOfGroup As String) As Boolean
        If (FigType <> FigTypeConstants.FIG_GROUP) Then
            Return False
        End If
        If (FundType <> "") Then
            Return False
        End If
        If (ChildrenCount() = 0) Then
            Return False
        End If
        For Each ch As MfMake In Children
            If (ch.FigType <> FigTypeConstants.FIG_GROUP) Then
                Return False
            End If
            If (ch.FundType <> TypeOfGroup) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Clips the interval from xold to xdbl to the limits xl1..xl2, which may come in either order,
    ''' and keeps its direction: xp1 is the clipped start and xp2 the clipped end. Returns False
    ''' when both ends lie outside on the same side.
    ''' </summary>
    Private Function LimitLine(ByVal xold As Double, ByVal xdbl As Double, ByVal xl1 As Double, ByVal xl2 As Double, ByRef xp1 As Double, ByRef xp2 As Double) As Boolean
        Dim xm As Double = 0.5 * (xl1 + xl2)
        ' A product <= 0 means the point lies between the limits, inclusive.
        Dim b11 As Boolean = ((xold - xl1) * (xold - xl2) <= 0)
        Dim b12 As Boolean = ((xdbl - xl1) * (xdbl - xl2) <= 0)
        If (b11 AndAlso b12) Then
            xp1 = xold
            xp2 = xdbl
            Return True
        ElseIf (b11) Then
            xp1 = xold
            ' xdbl lies past xl1 when it is on the other side of xl1 from the midpoint. With
            ' limits 0 and 10, xdbl=-3 gives (-5)(3)<0, so xp2=0; xdbl=13 gives xp2=10.
            If ((xl1 - xm) * (xl1 - xdbl) < 0) Then
                xp2 = xl1
            Else
                xp2 = xl2
            End If
            Return True
        ElseIf (b12) Then
            If ((xl1 - xm) * (xl1 - xold) < 0) Then
                xp1 = xl1
            Else
                xp1 = xl2
            End If
            xp2 = xdbl
            Return True
        ElseIf ((xl1 - xold) * (xl1 - xdbl) < 0) Then
            If (Math.Abs(xold - xl1) < Math.Abs(xold - xl2)) Then
                xp1 = xl1
                xp2 = xl2
            Else
                xp1 = xl2
                xp2 = xl1
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True when this object and m agree on all nine line, fill and color properties checked; the
    ''' first mismatch returns False.
    ''' </summary>
    Public Function LineStyleMatch(ByVal m As MfMake) As Boolean
        With m
            If (LineWidth <> .LineWidth) Then
                Return False
            ElseIf (LineColor <> .LineColor) Then
                Return False
            ElseIf (LineStyle <> .LineStyle) Then
                Return False
            ElseIf (FillColor <> .FillColor) Then
                Return False
            ElseIf (FillStyle <> .FillStyle) Then
                Return False
            ElseIf (FillPitch <> .FillPitch) Then
                Return False
            ElseIf (FillAlpha <> .FillAlpha) Then
                Return False
            ElseIf (TextColor <> .TextColor) Then
                Return False
            ElseIf (BkColor <> .BkColor) Then
                Return False
            Else
                Return True
            End If
        End With
    End Function

    ''' <summary>
    ''' True when any two children share a LineColor; with bExact, the pair must also pass
    ''' CompareVertex, or the search goes on. Fewer than two children give False.
    ''' </summary>
    Public Function HasSameLineStyle(ByVal bExact As Boolean) As Boolean
        Dim n As Integer = ChildrenCount()
        If n = 1 Then Return False
        Dim i As Integer
        For i = 1 To n - 1
            Dim mi As MfMake = Children.Item(i)
            Dim j As Integer
            For j = i + 1 To n
                Dim mj As MfMake = Children.Item(j)
                If (mi.LineColor = mj.LineColor) Then
                    If (bExact) Then
                        If (Not CompareVertex(mi, mj)) Then
                            Continue For
                        End If
                    End If
                    Return True
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' Makes this object a closed parametric function marker over t from 0 to 2*pi inside a ±1 box.
    ''' An unknown s returns False before any field changes. The sin/cos choice sets the point at
    ''' t=0: upenta (0,1), dpenta (0,-1), lpenta (-1,0), rpenta (1,0), vhexa (0,1), hhexa (1,0).
    ''' </summary>
    Public Function FuncMarker(ByVal s As String, ByVal bIsotropic As Boolean) As Boolean
        Select Case s
            Case "upenta"
                PointStr = "6"
                XFuncStr = "sin(t)"
                YFuncStr = "cos(t)"
            Case "dpenta"
                PointStr = "6"
                XFuncStr = "sin(t)"
                YFuncStr = "-cos(t)"
            Case "lpenta"
                PointStr = "6"
                XFuncStr = "-cos(t)"
                YFuncStr = "sin(t)"
            Case "rpenta"
                PointStr = "6"
                XFuncStr = "cos(t)"
                YFuncStr = "sin(t)"
            Case "vhexa"
                PointStr = "7"
                XFuncStr = "sin(t)"
                YFuncStr = "cos(t)"
            Case "hhexa"
                PointStr = "7"
                XFuncStr = "cos(t)"
                YFuncStr = "sin(t)"
            Case Else
                Return False
        End Select
        FigType = FigTypeConstants.FIG_FUNC2
        FundType = s
        MinStr = "0"
        MaxStr = "2*pi"
        Closed = True
        LimX1Str = "-1"
        LimY1Str = "-1"
        LimX2Str = "1"
        LimY2Str = "1"
        Isotropic = bIsotropic
        FuncRange()
        CalcPoints(False)
        CommentStr = "頂点図形のための関数オブジェクト"
        Return True
    End Function

    ''' <summary>
    ''' Replaces a plain group's own data with the corners of its children's bounding box, in the
    ''' order (minx,maxy), (maxx,maxy), (maxx,miny), (minx,miny). An empty group is left unchanged.
    ''' </summary>
    Public Sub Minimize()
        If (FigType = FigTypeConstants.FIG_GROUP) Then
            If (FundType = "") Then
                Dim nc As Integer = ChildrenCount()
                If (nc = 0) Then
                    Return
                End If
                Dim m As MfMake
                Dim minx, miny As Single
                Dim maxx, maxy As Single
                ' The bounds are seeded from the first child, so no sentinel values are needed.
                m = Children.Item(1)
                minx = m.MinX() : maxx = m.MaxX()
                miny = m.MinY() : maxy = m.MaxY()
                For Each m In Children
                    If (m.MinX() < minx) Then
                        minx = m.MinX()
                    End If
                    If (m.MaxX() > maxx) Then
                        maxx = m.MaxX()
                    End If
                    If (m.MinY() < miny) Then
                        miny = m.MinY()
                    End If
                    If (m.MaxY() > maxy) Then
                        maxy = m.MaxY()
                    End If
                    m = Nothing
                Next
                ClearData()
                AddData(minx, maxy)
                AddData(maxx, maxy)
                AddData(maxx, miny)
                AddData(minx, miny)
                CalcPoints(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' True for FIG_FUNC1 or FIG_FUNC2, or for a group whose only child is one of these.
    ''' </summary>
    Public Function IsFuncOrFuncGroup() As Boolean
        IsFuncOrFuncGroup = False
        If (FigType = FigTypeConstants.FIG_FUNC1 Or FigType = FigTypeConstants.FIG_FUNC2) Then
            IsFuncOrFuncGroup = True
        ElseIf (FigType = FigTypeConstants.FIG_GROUP) Then
            If (ChildrenCount() = 1) Then
                If (Children.Item(1).FigType = FigTypeConstants.FIG_FUNC1 OrElse Children.Item(1).FigType = FigTypeConstants.FIG_FUNC2) Then
                    IsFuncOrFuncGroup = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Evaluates the function's y for each x expression in xs and writes the results to ys, which
    ''' is resized to the same bounds with old contents dropped; empty xs entries are skipped. Any
    ''' runtime error jumps to L0, clears the variables and returns False.
    ''' </summary>
    Public Function GetYData(ByRef xs() As String, ByRef ys() As String) As Boolean
        On Error GoTo L0

        Dim j, i As Int32
        Dim n1 As Int32
        Dim ub As Int32
        Dim FuncStr, VarWStr As String

        ub = UBound(xs)
        ReDim ys(ub)

        VarClear()

        VarWStr = LoopStr
        ' LoopStr is evaluated first so its assignments are in scope: the text between a leading
        ' "{" and the first "}", or else the whole string.
        If (Left(VarWStr, 1) = "{") Then
            n1 = InStr(VarWStr, "}")
            If (n1 > 0) Then
                Eval(Mid(Left(VarWStr, n1 - 1), 2))
            End If
        ElseIf (Len(VarWStr) <> 0) Then
            Eval(VarWStr)
        End If

        ' For FIG_FUNC1, the expression is evaluated with X set to each parsed x.
        If (FigType = FigTypeConstants.FIG_FUNC1) Then
            FuncStr = ModifyFuncStr(XFuncStr, "y")
            Dim x, y As Double
            For i = 0 To ub
                If (Len(xs(i)) = 0) Then Continue For
                NumSet("X", Eval(xs(i)).Real)
                y = Eval(FuncStr).Real()
                ys(i) = CSng(y)
            Next
        ElseIf (FigType = FigTypeConstants.FIG_FUNC2) Then
            FuncStr = ModifyFuncStr(YFuncStr, "y")
            ' The y expression depends on x directly when it starts with "x=" or has x after a
            ' non-lowercase character and before a character that is neither a lowercase letter
            ' nor a digit.
            If (FuncStr Like "x=*") OrElse (FuncStr Like "*[!a-z]x[!a-z0-9]*") Then
                Dim x, y As Double
                For i = 0 To ub
                    If (Len(xs(i)) = 0) Then Continue For
                    NumSet("X", Eval(xs(i)).Real)
                    y = Eval(FuncStr).Real()
                    ys(i) = CSng(y)
                Next
            ElseIf (FuncStr Like "t=*") OrElse (FuncStr Like "*[!a-z]t[!a-z0-9]*") Then
                Dim FuncStrx As String
                FuncStrx = ModifyFuncStr(XFuncStr, "x")
                Dim Minx, Maxx, Midx As Double
                Dim x, y As Double
                Dim dev As Double
                Dim b As Boolean
                For i = 0 To ub
                    If (Len(xs(i)) = 0) Then Continue For
                    Minx = Eval(MinStr).Real()
                    Maxx = Eval(MaxStr).Real()
                    Midx = 0.5 * (Minx + Maxx)
                    x = Eval(xs(i)).Real
                    b = False
                    NumSet("T", Midx)
                    dev = Math.Abs(Eval(FuncStrx).Real - x)
                    ' The first pass assumes x(t) rises with t; if the deviation at a midpoint
                    ' exceeds dev, the deviation at the starting midpoint, this pass stops.
                    For j = 1 To BIN100
                        Midx = 0.5 * (Minx + Maxx)
                        NumSet("T", Midx)
                        If (Eval(FuncStrx).Real < x) Then
                            Minx = Midx
                        Else
                            Maxx = Midx
                        End If
                        If (Math.Abs(Eval(FuncStrx).Real - x) > dev) Then
                            b = True
                            Exit For
                        End If
                    Next
                    If (b) Then
                        Minx = Eval(MinStr).Real()
                        Maxx = Eval(MaxStr).Real()
                        ' The second pass restarts over the full range, assuming x(t) falls as t
                        ' rises.
                        For j = 1 To BIN100
                            Midx = 0.5 * (Minx + Maxx)
                            NumSet("T", Midx)
                            If (Eval(FuncStrx).Real > x) Then
                                Minx = 0.5 * (Minx + Maxx)
                            Else
                                Maxx = 0.5 * (Minx + Maxx)
                            End If
                            If (Math.Abs(Eval(FuncStrx).Real - x) > dev) Then
                                dev = -1
                                Exit For
                            End If
                        Next
                    End If
                    ' T still holds the last midpoint tried.
                    y = Eval(FuncStr).Real()
                    ys(i) = CSng(y)
                Next
            Else
                ' Variables are cleared here too, so the False return leaves none set.
                VarClear()
                Return False
            End If
        End If
        VarClear()
        Return True

L0:
        VarClear()
    End Function

End Class
