' Stand-in for the COM host "PowerPoint.Application" (Microsoft PowerPoint), which the export to
' PowerPoint (frmMain.PowerPointExportAndObjectNames DoMenuPowerPoint,
' modMain.RegressionAndCirclePoints GetPresentation, used by frmMain.SaveBitmapFiles,
' frmMain.SaveMetafileFiles and the shapes' drawing code with outPPTSlide) creates late-bound.
' There is no COM here: CreateObject finds this class by its ProgId. It is a plain stand-in,
' no presentation program:
' it keeps the slides and shapes the export makes as plain objects in memory (one open
' presentation, 960 x 540 points), with only the members the program calls.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices

Namespace ComHosts

    <ProgId("PowerPoint.Application")>
    Public Class PowerPointApplication

        ' PowerPoint runs once on a machine: every CreateObject gets the same application with
        ' its one open presentation, so the export has somewhere to go.
        Private Shared m_Presentation As New PptPresentation()

        Public ReadOnly Property ActivePresentation As PptPresentation
            Get
                If m_Presentation Is Nothing Then
                    Throw New COMException("No presentation is open.")
                End If
                Return m_Presentation
            End Get
        End Property

        ' Called when no presentation was found; the stand-in lets go of its presentation.
        Public Sub Close()
            m_Presentation = Nothing
        End Sub

    End Class

    Public Class PptPresentation
        Private ReadOnly m_Slides As New PptSlides()
        Private ReadOnly m_SlideMaster As New PptSlideMaster()

        Public ReadOnly Property Slides As PptSlides
            Get
                Return m_Slides
            End Get
        End Property

        Public ReadOnly Property SlideMaster As PptSlideMaster
            Get
                Return m_SlideMaster
            End Get
        End Property
    End Class

    ' Slide size in points (16:9).
    Public Class PptSlideMaster
        Public ReadOnly Property Width As Single
            Get
                ' The slide size is fixed at 960 x 540 points in this stub; in PowerPoint the
                ' slide master's width and height follow the presentation's slide size, which the
                ' user can change.
                Return 960.0F
            End Get
        End Property

        Public ReadOnly Property Height As Single
            Get
                Return 540.0F
            End Get
        End Property
    End Class

    Public Class PptSlides
        Private ReadOnly m_Items As New List(Of PptSlide)()

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        ' Index is 1-based; Layout 12 is the blank layout.
        Public Function Add(ByVal Index As Integer, ByVal Layout As Integer) As PptSlide
            Dim s As New PptSlide(Layout)
            ' An index below 1 or past the end is moved to the nearest end of the list in this
            ' stub, where PowerPoint raises an error for an out-of-range slide index.
            If Index < 1 Then Index = 1
            If Index > m_Items.Count + 1 Then Index = m_Items.Count + 1
            m_Items.Insert(Index - 1, s)
            Return s
        End Function
    End Class

    Public Class PptSlide
        Private ReadOnly m_Layout As Integer
        Private ReadOnly m_Shapes As New PptShapes()

        Friend Sub New(ByVal layout As Integer)
            m_Layout = layout
        End Sub

        Public ReadOnly Property Layout As Integer
            Get
                Return m_Layout
            End Get
        End Property

        Public ReadOnly Property Shapes As PptShapes
            Get
                Return m_Shapes
            End Get
        End Property
    End Class

    Public Class PptShapes
        Private ReadOnly m_Items As New List(Of PptShape)()

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Private Function Append(ByVal s As PptShape) As PptShape
            m_Items.Add(s)
            Return s
        End Function

        ' An autoshape (1 rectangle, 5 rounded rectangle, 9 oval ...).
        Public Function AddShape(ByVal [Type] As Integer, ByVal Left As Single, ByVal Top As Single,
                                 ByVal Width As Single, ByVal Height As Single) As PptShape
            Return Append(New PptShape("AutoShape", [Type], Left, Top, Width, Height))
        End Function

        Public Function AddLine(ByVal BeginX As Single, ByVal BeginY As Single,
                                ByVal EndX As Single, ByVal EndY As Single) As PptShape
            Dim s As New PptShape("Line", 0, Math.Min(BeginX, EndX), Math.Min(BeginY, EndY),
                                  Math.Abs(EndX - BeginX), Math.Abs(EndY - BeginY))
            s.SetPoints(New Single(,) {{BeginX, BeginY}, {EndX, EndY}})
            Return Append(s)
        End Function

        ' SafeArrayOfPoints is an n x 2 array of x, y.
        Public Function AddPolyline(ByVal SafeArrayOfPoints As Single(,)) As PptShape
            Dim n As Integer = SafeArrayOfPoints.GetLength(0)
            Dim x0 As Single = Single.MaxValue, y0 As Single = Single.MaxValue
            Dim x1 As Single = Single.MinValue, y1 As Single = Single.MinValue
            For i As Integer = 0 To n - 1
                x0 = Math.Min(x0, SafeArrayOfPoints(i, 0))
                x1 = Math.Max(x1, SafeArrayOfPoints(i, 0))
                y0 = Math.Min(y0, SafeArrayOfPoints(i, 1))
                y1 = Math.Max(y1, SafeArrayOfPoints(i, 1))
            Next
            If n = 0 Then
                x0 = 0 : y0 = 0 : x1 = 0 : y1 = 0
            End If
            Dim s As New PptShape("Freeform", 0, x0, y0, x1 - x0, y1 - y0)
            s.SetPoints(CType(SafeArrayOfPoints.Clone(), Single(,)))
            Return Append(s)
        End Function

        Public Function AddLabel(ByVal Orientation As Integer, ByVal Left As Single, ByVal Top As Single,
                                 ByVal Width As Single, ByVal Height As Single) As PptShape
            ' Orientation is ignored in this stub, so every label holds plain horizontal text; in
            ' PowerPoint the argument sets the text direction of the new label.
            Return Append(New PptShape("TextBox", 0, Left, Top, Width, Height))
        End Function

        ' Width and Height -1 take the picture's own size in points.
        Public Function AddPicture(ByVal FileName As String, ByVal LinkToFile As Integer, ByVal SaveWithDocument As Integer,
                                   ByVal Left As Single, ByVal Top As Single,
                                   Optional ByVal Width As Single = -1, Optional ByVal Height As Single = -1) As PptShape
            If Not File.Exists(FileName) Then Throw New FileNotFoundException("Picture not found", FileName)
            Dim w As Single = 100, h As Single = 100
            ' A file that exists but cannot be read as a picture still gives a 100 x 100 point
            ' shape here, where PowerPoint raises an error and adds no shape.
            Try
                Using img As Image = Image.FromFile(FileName)
                    Dim rx As Single = If(img.HorizontalResolution > 0, img.HorizontalResolution, 96.0F)
                    Dim ry As Single = If(img.VerticalResolution > 0, img.VerticalResolution, 96.0F)
                    w = img.Width * 72.0F / rx
                    h = img.Height * 72.0F / ry
                End Using
            Catch ex As Exception
                ' A picture that cannot be read keeps the default size.
            End Try
            If Width >= 0 Then w = Width
            If Height >= 0 Then h = Height
            Dim s As New PptShape("Picture", 0, Left, Top, w, h)
            ' Embedded: the shape keeps the bytes, so the caller may delete the file.
            If SaveWithDocument <> 0 Then s.SetPicture(File.ReadAllBytes(FileName))
            Return Append(s)
        End Function

        ' Index: one 1-based index or an array of them.
        Public Function Range(ByVal Index As Object) As PptShapeRange
            Dim picked As New List(Of PptShape)()
            Dim arr As Array = TryCast(Index, Array)
            If arr Is Nothing Then
                picked.Add(m_Items(Convert.ToInt32(Index) - 1))
            Else
                For Each o As Object In arr
                    picked.Add(m_Items(Convert.ToInt32(o) - 1))
                Next
            End If
            Return New PptShapeRange(Me, picked)
        End Function

        ' Replaces the shapes by one group shape at the end, as PowerPoint does.
        Friend Function GroupShapes(ByVal members As List(Of PptShape)) As PptShape
            Dim x0 As Single = Single.MaxValue, y0 As Single = Single.MaxValue
            Dim x1 As Single = Single.MinValue, y1 As Single = Single.MinValue
            For Each s As PptShape In members
                m_Items.Remove(s)
                x0 = Math.Min(x0, s.Left)
                y0 = Math.Min(y0, s.Top)
                x1 = Math.Max(x1, s.Left + s.Width)
                y1 = Math.Max(y1, s.Top + s.Height)
            Next
            Dim g As New PptShape("Group", 0, x0, y0, x1 - x0, y1 - y0)
            g.SetGroupItems(members)
            Return Append(g)
        End Function
    End Class

    Public Class PptShapeRange
        Private ReadOnly m_Owner As PptShapes
        Private ReadOnly m_Items As List(Of PptShape)

        Friend Sub New(ByVal owner As PptShapes, ByVal items As List(Of PptShape))
            m_Owner = owner
            m_Items = items
        End Sub

        Public Function Group() As PptShape
            Return m_Owner.GroupShapes(m_Items)
        End Function
    End Class

    Public Class PptShape
        Private ReadOnly m_Kind As String
        Private ReadOnly m_AutoShapeType As Integer
        Private m_Left, m_Top, m_Width, m_Height As Single
        Private m_Rotation As Single
        Private m_LockAspectRatio As Integer
        Private ReadOnly m_Adjustments As New PptAdjustments()
        Private ReadOnly m_Line As New PptLineFormat()
        Private ReadOnly m_Fill As New PptFillFormat()
        Private ReadOnly m_TextFrame As PptTextFrame
        Private ReadOnly m_PictureFormat As New PptPictureFormat()
        Private m_Points As Single(,)
        Private m_Picture As Byte()
        Private m_GroupItems As List(Of PptShape)
        Private m_HorizontalFlip, m_VerticalFlip As Boolean

        Friend Sub New(ByVal kind As String, ByVal autoShapeType As Integer,
                       ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
            m_Kind = kind
            m_AutoShapeType = autoShapeType
            m_Left = left
            m_Top = top
            m_Width = width
            m_Height = height
            m_TextFrame = New PptTextFrame(Me)
        End Sub

        Friend Sub SetPoints(ByVal p As Single(,))
            m_Points = p
        End Sub

        Friend Sub SetPicture(ByVal bytes As Byte())
            m_Picture = bytes
        End Sub

        Friend Sub SetGroupItems(ByVal items As List(Of PptShape))
            m_GroupItems = New List(Of PptShape)(items)
        End Sub

        ' "AutoShape", "Line", "Freeform", "TextBox", "Picture" or "Group".
        Public ReadOnly Property Kind As String
            Get
                Return m_Kind
            End Get
        End Property

        Public ReadOnly Property AutoShapeType As Integer
            Get
                Return m_AutoShapeType
            End Get
        End Property

        Public Property Left As Single
            Get
                Return m_Left
            End Get
            Set(ByVal value As Single)
                m_Left = value
            End Set
        End Property

        Public Property Top As Single
            Get
                Return m_Top
            End Get
            Set(ByVal value As Single)
                m_Top = value
            End Set
        End Property

        ' With the aspect ratio locked, setting one side scales the other.
        Public Property Width As Single
            Get
                Return m_Width
            End Get
            Set(ByVal value As Single)
                If m_LockAspectRatio <> 0 AndAlso m_Width > 0 Then m_Height = m_Height * value / m_Width
                m_Width = value
            End Set
        End Property

        Public Property Height As Single
            Get
                Return m_Height
            End Get
            Set(ByVal value As Single)
                If m_LockAspectRatio <> 0 AndAlso m_Height > 0 Then m_Width = m_Width * value / m_Height
                m_Height = value
            End Set
        End Property

        Public Property Rotation As Single
            Get
                Return m_Rotation
            End Get
            Set(ByVal value As Single)
                m_Rotation = value
            End Set
        End Property

        ' MsoTriState: -1 true, 0 false.
        Public Property LockAspectRatio As Integer
            Get
                Return m_LockAspectRatio
            End Get
            Set(ByVal value As Integer)
                m_LockAspectRatio = value
            End Set
        End Property

        Public ReadOnly Property Adjustments As PptAdjustments
            Get
                Return m_Adjustments
            End Get
        End Property

        Public ReadOnly Property Line As PptLineFormat
            Get
                Return m_Line
            End Get
        End Property

        Public ReadOnly Property Fill As PptFillFormat
            Get
                Return m_Fill
            End Get
        End Property

        Public ReadOnly Property TextFrame As PptTextFrame
            Get
                Return m_TextFrame
            End Get
        End Property

        Public ReadOnly Property PictureFormat As PptPictureFormat
            Get
                Return m_PictureFormat
            End Get
        End Property

        ' MsoFlipCmd: 0 horizontal, 1 vertical; flipping twice undoes it.
        Public Sub Flip(ByVal FlipCmd As Integer)
            If FlipCmd = 0 Then
                m_HorizontalFlip = Not m_HorizontalFlip
            Else
                m_VerticalFlip = Not m_VerticalFlip
            End If
        End Sub
    End Class

    ' Shape.Adjustments(i), 1-based, as the autoshapes' handles.
    Public Class PptAdjustments
        Private ReadOnly m_Values As New Dictionary(Of Integer, Single)()

        Default Public Property Item(ByVal Index As Integer) As Single
            Get
                Dim v As Single
                If m_Values.TryGetValue(Index, v) Then Return v
                Return 0
            End Get
            Set(ByVal value As Single)
                m_Values(Index) = value
            End Set
        End Property
    End Class

    ' ColorFormat: RGB is a Win32 COLORREF (red in the low byte).
    Public Class PptColorFormat
        Private m_RGB As Integer

        Public Property RGB As Integer
            Get
                Return m_RGB
            End Get
            Set(ByVal value As Integer)
                m_RGB = value
            End Set
        End Property
    End Class

    Public Class PptLineFormat
        Private m_Weight As Single = 0.75F
        Private m_DashStyle As Integer = 1
        Private m_Visible As Integer = -1
        Private ReadOnly m_ForeColor As New PptColorFormat()
        Private ReadOnly m_BackColor As New PptColorFormat()

        Public Property Weight As Single
            Get
                Return m_Weight
            End Get
            Set(ByVal value As Single)
                m_Weight = value
            End Set
        End Property

        ' MsoLineDashStyle: 1 solid, 2 square dot, 3 round dot, 4 dash ...
        Public Property DashStyle As Integer
            Get
                Return m_DashStyle
            End Get
            Set(ByVal value As Integer)
                m_DashStyle = value
            End Set
        End Property

        Public Property Visible As Integer
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Integer)
                m_Visible = value
            End Set
        End Property

        Public ReadOnly Property ForeColor As PptColorFormat
            Get
                Return m_ForeColor
            End Get
        End Property

        Public ReadOnly Property BackColor As PptColorFormat
            Get
                Return m_BackColor
            End Get
        End Property
    End Class

    Public Class PptFillFormat
        Private m_Visible As Integer = -1
        Private m_Transparency As Single
        Private m_Pattern As Integer
        Private ReadOnly m_ForeColor As New PptColorFormat()
        Private ReadOnly m_BackColor As New PptColorFormat()

        Public Property Visible As Integer
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Integer)
                m_Visible = value
            End Set
        End Property

        ' 0 opaque to 1 clear.
        Public Property Transparency As Single
            Get
                Return m_Transparency
            End Get
            Set(ByVal value As Single)
                m_Transparency = value
            End Set
        End Property

        Public ReadOnly Property ForeColor As PptColorFormat
            Get
                Return m_ForeColor
            End Get
        End Property

        Public ReadOnly Property BackColor As PptColorFormat
            Get
                Return m_BackColor
            End Get
        End Property

        ' MsoPatternType of a patterned fill; 0 for a solid fill.
        Public ReadOnly Property Pattern As Integer
            Get
                Return m_Pattern
            End Get
        End Property

        Public Sub Solid()
            m_Pattern = 0
            m_Visible = -1
        End Sub

        Public Sub Patterned(ByVal Pattern As Integer)
            m_Pattern = Pattern
            m_Visible = -1
        End Sub
    End Class

    Public Class PptPictureFormat
        Private m_TransparentBackground As Integer
        Private m_TransparencyColor As Integer

        Public Property TransparentBackground As Integer
            Get
                Return m_TransparentBackground
            End Get
            Set(ByVal value As Integer)
                m_TransparentBackground = value
            End Set
        End Property

        Public Property TransparencyColor As Integer
            Get
                Return m_TransparencyColor
            End Get
            Set(ByVal value As Integer)
                m_TransparencyColor = value
            End Set
        End Property
    End Class

    Public Class PptTextFrame
        Private ReadOnly m_Shape As PptShape
        Private m_AutoSize As Integer
        Private ReadOnly m_TextRange As PptTextRange

        Friend Sub New(ByVal shape As PptShape)
            m_Shape = shape
            m_TextRange = New PptTextRange(Me)
        End Sub

        Friend ReadOnly Property Shape As PptShape
            Get
                Return m_Shape
            End Get
        End Property

        ' PpAutoSize: 1 sizes the shape to its text.
        Public Property AutoSize As Integer
            Get
                Return m_AutoSize
            End Get
            Set(ByVal value As Integer)
                m_AutoSize = value
                Fit()
            End Set
        End Property

        Public ReadOnly Property TextRange As PptTextRange
            Get
                Return m_TextRange
            End Get
        End Property

        ' Inner margins of a text frame in points (PowerPoint's defaults).
        Friend Const MarginX As Single = 7.2F
        Friend Const MarginY As Single = 3.6F

        Friend Sub Fit()
            If m_AutoSize <> 1 Then Exit Sub
            ' The size comes from GDI+ string measurement plus fixed margins, so it only
            ' approximates the size PowerPoint's own text layout would give the shape.
            Dim sz As SizeF = m_TextRange.Measure()
            m_Shape.Width = sz.Width + 2 * MarginX
            m_Shape.Height = sz.Height + 2 * MarginY
        End Sub
    End Class

    Public Class PptTextRange
        Private ReadOnly m_Frame As PptTextFrame
        Private m_Text As String = ""
        Private ReadOnly m_Font As PptFont

        Friend Sub New(ByVal frame As PptTextFrame)
            m_Frame = frame
            m_Font = New PptFont(frame)
        End Sub

        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = If(value, "")
                m_Frame.Fit()
            End Set
        End Property

        Public ReadOnly Property Font As PptFont
            Get
                Return m_Font
            End Get
        End Property

        ' Appends the character CharNumber (a Unicode code point when Unicode is true) in FontName.
        Public Function InsertSymbol(ByVal FontName As String, ByVal CharNumber As Integer, ByVal Unicode As Integer) As PptTextRange
            ' The symbol is appended to the end of all the text here, the font name is applied to
            ' the whole range, and the whole range is returned. In PowerPoint the symbol takes the
            ' place of the range it is called on, and the returned range holds only the symbol.
            If Not String.IsNullOrEmpty(FontName) Then m_Font.Name = FontName
            If CharNumber > &HFFFF Then
                m_Text &= Char.ConvertFromUtf32(CharNumber)
            Else
                m_Text &= ChrW(CharNumber)
            End If
            m_Frame.Fit()
            Return Me
        End Function

        ' The box of the text on the slide, in points.
        Public ReadOnly Property BoundLeft As Single
            Get
                Return m_Frame.Shape.Left + PptTextFrame.MarginX
            End Get
        End Property

        Public ReadOnly Property BoundTop As Single
            Get
                Return m_Frame.Shape.Top + PptTextFrame.MarginY
            End Get
        End Property

        Public ReadOnly Property BoundWidth As Single
            Get
                Return Measure().Width
            End Get
        End Property

        Public ReadOnly Property BoundHeight As Single
            Get
                Return Measure().Height
            End Get
        End Property

        ' Measures the text in points with System.Drawing; an estimate when no font is at hand.
        Friend Function Measure() As SizeF
            Dim size As Single = If(m_Font.Size > 0, m_Font.Size, 18.0F)
            Dim t As String = If(m_Text.Length = 0, " ", m_Text)
            Try
                Dim style As FontStyle = FontStyle.Regular
                If m_Font.Bold <> 0 Then style = style Or FontStyle.Bold
                If m_Font.Italic <> 0 Then style = style Or FontStyle.Italic
                If m_Font.Underline <> 0 Then style = style Or FontStyle.Underline
                Using bmp As New Bitmap(1, 1)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.PageUnit = GraphicsUnit.Point
                        Using f As New Font(If(String.IsNullOrEmpty(m_Font.Name), "Arial", m_Font.Name), size, style, GraphicsUnit.Point)
                            Return g.MeasureString(t, f, PointF.Empty, StringFormat.GenericTypographic)
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                Return New SizeF(0.55F * size * t.Length, 1.2F * size)
            End Try
        End Function
    End Class

    Public Class PptFont
        Private ReadOnly m_Frame As PptTextFrame
        Private m_Name As String = ""
        Private m_NameFarEast As String = ""
        Private m_Size As Single = 18.0F
        Private m_Bold, m_Italic, m_Underline As Integer
        Private ReadOnly m_Color As New PptColorFormat()

        Friend Sub New(ByVal frame As PptTextFrame)
            m_Frame = frame
        End Sub

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
                m_Frame.Fit()
            End Set
        End Property

        Public Property NameFarEast As String
            Get
                Return m_NameFarEast
            End Get
            Set(ByVal value As String)
                m_NameFarEast = value
            End Set
        End Property

        Public Property Size As Single
            Get
                Return m_Size
            End Get
            Set(ByVal value As Single)
                m_Size = value
                m_Frame.Fit()
            End Set
        End Property

        ' MsoTriState: -1 (True) or 0.
        Public Property Bold As Integer
            Get
                Return m_Bold
            End Get
            Set(ByVal value As Integer)
                m_Bold = value
                m_Frame.Fit()
            End Set
        End Property

        Public Property Italic As Integer
            Get
                Return m_Italic
            End Get
            Set(ByVal value As Integer)
                m_Italic = value
                m_Frame.Fit()
            End Set
        End Property

        Public Property Underline As Integer
            Get
                Return m_Underline
            End Get
            Set(ByVal value As Integer)
                m_Underline = value
            End Set
        End Property

        Public ReadOnly Property Color As PptColorFormat
            Get
                Return m_Color
            End Get
        End Property
    End Class

End Namespace
