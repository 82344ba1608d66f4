' Holds a drawn figure's parameter text, style, font and point-access properties, and links each
' figure to its neighbours through MfPrev, MfNext and MfParent. Most style properties read and
' write through MfHead, the first node reached by following MfPrev, so every node in one chain
' shares a single set of line, fill, arrow and lock values. TextColor and TextCharacterExtra use
' this object's own fields instead. Getters on groups whose FundType is empty or "bargraph" take
' their value from a child rather than from the stored field. Endpoint setters on lines and curves
' call CalcPoints(False) after a change, and font setters build a new m_Font because a
' System.Drawing.Font cannot be changed once created.
Option Strict Off
Option Explicit On

Imports System.Drawing

Partial Friend Class MfMake
    'パラメータ(Mf間)
    Public MinStr As String = ""
    Public MaxStr As String = ""
    ''' <summary>
    ''' XFuncStr is also exposed as BGValue and YFuncStr as BGZukei, so writing either name changes
    ''' the same text; nothing in this file parses these strings except the first-field extraction
    ''' in BGValue.
    ''' </summary>
    Public XFuncStr As String = ""
    Public YFuncStr As String = ""
    Public LoopStr As String = ""
    Public PointStr As String = ""
    Public DistanceStr As String = ""
    ''' <summary>
    ''' LimX1Str and LimX2Str double as BGMin and BGMax, and LimY1Str as BGStd, so each pair of
    ''' names shares one stored string.
    ''' </summary>
    Public LimX1Str As String = ""
    Public LimX2Str As String = ""
    Public LimY1Str As String = ""
    Public LimY2Str As String = ""
    Public LimZ1Str As String = ""
    Public LimZ2Str As String = ""
    Public CommentStr As String = ""


    Public Caption As String = ""

    Public ObjectName As String = ""
    ''' <summary>
    ''' Written only through the FundType setter, which rejects values containing "ERROR" and turns
    ''' the single digits 1 to 8 into figure names before storing.
    ''' </summary>
    Private m_FundType As String = ""
    Public IDKey As String = ""

    '●Keyは一意にしておかないと削除出来ない
    Public Key As String = ""
    Public PictureName As String = ""
    ''' <summary>
    ''' Group getters below treat Item(1) as the first child and also walk this collection with For
    ''' Each.
    ''' </summary>
    Public Children As New MfPageObj
    Private EscData(9) As Short

    ''' <summary>
    ''' All defaults come from Class_Initialize_Renamed, so the style fields are filled before any
    ''' property can be read.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Sets this object's own m_ fields directly instead of going through the setters, which would
    ''' redirect most writes to MfHead.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        ' PointStr starts as "200" text, while the other parameter strings stay empty until set.
        PointStr = "200"
        m_LineColor = 0
        m_LineStyle = LineStyleConstants.Solid
        m_FillColor = &H80FFFF
        m_FillStyle = FillStyleConstants.FSSolid
        m_PolyFillMode = PolyFillConstants.PFM_ALTERNATE
        m_BkMode = BkModeConstants.BKM_TRANSPARENT
        m_BkColor = &HFFFFFF
        m_LineWidth = 1.0!
        m_LinePitch = 2.0!
        m_PitchMode = 0
        m_FillPitch = 4.0!
        m_FillWidth = 1.0!
        m_FillAlpha = 128
        m_Font = New Font("ＭＳ Ｐゴシック", 12.0!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        m_TextColor = 0
        BreakHeight = 1.5!
        ' pubItemIndex is a shared counter that is bumped once per construction. For example, if
        ' it was 41, this figure's Key becomes "#42", so keys follow creation order.
        pubItemIndex += 1
        Key = "#" & pubItemIndex
    End Sub

    ''' <summary>
    ''' Walks the whole chain from MfHead through MfNext and returns False at the first node that is
    ''' not selected. It returns True only when every node is selected and the chain has at least
    ''' two nodes, so a lone selected figure gives False because i ends at 1.
    ''' </summary>
    Public ReadOnly Property FullSelected() As Boolean
        Get
            Dim i As Integer
            Dim s As MfMake
            s = MfHead
            ' Do...Loop Until runs the body at least once, and MfHead always returns an object, so
            ' s is never Nothing on the first pass.
            Do
                If Not s.Selected Then Return False
                s = s.MfNext : i += 1
            Loop Until s Is Nothing
            FullSelected = (i > 1)
        End Get
    End Property

    Public ReadOnly Property NotOperated() As Boolean
        Get
            NotOperated = Not Operated
        End Get
    End Property

    ''' <summary>
    ''' The branches are tested in order, so any FigType below FIG_QSPLINE reads the dx array first.
    ''' Fundamental and group figures report the placeholder -10, and the remaining types read zpx
    ''' only when zn holds at least one point.
    ''' </summary>
    Public Property StartX() As Single
        Get
            If FigType < FigTypeConstants.FIG_QSPLINE Then
                StartX = dx(0)
            ElseIf FigType = FigTypeConstants.FIG_FUNDAMENTAL OrElse FigType = FigTypeConstants.FIG_GROUP Then
                StartX = -10
            ElseIf zn > 0 Then
                StartX = zpx(0)
            Else
                StartX = -10
            End If
        End Get
        Set(value As Single)
            ' Only lines and curves accept a new start point; every other type silently ignores
            ' the assignment. CalcPoints(False) runs only when the value actually changes, so
            ' assigning the current value causes no recomputation.
            If FigType = FigTypeConstants.FIG_LINE OrElse FigType = FigTypeConstants.FIG_CURVE Then
                If dx(0) <> value Then
                    dx(0) = value
                    CalcPoints(False)
                End If
            End If
        End Set
    End Property

    Public Property StartY() As Single
        Get
            If FigType < FigTypeConstants.FIG_QSPLINE Then
                StartY = dy(0)
            ElseIf FigType = FigTypeConstants.FIG_FUNDAMENTAL OrElse FigType = FigTypeConstants.FIG_GROUP Then
                StartY = -10
            ElseIf zn > 0 Then
                StartY = zpy(0)
            Else
                StartY = -10
            End If
        End Get
        Set(value As Single)
            ' Same rule as StartX: only lines and curves change, and recomputation happens only
            ' when dy(0) differs.
            If FigType = FigTypeConstants.FIG_LINE OrElse FigType = FigTypeConstants.FIG_CURVE Then
                If dy(0) <> value Then
                    dy(0) = value
                    CalcPoints(False)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the last point rather than the first. For example, dn = 3 gives dx(2). When dn is 0 it
    ''' returns -10 instead of indexing dx(-1).
    ''' </summary>
    Public Property TermX() As Single
        Get
            If FigType < FigTypeConstants.FIG_QSPLINE Then
                If dn > 0 Then
                    TermX = dx(dn - 1)
                Else
                    TermX = -10
                End If
            ElseIf FigType = FigTypeConstants.FIG_FUNDAMENTAL OrElse FigType = FigTypeConstants.FIG_GROUP Then
                TermX = -10
            ElseIf zn > 0 Then
                TermX = zpx(zn - 1)
            Else
                TermX = -10
            End If
        End Get
        Set(value As Single)
            If FigType = FigTypeConstants.FIG_LINE OrElse FigType = FigTypeConstants.FIG_CURVE Then
                ' The dn > 0 test keeps an empty figure from writing dx(-1). Otherwise this
                ' matches the StartX setter.
                If dn > 0 AndAlso dx(dn - 1) <> value Then
                    dx(dn - 1) = value
                    CalcPoints(False)
                End If
            End If
        End Set
    End Property

    Public Property TermY() As Single
        Get
            If FigType < FigTypeConstants.FIG_QSPLINE Then
                If dn > 0 Then
                    TermY = dy(dn - 1)
                Else
                    TermY = -10
                End If
            ElseIf FigType = FigTypeConstants.FIG_FUNDAMENTAL OrElse FigType = FigTypeConstants.FIG_GROUP Then
                TermY = -10
            ElseIf zn > 0 Then
                TermY = zpy(zn - 1)
            Else
                TermY = -10
            End If
        End Get
        Set(value As Single)
            If FigType = FigTypeConstants.FIG_LINE OrElse FigType = FigTypeConstants.FIG_CURVE Then
                If dn > 0 AndAlso dy(dn - 1) <> value Then
                    dy(dn - 1) = value
                    CalcPoints(False)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows MfPrev back to the first node. That node owns the shared style fields used by the
    ''' properties below, and it is Me when there is no previous node.
    ''' </summary>
    Public ReadOnly Property MfHead() As MfMake
        Get
            Dim s As MfMake
            s = Me
            Do While Not s.MfPrev Is Nothing
                s = s.MfPrev
            Loop
            MfHead = s
        End Get
    End Property

    ''' <summary>
    ''' Follows MfNext to the last node of the chain, or returns Me when there is no next node.
    ''' </summary>
    Public ReadOnly Property MfTail() As MfMake
        Get
            Dim s As MfMake
            s = Me
            Do While Not s.MfNext Is Nothing
                s = s.MfNext
            Loop
            MfTail = s
        End Get
    End Property

    ''' <summary>
    ''' Climbs MfParent links to the outermost container, returning Me for a figure that has no
    ''' parent.
    ''' </summary>
    Public ReadOnly Property MfTopParent() As MfMake
        Get
            Dim s As MfMake
            s = Me
            Do While Not s.MfParent Is Nothing
                s = s.MfParent
            Loop
            MfTopParent = s
        End Get
    End Property

    ''' <summary>
    ''' When dn is 0 the getter assigns nothing and so returns 0. The setter writes the same value
    ''' into every dx entry, placing all points on one vertical line, and does not call CalcPoints.
    ''' </summary>
    Public Property posx() As Single
        Get
            If dn > 0 Then
                posx = dx(0)
            End If
        End Get
        Set(value As Single)
            Dim i As Integer
            For i = 0 To dn - 1
                dx(i) = value
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Mirrors posx for the y coordinates: every dy entry gets the same value, and the getter
    ''' returns 0 when dn is 0.
    ''' </summary>
    Public Property posy() As Single
        Get
            If dn > 0 Then
                posy = dy(0)
            End If
        End Get
        Set(value As Single)
            Dim i As Integer
            For i = 0 To dn - 1
                dy(i) = value
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 for a figure with no points, so loops running from 0 to LastIndex then do
    ''' nothing.
    ''' </summary>
    Public ReadOnly Property LastIndex() As Integer
        Get
            LastIndex = dn - 1
        End Get
    End Property

    ''' <summary>
    ''' As the Default property, obj(i) reads or writes dx(i) directly. It performs no range check
    ''' beyond the array's own, and unlike the StartX setter it does not call CalcPoints.
    ''' </summary>
    Default Public Property DataX(ByVal i As Integer) As Single
        Get
            DataX = dx(i)
        End Get
        Set(value As Single)
            dx(i) = value
        End Set
    End Property

    Public Property DataY(ByVal i As Integer) As Single
        Get
            DataY = dy(i)
        End Get
        Set(value As Single)
            dy(i) = value
        End Set
    End Property

    ''' <summary>
    ''' A group with an empty FundType and at least one child reports its first child's colour; if
    ''' that child is also such a group, the lookup continues down. A fundamental "rectarea" always
    ''' reports the fixed 255, and everything else reads the head's field. The setter always writes
    ''' the head, so a group may not return the value just assigned.
    ''' </summary>
    Public Property LineColor() As Integer
        Get
            If FigType = FigTypeConstants.FIG_GROUP Then
                If Len(FundType) = 0 AndAlso ChildrenCount() <> 0 Then
                    LineColor = Children.Item(1).LineColor
                    Exit Property
                End If
            ElseIf FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso FundType = "rectarea" Then
                LineColor = 255
                Exit Property
            End If
            LineColor = MfHead.m_LineColor
        End Get
        Set(value As Integer)
            MfHead.m_LineColor = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the head's stored value and skips the child lookup, for callers that need the
    ''' group's own setting.
    ''' </summary>
    Public ReadOnly Property GroupLineColor() As Integer
        Get
            GroupLineColor = MfHead.m_LineColor
        End Get
    End Property

    Public Property TextAlign() As TextAlignConstants
        Get
            TextAlign = MfHead.m_TextAlign
        End Get
        Set(value As TextAlignConstants)
            MfHead.m_TextAlign = value
        End Set
    End Property

    Public Property PolyFillMode() As Integer
        Get
            PolyFillMode = MfHead.m_PolyFillMode
        End Get
        Set(value As Integer)
            MfHead.m_PolyFillMode = value
        End Set
    End Property

    ''' <summary>
    ''' The getter takes the first child's style for plain groups. The setter ignores writes while
    ''' IsLineMarker is true, and LineStyle2 below is the only path here that changes the style
    ''' unconditionally.
    ''' </summary>
    Public Property LineStyle() As LineStyleConstants
        Get
            If FigType = FigTypeConstants.FIG_GROUP AndAlso Len(FundType) = 0 AndAlso ChildrenCount() <> 0 Then
                LineStyle = Children.Item(1).LineStyle
            Else
                LineStyle = MfHead.m_LineStyle
            End If
        End Get
        Set(value As LineStyleConstants)
            If Not IsLineMarker Then
                MfHead.m_LineStyle = value
            End If
        End Set
    End Property

    Public WriteOnly Property LineStyle2() As LineStyleConstants
        Set(value As LineStyleConstants)
            MfHead.m_LineStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Groups with an empty FundType take the first child's colour. For "bargraph" it takes the
    ''' colour of the first closed child whose first three points turn a right-angle corner, and if
    ''' none matches, or FundType is anything else, it falls back to the head's field. FillStyle,
    ''' FillPitch, FillWidth, BkColor and BkMode repeat this selection.
    ''' </summary>
    Public Property FillColor() As Integer
        Get
            Dim s As MfMake
            If FigType = FigTypeConstants.FIG_GROUP AndAlso ChildrenCount() > 0 Then
                Select Case FundType
                    Case ""
                        FillColor = Children.Item(1).FillColor
                        Exit Property

                    Case "bargraph"
                        For Each s In Children
                            If s.Closed Then
                                ' This is a vertical edge followed by a horizontal one. For
                                ' example, points (0,0), (0,5), (3,5) give x0 = x1 = 0 and y1 = y2
                                ' = 5. Indexing up to point 2 assumes the child has at least three
                                ' points.
                                If s.DataX(0) = s.DataX(1) AndAlso s.DataY(1) = s.DataY(2) Then
                                    FillColor = s.FillColor
                                    Exit Property
                                ElseIf s.DataY(0) = s.DataY(1) AndAlso s.DataX(1) = s.DataX(2) Then
                                    FillColor = s.FillColor
                                    Exit Property
                                End If
                            End If
                        Next s

                    Case Else

                End Select
            End If
            FillColor = MfHead.m_FillColor
        End Get
        Set(value As Integer)
            MfHead.m_FillColor = value
        End Set
    End Property

    Public Property PosLocked() As Boolean
        Get
            PosLocked = MfHead.m_PosLocked
        End Get
        Set(value As Boolean)
            MfHead.m_PosLocked = value
        End Set
    End Property
    Public Property VertexLocked() As Boolean
        Get
            VertexLocked = MfHead.m_Locked
        End Get
        Set(value As Boolean)
            MfHead.m_Locked = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the head-routed properties, this reads and writes m_TextColor on this object, so
    ''' nodes in one chain keep separate text colours. For "bargraph" it takes the colour of the
    ''' first child with a non-empty Caption.
    ''' </summary>
    Public Property TextColor() As Integer
        Get
            Dim s As MfMake
            If FigType = FigTypeConstants.FIG_GROUP AndAlso ChildrenCount() > 0 Then
                Select Case FundType
                    Case ""
                        TextColor = Children.Item(1).TextColor
                        Exit Property

                    Case "bargraph"
                        For Each s In Children
                            If Len(s.Caption) > 0 Then
                                TextColor = s.TextColor
                                Exit Property
                            End If
                        Next s

                    Case Else

                End Select
            End If
            TextColor = m_TextColor
        End Get
        Set(value As Integer)
            m_TextColor = value
        End Set
    End Property

    ''' <summary>
    ''' Returns this object's own text colour without looking at any child.
    ''' </summary>
    Public ReadOnly Property GroupTextColor() As Integer
        Get
            GroupTextColor = m_TextColor
        End Get
    End Property

    ''' <summary>
    ''' Stored per object rather than on MfHead, like TextColor.
    ''' </summary>
    Public Property TextCharacterExtra() As Integer
        Get
            TextCharacterExtra = m_TextCharacterExtra
        End Get
        Set(value As Integer)
            m_TextCharacterExtra = value
        End Set
    End Property

    ''' <summary>
    ''' A leading "@" marks a vertical font. The getter adds it when GdiVerticalFont is set, and the
    ''' setter reads it to decide whether the new font should be vertical.
    ''' </summary>
    Public Property FontName() As String
        Get
            If m_Font.GdiVerticalFont Then
                FontName = "@" & m_Font.Name
            Else
                FontName = m_Font.Name
            End If
        End Get
        Set(value As String)
            ' If creating a Font raises an error, the assignment is skipped and the previous
            ' m_Font stays in place.
            On Error Resume Next
            If value Like "@*" Then
                If m_Font.GdiVerticalFont Then
                    If m_Font.Name <> Mid(value, 2) Then
                        ' Mid(value, 2) removes the "@". A font that is already vertical is
                        ' rebuilt only when the name changes, while a horizontal font is always
                        ' rebuilt with the final True argument that makes it vertical.
                        m_Font = New Font(Mid(value, 2), m_Font.SizeInPoints, m_Font.Style, GraphicsUnit.Point, m_Font.GdiCharSet, True)
                    End If
                Else
                    m_Font = New Font(Mid(value, 2), m_Font.SizeInPoints, m_Font.Style, GraphicsUnit.Point, m_Font.GdiCharSet, True)
                End If
            Else
                ' A plain name also rebuilds the font when it was vertical, which turns vertical
                ' mode off. This overload passes no GdiCharSet, so the new font gets the
                ' constructor's default character set.
                If m_Font.Name <> value OrElse m_Font.GdiVerticalFont Then
                    m_Font = New Font(value, m_Font.SizeInPoints, m_Font.Style, GraphicsUnit.Point)
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Single
        Get
            FontSize = m_Font.SizeInPoints
        End Get
        Set(value As Single)
            ' Rebuilds only when the size changes, and keeps the name, style, character set and
            ' vertical setting.
            If m_Font.SizeInPoints <> value Then m_Font = New Font(m_Font.Name, value, m_Font.Style, GraphicsUnit.Point, m_Font.GdiCharSet, m_Font.GdiVerticalFont)
        End Set
    End Property

    Public Property FontBold() As Boolean
        Get
            FontBold = m_Font.Bold
        End Get
        Set(value As Boolean)
            If m_Font.Bold <> value Then
                ' Xor flips only the Bold bit, and the flip happens only when the current state
                ' differs from the request, so the result always matches the requested value. For
                ' example, Italic with Bold set to True becomes Bold plus Italic.
                m_Font = New Font(m_Font.Name, m_Font.SizeInPoints, m_Font.Style Xor FontStyle.Bold, GraphicsUnit.Point, m_Font.GdiCharSet, m_Font.GdiVerticalFont)
            End If
        End Set
    End Property

    Public Property FontItalic() As Boolean
        Get
            FontItalic = m_Font.Italic
        End Get
        Set(value As Boolean)
            If m_Font.Italic <> value Then
                ' Same flip-on-difference rule as FontBold, applied to the Italic bit.
                m_Font = New Font(m_Font.Name, m_Font.SizeInPoints, m_Font.Style Xor FontStyle.Italic, GraphicsUnit.Point, m_Font.GdiCharSet, m_Font.GdiVerticalFont)
            End If
        End Set
    End Property

    Public Property FontUnderline() As Boolean
        Get
            FontUnderline = m_Font.Underline
        End Get
        Set(value As Boolean)
            If m_Font.Underline <> value Then
                ' Same flip-on-difference rule, applied to the Underline bit.
                m_Font = New Font(m_Font.Name, m_Font.SizeInPoints, m_Font.Style Xor FontStyle.Underline, GraphicsUnit.Point, m_Font.GdiCharSet, m_Font.GdiVerticalFont)
            End If
        End Set
    End Property

    Public Property FontStrikethru() As Boolean
        Get
            FontStrikethru = m_Font.Strikeout
        End Get
        Set(value As Boolean)
            If m_Font.Strikeout <> value Then
                ' Same flip-on-difference rule, applied to the Strikeout bit.
                m_Font = New Font(m_Font.Name, m_Font.SizeInPoints, m_Font.Style Xor FontStyle.Strikeout, GraphicsUnit.Point, m_Font.GdiCharSet, m_Font.GdiVerticalFont)
            End If
        End Set
    End Property

    Public Property FontCharSet() As Short
        Get
            On Error Resume Next
            FontCharSet = m_Font.GdiCharSet
        End Get
        Set(value As Short)
            ' The Short value is narrowed to the Byte that GdiCharSet uses. A value outside 0 to
            ' 255 raises an overflow, which Resume Next skips, so the font stays unchanged.
            On Error Resume Next
            If m_Font.GdiCharSet <> value Then
                m_Font = New Font(m_Font.Name, m_Font.SizeInPoints, m_Font.Style, GraphicsUnit.Point, value, m_Font.GdiVerticalFont)
            End If
        End Set
    End Property

    Public Property FillStyle() As FillStyleConstants
        Get
            Dim s As MfMake
            If FigType = FigTypeConstants.FIG_GROUP AndAlso ChildrenCount() > 0 Then
                Select Case FundType
                    Case ""
                        FillStyle = Children.Item(1).FillStyle
                        Exit Property

                    Case "bargraph"
                        For Each s In Children
                            If s.Closed Then
                                If s.DataX(0) = s.DataX(1) AndAlso s.DataY(1) = s.DataY(2) Then
                                    FillStyle = s.FillStyle
                                    Exit Property
                                ElseIf s.DataY(0) = s.DataY(1) AndAlso s.DataX(1) = s.DataX(2) Then
                                    FillStyle = s.FillStyle
                                    Exit Property
                                End If
                            End If
                        Next s

                    Case Else

                End Select
            End If
            FillStyle = MfHead.m_FillStyle
        End Get
        Set(value As FillStyleConstants)
            MfHead.m_FillStyle = value
        End Set
    End Property

    Public Property ArrowStyle() As ArrowStyleConstants
        Get
            ArrowStyle = MfHead.m_ArrowStyle
        End Get
        Set(value As ArrowStyleConstants)
            MfHead.m_ArrowStyle = value
        End Set
    End Property

    Public Property ArrowLength() As Single
        Get
            ArrowLength = MfHead.m_ArrowLength
        End Get
        Set(value As Single)
            MfHead.m_ArrowLength = value
        End Set
    End Property

    Public Property ArrowAngle() As Single
        Get
            ArrowAngle = MfHead.m_ArrowAngle
        End Get
        Set(value As Single)
            MfHead.m_ArrowAngle = value
        End Set
    End Property

    Public Property ArrowRotation() As Single
        Get
            ArrowRotation = MfHead.m_ArrowRotation
        End Get
        Set(value As Single)
            MfHead.m_ArrowRotation = value
        End Set
    End Property

    Public Property ArrowLineWidth() As Single
        Get
            ArrowLineWidth = MfHead.m_ArrowLineWidth
        End Get
        Set(value As Single)
            MfHead.m_ArrowLineWidth = value
        End Set
    End Property

    ''' <summary>
    ''' A stored 0 is reported as 2, so zero cannot be read back even though the setter stores it.
    ''' </summary>
    Public Property LinePitch() As Single
        Get
            Dim f As Single
            f = MfHead.m_LinePitch
            If f <> 0 Then
                LinePitch = f
            Else
                LinePitch = 2
            End If
        End Get
        Set(value As Single)
            MfHead.m_LinePitch = value
        End Set
    End Property

    Public Property PitchMode() As Integer
        Get
            PitchMode = MfHead.m_PitchMode
        End Get
        Set(value As Integer)
            MfHead.m_PitchMode = value
        End Set
    End Property

    ''' <summary>
    ''' Negative widths are ignored and leave the previous value, while 0 is accepted.
    ''' </summary>
    Public Property LineWidth() As Single
        Get
            LineWidth = MfHead.m_LineWidth
        End Get
        Set(value As Single)
            If value >= 0 Then MfHead.m_LineWidth = value
        End Set
    End Property

    Public Property FillPitch() As Single
        Get
            Dim s As MfMake, f As Single

            ' Uses the same child selection as FillColor. Every path, including the head fallback,
            ' reports a stored 0 as 4.
            If FigType = FigTypeConstants.FIG_GROUP AndAlso ChildrenCount() > 0 Then
                Select Case FundType
                    Case ""
                        f = Children.Item(1).FillPitch
                        If f <> 0 Then
                            FillPitch = f
                        Else
                            FillPitch = 4
                        End If
                        Exit Property

                    Case "bargraph"
                        For Each s In Children
                            If s.Closed Then
                                If s.DataX(0) = s.DataX(1) AndAlso s.DataY(1) = s.DataY(2) Then
                                    f = s.FillPitch
                                    If f <> 0 Then
                                        FillPitch = f
                                    Else
                                        FillPitch = 4
                                    End If
                                    Exit Property
                                ElseIf s.DataY(0) = s.DataY(1) AndAlso s.DataX(1) = s.DataX(2) Then
                                    f = s.FillPitch
                                    If f <> 0 Then
                                        FillPitch = f
                                    Else
                                        FillPitch = 4
                                    End If
                                    Exit Property
                                End If
                            End If
                        Next s

                    Case Else

                End Select
            End If
            f = MfHead.m_FillPitch
            If f <> 0 Then
                FillPitch = f
            Else
                FillPitch = 4
            End If
        End Get
        Set(value As Single)
            MfHead.m_FillPitch = value
        End Set
    End Property

    Public Property FillWidth() As Single
        Get
            Dim s As MfMake, f As Single

            ' Uses the same child selection as FillColor. Here only negative values are replaced,
            ' by 1, so a width of 0 is passed through.
            If FigType = FigTypeConstants.FIG_GROUP AndAlso ChildrenCount() > 0 Then
                Select Case FundType
                    Case ""
                        f = Children.Item(1).FillWidth
                        If f >= 0 Then
                            FillWidth = f
                        Else
                            FillWidth = 1
                        End If
                        Exit Property

                    Case "bargraph"
                        For Each s In Children
                            If s.Closed Then
                                If s.DataX(0) = s.DataX(1) AndAlso s.DataY(1) = s.DataY(2) Then
                                    f = s.FillWidth
                                    If f >= 0 Then
                                        FillWidth = f
                                    Else
                                        FillWidth = 1
                                    End If
                                    Exit Property
                                ElseIf s.DataY(0) = s.DataY(1) AndAlso s.DataX(1) = s.DataX(2) Then
                                    f = s.FillWidth
                                    If f >= 0 Then
                                        FillWidth = f
                                    Else
                                        FillWidth = 1
                                    End If
                                    Exit Property
                                End If
                            End If
                        Next s

                    Case Else

                End Select
            End If
            f = MfHead.m_FillWidth
            If f >= 0 Then
                FillWidth = f
            Else
                FillWidth = 1
            End If
        End Get
        Set(value As Single)
            MfHead.m_FillWidth = value
        End Set
    End Property

    Public Property BkColor() As Integer
        Get
            Dim s As MfMake

            ' Uses the same first-child and "bargraph" corner selection as FillColor, falling back
            ' to the head's field.
            If FigType = FigTypeConstants.FIG_GROUP AndAlso ChildrenCount() > 0 Then
                Select Case FundType
                    Case ""
                        BkColor = Children.Item(1).BkColor
                        Exit Property

                    Case "bargraph"
                        For Each s In Children
                            If s.Closed Then
                                If s.DataX(0) = s.DataX(1) AndAlso s.DataY(1) = s.DataY(2) Then
                                    BkColor = s.BkColor
                                    Exit Property
                                ElseIf s.DataY(0) = s.DataY(1) AndAlso s.DataX(1) = s.DataX(2) Then
                                    BkColor = s.BkColor
                                    Exit Property
                                End If
                            End If
                        Next s

                    Case Else

                End Select
            End If
            BkColor = MfHead.m_BkColor
        End Get
        Set(value As Integer)
            MfHead.m_BkColor = value
        End Set
    End Property

    Public Property BkMode() As BkModeConstants
        Get
            Dim s As MfMake

            ' Uses the same child selection as FillColor. The setter always writes the head.
            If FigType = FigTypeConstants.FIG_GROUP AndAlso ChildrenCount() > 0 Then
                Select Case FundType
                    Case ""
                        BkMode = Children.Item(1).BkMode
                        Exit Property

                    Case "bargraph"
                        For Each s In Children
                            If s.Closed Then
                                If s.DataX(0) = s.DataX(1) AndAlso s.DataY(1) = s.DataY(2) Then
                                    BkMode = s.BkMode
                                    Exit Property
                                ElseIf s.DataY(0) = s.DataY(1) AndAlso s.DataX(1) = s.DataX(2) Then
                                    BkMode = s.BkMode
                                    Exit Property
                                End If
                            End If
                        Next s

                    Case Else

                End Select
            End If
            BkMode = MfHead.m_BkMode
        End Get
        Set(value As BkModeConstants)
            MfHead.m_BkMode = value
        End Set
    End Property

    Public Property FundType() As String
        Get
            FundType = m_FundType
        End Get
        Set(value As String)
            ' Any value matching the "*ERROR*" pattern is dropped and m_FundType keeps its old
            ' value. A single character maps through Val: "1" to "8" become names, while other
            ' single characters such as "9" or "x" are stored unchanged.
            If Not value Like "*ERROR*" Then
                If Len(value) = 1 Then
                    Dim d As Double : d = Val(value)
                    If d = 1 Then
                        value = "rect"
                    ElseIf d = 2 Then
                        value = "ellipse"
                    ElseIf d = 3 Then
                        value = "rrect"
                    ElseIf d = 4 Then
                        value = "triup"
                    ElseIf d = 5 Then
                        value = "tridown"
                    ElseIf d = 6 Then
                        value = "rhombus"
                    ElseIf d = 7 Then
                        value = "product"
                    ElseIf d = 8 Then
                        value = "cross"
                    End If
                End If

                ' Converts the point data before the new type is stored. Going from "bezier" to
                ' empty calls BezierToCurve, and going from empty to "bezier" calls CurveToBezier.
                ' In VB, comparing a String with Nothing treats Nothing as "".
                If FigType = FigTypeConstants.FIG_LINE Or FigType = FigTypeConstants.FIG_CURVE And dn > 0 Then
                    If m_FundType = "bezier" Then
                        If value = Nothing Then BezierToCurve()
                    ElseIf m_FundType = Nothing Then
                        If value = "bezier" Then CurveToBezier()
                    End If
                End If
                m_FundType = value
            End If
        End Set
    End Property

    Public ReadOnly Property NoParent() As Boolean
        Get
            NoParent = (MfParent Is Nothing)
        End Get
    End Property

    Public ReadOnly Property NoPrev() As Boolean
        Get
            NoPrev = (MfPrev Is Nothing)
        End Get
    End Property

    Public ReadOnly Property NoNext() As Boolean
        Get
            NoNext = (MfNext Is Nothing)
        End Get
    End Property
    'backgraph
    Public Property LeftPar() As Boolean
        Get
            ' LeftPar is another name for LogX, and RightPar for LogY, so both pairs of names
            ' share one flag each.
            LeftPar = LogX
        End Get
        Set(value As Boolean)
            LogX = value
        End Set
    End Property
    Public Property RightPar() As Boolean
        Get
            RightPar = LogY
        End Get
        Set(value As Boolean)
            LogY = value
        End Set
    End Property
    Public Property BGMin() As String
        Get
            BGMin = LimX1Str
        End Get
        Set(value As String)
            LimX1Str = value
        End Set
    End Property
    Public Property BGMax() As String
        Get
            BGMax = LimX2Str
        End Get
        Set(value As String)
            LimX2Str = value
        End Set
    End Property
    ''' <summary>
    ''' Returns only the first field of XFuncStr, cut at the first line break and then at the first
    ''' tab. For example, "12" Tab "3" NewLine "45" yields "12". The setter stores the full text.
    ''' </summary>
    Public Property BGValue() As String
        Get
            Dim s As String, i As Integer
            s = XFuncStr
            i = InStr(s, vbNewLine)
            If i > 0 Then s = Left(s, i - 1)
            i = InStr(s, vbTab)
            If i > 0 Then s = Left(s, i - 1)
            BGValue = s
        End Get
        Set(value As String)
            XFuncStr = value
        End Set
    End Property
    Public Property BGZukei() As String
        Get
            BGZukei = YFuncStr
        End Get
        Set(value As String)
            YFuncStr = value
        End Set
    End Property
    ''' <summary>
    ''' Same first-field extraction as BGValue, applied to LimY1Str.
    ''' </summary>
    Public Property BGStd() As String
        Get
            Dim s As String, i As Integer
            s = LimY1Str
            i = InStr(s, vbNewLine)
            If i > 0 Then s = Left(s, i - 1)
            i = InStr(s, vbTab)
            If i > 0 Then s = Left(s, i - 1)
            BGStd = s
        End Get
        Set(value As String)
            LimY1Str = value
        End Set
    End Property
    ''' <summary>
    ''' Returns "" for anything that is not a group. A "bargraph" group returns BGValue, and a
    ''' "bunpu" group returns the mean of the comma-separated numbers in BGValue unless the index
    ''' read from BGMark says otherwise. Other FundType values also give "".
    ''' </summary>
    Public ReadOnly Property BGValue2() As String
        Get
            Dim s() As String, n As Long, sng() As Single, sng_tmp As Double
            Dim i As Integer, k As Integer
            BGValue2 = ""
            If FigType <> FigTypeConstants.FIG_GROUP Then Exit Property
            Select Case FundType
                Case "bargraph"
                    BGValue2 = BGValue
                Case "bunpu"
                    '自動計算の場合
                    s = Split(SingleComma(BGValue), ",")
                    n = UBound(s) + 1
                    ReDim sng(n - 1)
                    For i = 0 To n - 1
                        ' With Option Strict Off, each text item is converted to Single
                        ' implicitly; text that is not a number raises an error here.
                        sng(i) = s(i)
                    Next i
                    k = GetParamLByIndex(BGMark, 5, 0)
                    ' When the value read at position 5 of BGMark is 2 or at least 5, the property
                    ' returns "" instead of a mean.
                    If k = 2 OrElse k >= 5 Then Exit Property
                    For i = 0 To n - 1
                        ' The sum is kept in a Double before dividing by n.
                        sng_tmp += sng(i)
                    Next i
                    ' For example, if the split yields 2, 4 and 9, the sum is 15 and n is 3, so
                    ' the result is 5, returned as the string "5".
                    BGValue2 = CSng(sng_tmp / n)
            End Select
        End Get
    End Property

End Class
