Option Strict Off
Option Explicit On

Partial Module modMain

    ''' <summary>
    ''' Shape of a gradient alpha fill. The value is kept in bits 16 to 23 of FillAlpha and
    ''' AlphaInverse (and written so into the .mfx file); ImgEx_AlphaBlendFill reads it there. The
    ''' minimum alpha (low byte) lies at the start side, the maximum at the named side: AlphaRight
    ''' runs from the left edge to the right edge. The Outer forms start at the centre line, the
    ''' Center forms at the edges. 13 to 16 are the rectangle and ellipse shapes, which a rotation
    ''' or flip leaves as they are.
    ''' </summary>
    Public Enum AlphaStyleConstants
        AlphaNone = 0
        AlphaRight = 1
        AlphaLeft = 2
        AlphaDown = 3
        AlphaUp = 4
        AlphaRightDown = 5
        AlphaRightUp = 6
        AlphaLeftDown = 7
        AlphaLeftUp = 8
        AlphaHorzOuter = 9
        AlphaHorzCenter = 10
        AlphaVertOuter = 11
        AlphaVertCenter = 12
    End Enum

    ''' <summary>
    ''' Kind of a tab or positioned-text tag of the text markup, as TextOutEx2 passes it to
    ''' TabsTag: RTAB, RTEXT, CTAB, CTEXT, (5), CENTER, RIGHT, LTEXT, TAB, LSTR, CSTR, RSTR.
    ''' </summary>
    Public Enum TabModeConstants
        TAB_LEFT = 1
        TAB_MID_LEFT = 2
        TAB_CENTER = 3
        TAB_MID_CENTER = 4
        TAB_MID_RIGHT = 5
        TAB_RIGHT_CENTER = 6
        TAB_RIGHT_RIGHT = 7
        TAB_MID_REV = 8
        TAB_LEFT_REV = 9
        TAB_RIGHT_REV = 10
        TAB_CENTER_REV = 11
        TAB_RIGHT = 12
    End Enum

    ''' <summary>GDI pen styles (CreatePen).</summary>
    Public Enum PenStyleConstants
        PS_SOLID = 0
        PS_DASH = 1
        PS_DOT = 2
        PS_DASHDOT = 3
        PS_DASHDOTDOT = 4
        PS_NULL = 5
        PS_INSIDEFRAME = 6
    End Enum

    ''' <summary>GDI pen styles, as the line style of a figure uses them.</summary>
    Public Enum PS
        PS_SOLID = 0
        PS_DASH = 1
        PS_DOT = 2
        PS_DASHDOT = 3
        PS_DASHDOTDOT = 4
        PS_NULL = 5
        PS_INSIDEFRAME = 6
    End Enum

    Public Const PS_SOLID As Integer = 0

    ''' <summary>
    ''' Vertical place of an isotropic figure in its box (GVAlign): 0 centres it, 1 puts it at the
    ''' top (dymin), 2 at the bottom (dymax).
    ''' </summary>
    Public Enum GeometricVectorConstants
        GV_VALIGN_CENTER = 0
        GV_VALIGN_TOP = 1
        GV_VALIGN_BOTTOM = 2
    End Enum

    ''' <summary>
    ''' GVAlign as the round rectangle reads it. The values are those of GeometricVectorConstants,
    ''' so that every isotropic figure stands at the same place for one GVAlign value: 0 centres
    ''' it, 1 puts it at dymin and 2 at dymax (the names follow its own Select Case).
    ''' </summary>
    Public Enum VerticalAlignConstants
        VATop = 0
        VABottom = 1
        VACenter = 2
    End Enum

    ''' <summary>Office shape types used with Shapes.AddShape.</summary>
    Public Enum MsoAutoShapeType
        msoShapeRectangle = 1
        msoShapeRoundedRectangle = 5
        msoShapeOval = 9
    End Enum

    ''' <summary>GetObjectType results.</summary>
    Public Enum GDI_OBJECT_TYPE
        OBJ_PEN = 1
        OBJ_BRUSH = 2
        OBJ_DC = 3
        OBJ_METADC = 4
        OBJ_PAL = 5
        OBJ_FONT = 6
        OBJ_BITMAP = 7
        OBJ_REGION = 8
        OBJ_METAFILE = 9
        OBJ_MEMDC = 10
        OBJ_EXTPEN = 11
        OBJ_ENHMETADC = 12
        OBJ_ENHMETAFILE = 13
        OBJ_COLORSPACE = 14
    End Enum

    ''' <summary>GDI character sets (LOGFONT.lfCharSet).</summary>
    Public Enum FontCharSetConstants
        ANSI_CHARSET = 0
        DEFAULT_CHARSET = 1
        SYMBOL_CHARSET = 2
        SHIFTJIS_CHARSET = 128
    End Enum

    ' Visual Basic 6 colour and raster-operation constants.
    Public Const vbBlack As Integer = &H0
    Public Const vbWhite As Integer = &HFFFFFF
    Public Const vbSrcCopy As Integer = &HCC0020

    ' CopyImage flags.
    Public Const LR_COPYRETURNORG As Integer = &H4
    Public Const LR_CREATEDIBSECTION As Integer = &H2000

    ''' <summary>
    ''' While set, the shadow helpers do not draw a shadow of their own. When
    ''' hRgnDropShadowGroup is also nonzero (the capture pass of a compound shape), each helper
    ''' adds the area it would have shadowed to that region instead; DropShadowHrgn then draws one
    ''' shadow for the whole group.
    ''' </summary>
    Public pubWaitForDropShadowGroup As Boolean
    Public hRgnDropShadowGroup As Integer
    ''' <summary>The font (HFONT) SetFont made for the shadow of the text being drawn.</summary>
    Public hFontDropShadow As Integer

    ''' <summary>
    ''' True when the first letter of s is a lower-case letter; the markup uses it to choose the
    ''' small form of a symbol tag ("alpha" against "ALPHA" or "Alpha").
    ''' </summary>
    Public Function IsLowerCase(ByVal s As String) As Boolean
        If String.IsNullOrEmpty(s) Then Return False
        For Each ch As Char In s
            If Char.IsLetter(ch) Then Return Char.IsLower(ch)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Gives a PowerPoint shape (late bound) the fill of a figure: solid, none, the six hatches
    ''' as patterns, the linear gradients, the rectangle and ellipse gradients, and the alpha fill
    ''' as transparency. BkColor is the second colour unless BkMode is transparent.
    ''' </summary>
    Public Sub SetPPTFillStyle(ByVal oShape As Object, ByVal FillStyle As Integer, ByVal FillColor As Integer, ByVal BkColor As Integer, ByVal BkMode As Integer, ByVal FillWidth As Single, ByVal FillAlpha As Integer)
        Const msoGradientHorizontal As Integer = 1
        Const msoGradientVertical As Integer = 2
        Const msoGradientDiagonalUp As Integer = 3
        Const msoGradientDiagonalDown As Integer = 4
        Const msoGradientFromCenter As Integer = 7
        Const msoPatternLightHorizontal As Integer = 19
        Const msoPatternLightVertical As Integer = 20
        Const msoPatternLightDownwardDiagonal As Integer = 13
        Const msoPatternLightUpwardDiagonal As Integer = 14
        Const msoPatternSmallGrid As Integer = 23
        Const msoPatternDiagonalBrick As Integer = 38
        Const msoPattern50Percent As Integer = 7
        Const msoPatternVertical As Integer = 20
        Dim back As Integer = If(BkMode = MfMake.BkModeConstants.BKM_TRANSPARENT, &HFFFFFF, BkColor)
        Dim fill As Object = oShape.Fill
        Select Case FillStyle
            Case FillStyleConstants.FSTransparent
                fill.Visible = 0
                Exit Sub
            Case FillStyleConstants.FSSolid
                fill.Visible = -1
                fill.Solid()
                fill.ForeColor.RGB = FillColor
            Case FillStyleConstants.FSHorizontal To FillStyleConstants.FSDiagonalCross, FillStyleConstants.FSGray, FillStyleConstants.FSVerticalBrick
                Dim pat As Integer
                Select Case FillStyle
                    Case FillStyleConstants.FSHorizontal : pat = msoPatternLightHorizontal
                    Case FillStyleConstants.FSVertical : pat = msoPatternLightVertical
                    Case FillStyleConstants.FSRightDiagonal : pat = msoPatternLightDownwardDiagonal
                    Case FillStyleConstants.FSLeftDiagonal : pat = msoPatternLightUpwardDiagonal
                    Case FillStyleConstants.FSCross : pat = msoPatternSmallGrid
                    Case FillStyleConstants.FSDiagonalCross : pat = msoPatternDiagonalBrick
                    Case FillStyleConstants.FSGray : pat = msoPattern50Percent
                    Case Else : pat = msoPatternVertical
                End Select
                fill.Visible = -1
                fill.Patterned(pat)
                fill.ForeColor.RGB = FillColor
                fill.BackColor.RGB = back
            Case FillStyleConstants.FSAlphaBlend
                fill.Visible = -1
                fill.Solid()
                fill.ForeColor.RGB = FillColor
                ' Mode 0 keeps one alpha in the low byte; the gradient modes are given their
                ' average alpha.
                Dim a As Integer = FillAlpha And &HFF
                If (FillAlpha And &HFF0000) <> 0 Then a = (a + ((FillAlpha And &HFF00) \ &H100)) \ 2
                fill.Transparency = CSng(1 - a / 255)
            Case Else
                Dim gs, gv As Integer
                Select Case FillStyle
                    Case FillStyleConstants.FSGradationRight : gs = msoGradientVertical : gv = 1
                    Case FillStyleConstants.FSGradationLeft : gs = msoGradientVertical : gv = 2
                    Case FillStyleConstants.FSGradationDown : gs = msoGradientHorizontal : gv = 1
                    Case FillStyleConstants.FSGradationUp : gs = msoGradientHorizontal : gv = 2
                    Case FillStyleConstants.FSGradationRightDown : gs = msoGradientDiagonalDown : gv = 1
                    Case FillStyleConstants.FSGradationLeftUp : gs = msoGradientDiagonalDown : gv = 2
                    Case FillStyleConstants.FSGradationRightUp : gs = msoGradientDiagonalUp : gv = 2
                    Case FillStyleConstants.FSGradationLeftDown : gs = msoGradientDiagonalUp : gv = 1
                    Case FillStyleConstants.FSGradationLeftRight : gs = msoGradientVertical : gv = 3
                    Case FillStyleConstants.FSGradationUpDown : gs = msoGradientHorizontal : gv = 3
                    Case Else : gs = msoGradientFromCenter : gv = 2
                End Select
                fill.Visible = -1
                fill.ForeColor.RGB = FillColor
                fill.BackColor.RGB = back
                fill.TwoColorGradient(gs, gv)
        End Select
    End Sub

End Module
