' A dialog for choosing the arrow heads of a line. Two owner-drawn combo boxes pick the head at
' each end, a check box switches shapes between their plain and "2" variants, and spin text boxes
' set length, angle, rotation and arrow line width. Both ends are packed into one integer: the
' first end is Value Mod 100 and the second is Value \ 100. Each selection handler rebuilds that
' integer and repaints PictureBox1, whose Paint handler draws a sample line and, when chkImmediate
' is checked, copies the settings onto the selected figures. A timer takes mouse capture while the
' cursor is outside the window, so a click elsewhere hides the form.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Public Class frmArrow
    Public Centered As Boolean
    ''' <summary>
    ''' Line width given to the sample figure drawn in PictureBox1_Paint.
    ''' </summary>
    Public LineWidth As Single
    ''' <summary>
    ''' Pen setting copied to the sample figure in PictureBox1_Paint.
    ''' </summary>
    Friend GeometricPen As GeometricPenConstants
    Private m_Length As Single
    Private m_Angle As Single
    Private m_ArrowLineWidth As Single
    Private m_Rotation As Single
    ''' <summary>
    ''' Packed style for both ends: the ComboBox1 end plus 100 times the ComboBox2 end, read back
    ''' with Mod 100 and \ 100.
    ''' </summary>
    Private m_ArrowStyle As MfMake.ArrowStyleConstants
    ''' <summary>
    ''' Set only while the ArrowStyle setter changes chkVersion, so chkVersion_CheckedChanged does
    ''' not convert the value that was just stored.
    ''' </summary>
    Private bInternal As Boolean

    ''' <summary>
    ''' True while this form holds mouse capture. It ensures ReleaseCapture is called once, and it
    ''' tells frmArrow_MouseDown that a click came from outside the window.
    ''' </summary>
    Private bCapture As Boolean

    ''' <summary>
    ''' GetCursorPos and GetWindowRect are declared with a ByRef Integer and are passed the first
    ''' element of an Integer array. The code then reads the array as x, y and as left, top, right,
    ''' bottom in screen coordinates.
    ''' </summary>
    Private Declare Sub GetCursorPos Lib "user32" (ByRef lpPos As Integer)
    Private Declare Sub GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As Integer)
    Private Declare Function PtInRect Lib "user32" (ByRef lpRect As Integer, ByVal x As Integer, ByVal y As Integer) As Integer
    Private Declare Function SetCapture Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function ReleaseCapture Lib "user32" () As Integer
    Private Declare Function DeleteMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal nFlag As Integer) As Integer
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As Integer, ByVal bRevert As Integer) As Integer

    ''' <summary>
    ''' The setter updates txtLength and the field together; edits made in the text box flow back
    ''' through txtLength_SpinTextChanged.
    ''' </summary>
    Public Property Length() As Single
        Get
            Length = m_Length
        End Get
        Set(ByVal Value As Single)
            txtLength.Text = CStr(Value)
            m_Length = Value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Length, paired with txtAngle and txtAngle_SpinTextChanged.
    ''' </summary>
    Public Property Angle() As Single
        Get
            Angle = m_Angle
        End Get
        Set(ByVal Value As Single)
            txtAngle.Text = CStr(Value)
            m_Angle = Value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Length, paired with txtRotation and txtRotation_SpinTextChanged.
    ''' </summary>
    Public Property Rotation() As Single
        Get
            Rotation = m_Rotation
        End Get
        Set(ByVal Value As Single)
            txtRotation.Text = CStr(Value)
            m_Rotation = Value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Length, paired with txtArrowLineWidth and its SpinTextChanged handler.
    ''' </summary>
    Public Property ArrowLineWidth() As Single
        Get
            ArrowLineWidth = m_ArrowLineWidth
        End Get
        Set(ByVal Value As Single)
            txtArrowLineWidth.Text = CStr(Value)
            m_ArrowLineWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter splits the packed value into two combo selections and sets chkVersion when either
    ''' end is a "2" variant. Plain and "2" variants of the same shape share one list index.
    ''' </summary>
    Public Property ArrowStyle() As Integer
        Get
            ArrowStyle = m_ArrowStyle
        End Get
        Set(ByVal Value As Integer)
            ' Becomes 1 if either end matched a "2" variant; it drives chkVersion at the end of
            ' the setter.
            Dim bVersion As Integer

            With ComboBox1
                ' First end. For example, 1203 Mod 100 = 3, which is then looked up among the
                ' style constants.
                Select Case Value Mod 100

                    Case MfMake.ArrowStyleConstants.ARROW_LINE
                        .SelectedIndex = 1

                    Case MfMake.ArrowStyleConstants.ARROW_TRIANGLE
                        .SelectedIndex = 2

                    Case MfMake.ArrowStyleConstants.ARROW_TRIANGLE2
                        .SelectedIndex = 2
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SHARP
                        .SelectedIndex = 3

                    Case MfMake.ArrowStyleConstants.ARROW_SHARP2
                        .SelectedIndex = 3
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_CIRCLE
                        .SelectedIndex = 4

                    Case MfMake.ArrowStyleConstants.ARROW_CIRCLE2
                        .SelectedIndex = 4
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE
                        .SelectedIndex = 5

                    Case MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE2
                        .SelectedIndex = 5
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_STOP
                        .SelectedIndex = 6

                    Case MfMake.ArrowStyleConstants.ARROW_SMALLRMBS
                        .SelectedIndex = 7

                    Case MfMake.ArrowStyleConstants.ARROW_SMALLRMBS2
                        .SelectedIndex = 7
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_RMBS
                        .SelectedIndex = 8

                    Case MfMake.ArrowStyleConstants.ARROW_RMBS2
                        .SelectedIndex = 8
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMILINE_A
                        .SelectedIndex = 9

                    Case MfMake.ArrowStyleConstants.ARROW_SEMILINE_B
                        .SelectedIndex = 10

                    Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A
                        .SelectedIndex = 11

                    Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A2
                        .SelectedIndex = 11
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B
                        .SelectedIndex = 12

                    Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
                        .SelectedIndex = 12
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A
                        .SelectedIndex = 13

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A2
                        .SelectedIndex = 13
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B
                        .SelectedIndex = 14

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B2
                        .SelectedIndex = 14
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISTOP_A
                        .SelectedIndex = 15

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISTOP_B
                        .SelectedIndex = 16

                    ' ARROW_NONE and any value not listed select the first entry.
                    Case Else
                        .SelectedIndex = 0
                End Select
            End With

            With ComboBox2
                ' Second end, by integer division. For example, 1203 \ 100 = 12.
                Select Case Value \ 100
                    Case MfMake.ArrowStyleConstants.ARROW_LINE
                        .SelectedIndex = 1

                    Case MfMake.ArrowStyleConstants.ARROW_TRIANGLE
                        .SelectedIndex = 2

                    Case MfMake.ArrowStyleConstants.ARROW_TRIANGLE2
                        .SelectedIndex = 2
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SHARP
                        .SelectedIndex = 3

                    Case MfMake.ArrowStyleConstants.ARROW_SHARP2
                        .SelectedIndex = 3
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_CIRCLE
                        .SelectedIndex = 4

                    Case MfMake.ArrowStyleConstants.ARROW_CIRCLE2
                        .SelectedIndex = 4
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE
                        .SelectedIndex = 5

                    Case MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE2
                        .SelectedIndex = 5
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_STOP
                        .SelectedIndex = 6

                    Case MfMake.ArrowStyleConstants.ARROW_SMALLRMBS
                        .SelectedIndex = 7

                    Case MfMake.ArrowStyleConstants.ARROW_SMALLRMBS2
                        .SelectedIndex = 7
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_RMBS
                        .SelectedIndex = 8

                    Case MfMake.ArrowStyleConstants.ARROW_RMBS2
                        .SelectedIndex = 8
                        bVersion = 1

                    ' In this list the A and B forms of the semi styles are swapped relative to
                    ' ComboBox1. The order matches ComboBox2_SelectedIndexChanged, so index 9
                    ' means SEMILINE_B on this end.
                    Case MfMake.ArrowStyleConstants.ARROW_SEMILINE_B
                        .SelectedIndex = 9

                    Case MfMake.ArrowStyleConstants.ARROW_SEMILINE_A
                        .SelectedIndex = 10

                    Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B
                        .SelectedIndex = 11

                    Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
                        .SelectedIndex = 11
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A
                        .SelectedIndex = 12

                    Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A2
                        .SelectedIndex = 12
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B
                        .SelectedIndex = 13

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B2
                        .SelectedIndex = 13
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A
                        .SelectedIndex = 14

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A2
                        .SelectedIndex = 14
                        bVersion = 1

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISTOP_B
                        .SelectedIndex = 15

                    Case MfMake.ArrowStyleConstants.ARROW_SEMISTOP_A
                        .SelectedIndex = 16

                    ' As for ComboBox1, an unlisted value selects entry 0.
                    Case Else
                        .SelectedIndex = 0

                End Select
            End With

            ' This must come after the combo assignments. Changing SelectedIndex fires the
            ' SelectedIndexChanged handlers, which rebuild m_ArrowStyle from the old value and the
            ' old check box state; this line overwrites what they computed.
            m_ArrowStyle = Value
            ' Guards the CheckedChanged handler so it does not convert m_ArrowStyle a second time.
            bInternal = True
            chkVersion.Checked = (bVersion = 1)
            bInternal = False

        End Set
    End Property

    ''' <summary>
    ''' Owner-draws each entry of the first-end list as an image. Index order must match the mapping
    ''' in ComboBox1_SelectedIndexChanged and the ArrowStyle setter.
    ''' </summary>
    Private Sub ComboBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBox1.DrawItem
        Dim lTop As Integer
        lTop = e.Bounds.Top
        ' Clears the item bounds with the window colour before DrawButtonImage paints the picture
        ' for this index.
        e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
        Select Case e.Index
            Case 0
                DrawButtonImage(e, My.Resources.ARF_NONE, Color.White)
            Case 1
                DrawButtonImage(e, My.Resources.ARF_LINE, Color.White)
            Case 2
                DrawButtonImage(e, My.Resources.ARF_TRIANGLE, Color.White)
            Case 3
                DrawButtonImage(e, My.Resources.ARF_SHARP, Color.White)
            Case 4
                DrawButtonImage(e, My.Resources.ARF_SMCIRCLE, Color.White)
            Case 5
                DrawButtonImage(e, My.Resources.ARF_CIRCLE, Color.White)
            Case 6
                DrawButtonImage(e, My.Resources.ARF_STOP, Color.White)
            Case 7
                DrawButtonImage(e, My.Resources.ARF_SMALLRMBS, Color.White)
            Case 8
                DrawButtonImage(e, My.Resources.ARF_RMBS, Color.White)
            Case 9
                DrawButtonImage(e, My.Resources.ARF_SEMILINE_A, Color.White)
            Case 10
                DrawButtonImage(e, My.Resources.ARF_SEMILINE_B, Color.White)
            Case 11
                DrawButtonImage(e, My.Resources.ARF_SEMITRIANGLE_A, Color.White)
            Case 12
                DrawButtonImage(e, My.Resources.ARF_SEMITRIANGLE_B, Color.White)
            Case 13
                DrawButtonImage(e, My.Resources.ARF_SEMISHARP_A, Color.White)
            Case 14
                DrawButtonImage(e, My.Resources.ARF_SEMISHARP_B, Color.White)
            Case 15
                DrawButtonImage(e, My.Resources.ARF_SEMISTOP_A, Color.White)
            Case 16
                DrawButtonImage(e, My.Resources.ARF_SEMISTOP_B, Color.White)

        End Select

    End Sub

    ''' <summary>
    ''' While the list is open, the timer is stopped and capture is released. Otherwise a click
    ''' inside the drop-down could reach frmArrow_MouseDown and hide the form.
    ''' </summary>
    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        Timer1.Enabled = False
        If bCapture = True Then
            ReleaseCapture()
            bCapture = False
        End If
    End Sub

    ''' <summary>
    ''' Resumes the cursor polling that was stopped when the list opened.
    ''' </summary>
    Private Sub ComboBox1_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDownClosed
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the packed style from the new first-end index, keeping the second end from the
    ''' stored value.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim s1, s2 As MfMake.ArrowStyleConstants
        Select Case ComboBox1.SelectedIndex
            Case 0
                s1 = MfMake.ArrowStyleConstants.ARROW_NONE
            Case 1
                s1 = MfMake.ArrowStyleConstants.ARROW_LINE
            Case 2
                s1 = MfMake.ArrowStyleConstants.ARROW_TRIANGLE
            Case 3
                s1 = MfMake.ArrowStyleConstants.ARROW_SHARP
            Case 4
                s1 = MfMake.ArrowStyleConstants.ARROW_CIRCLE
            Case 5
                s1 = MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE
            Case 6
                s1 = MfMake.ArrowStyleConstants.ARROW_STOP
            Case 7
                s1 = MfMake.ArrowStyleConstants.ARROW_SMALLRMBS
            Case 8
                s1 = MfMake.ArrowStyleConstants.ARROW_RMBS
            Case 9
                s1 = MfMake.ArrowStyleConstants.ARROW_SEMILINE_A
            Case 10
                s1 = MfMake.ArrowStyleConstants.ARROW_SEMILINE_B
            Case 11
                s1 = MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A
            Case 12
                s1 = MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B
            Case 13
                s1 = MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A
            Case 14
                s1 = MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B
            Case 15
                s1 = MfMake.ArrowStyleConstants.ARROW_SEMISTOP_A
            Case 16
                s1 = MfMake.ArrowStyleConstants.ARROW_SEMISTOP_B

        End Select

        ' The second end is kept from the current packed value.
        s2 = m_ArrowStyle \ 100
        ' Both ends are forced into the variant family chosen by chkVersion. For example, with the
        ' box unchecked, a TRIANGLE2 second end becomes TRIANGLE.
        If chkVersion.Checked Then
            s1 = Arrow1to2(s1)
            s2 = Arrow1to2(s2)
        Else
            s1 = Arrow2to1(s1)
            s2 = Arrow2to1(s2)
        End If
        ' Repacks the value. For example, s1 = 3 and s2 = 12 give 3 + 1200 = 1203.
        m_ArrowStyle = CInt(s1) + 100 * CInt(s2)
        PictureBox1.Refresh()
        ' The Visible test keeps changes made before the form is shown, such as those from the
        ' ArrowStyle setter, from starting the timer.
        If Me.Visible Then Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Owner-draws the second-end list with its own image set, in the order used by
    ''' ComboBox2_SelectedIndexChanged.
    ''' </summary>
    Private Sub ComboBox2_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBox2.DrawItem
        Dim lTop As Integer
        lTop = e.Bounds.Top
        e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
        Select Case e.Index
            Case 0
                DrawButtonImage(e, My.Resources.AR_NONE, Color.White)
            Case 1
                DrawButtonImage(e, My.Resources.AR_LINE, Color.White)
            Case 2
                DrawButtonImage(e, My.Resources.AR_TRIANGLE, Color.White)
            Case 3
                DrawButtonImage(e, My.Resources.AR_SHARP, Color.White)
            Case 4
                DrawButtonImage(e, My.Resources.AR_SMCIRCLE, Color.White)
            Case 5
                DrawButtonImage(e, My.Resources.AR_CIRCLE, Color.White)
            Case 6
                DrawButtonImage(e, My.Resources.AR_STOP, Color.White)
            Case 7
                DrawButtonImage(e, My.Resources.AR_SMALLRMBS, Color.White)
            Case 8
                DrawButtonImage(e, My.Resources.AR_RMBS, Color.White)
            Case 9
                DrawButtonImage(e, My.Resources.AR_SEMILINE_A, Color.White)
            Case 10
                DrawButtonImage(e, My.Resources.AR_SEMILINE_B, Color.White)
            Case 11
                DrawButtonImage(e, My.Resources.AR_SEMITRIANGLE_A, Color.White)
            Case 12
                DrawButtonImage(e, My.Resources.AR_SEMITRIANGLE_B, Color.White)
            Case 13
                DrawButtonImage(e, My.Resources.AR_SEMISHARP_A, Color.White)
            Case 14
                DrawButtonImage(e, My.Resources.AR_SEMISHARP_B, Color.White)
            Case 15
                DrawButtonImage(e, My.Resources.AR_SEMISTOP_A, Color.White)
            Case 16
                DrawButtonImage(e, My.Resources.AR_SEMISTOP_B, Color.White)
        End Select
    End Sub


    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' Any error raised while showing help is ignored.
        On Error Resume Next
        ShowHelp(0, "arrow")
    End Sub

    ''' <summary>
    ''' Same as ComboBox1_DropDown: stop polling and drop capture while the list is open.
    ''' </summary>
    Private Sub ComboBox2_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDown
        Timer1.Enabled = False
        If bCapture = True Then
            ReleaseCapture()
            bCapture = False
        End If
    End Sub


    Private Sub ComboBox2_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDownClosed
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Mirror of ComboBox1_SelectedIndexChanged. It keeps the first end and takes the second end
    ''' from this list, with A and B swapped for the semi styles.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

        Dim s1, s2 As MfMake.ArrowStyleConstants

        ' The first end is kept from the current packed value.
        s1 = m_ArrowStyle Mod 100
        Select Case ComboBox2.SelectedIndex
            Case 0
                s2 = MfMake.ArrowStyleConstants.ARROW_NONE
            Case 1
                s2 = MfMake.ArrowStyleConstants.ARROW_LINE
            Case 2
                s2 = MfMake.ArrowStyleConstants.ARROW_TRIANGLE
            Case 3
                s2 = MfMake.ArrowStyleConstants.ARROW_SHARP
            Case 4
                s2 = MfMake.ArrowStyleConstants.ARROW_CIRCLE
            Case 5
                s2 = MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE
            Case 6
                s2 = MfMake.ArrowStyleConstants.ARROW_STOP
            Case 7
                s2 = MfMake.ArrowStyleConstants.ARROW_SMALLRMBS
            Case 8
                s2 = MfMake.ArrowStyleConstants.ARROW_RMBS
            Case 9
                s2 = MfMake.ArrowStyleConstants.ARROW_SEMILINE_B
            Case 10
                s2 = MfMake.ArrowStyleConstants.ARROW_SEMILINE_A
            Case 11
                s2 = MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B
            Case 12
                s2 = MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A
            Case 13
                s2 = MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B
            Case 14
                s2 = MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A
            Case 15
                s2 = MfMake.ArrowStyleConstants.ARROW_SEMISTOP_B
            Case 16
                s2 = MfMake.ArrowStyleConstants.ARROW_SEMISTOP_A
        End Select
        ' Same variant normalisation as for ComboBox1, applied to both ends.
        If chkVersion.Checked Then
            s1 = Arrow1to2(s1)
            s2 = Arrow1to2(s2)
        Else
            s1 = Arrow2to1(s1)
            s2 = Arrow2to1(s2)
        End If
        m_ArrowStyle = CInt(s1) + 100 * CInt(s2)

        PictureBox1.Refresh()
        If Me.Visible Then Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Draws a sample horizontal line with the current arrow settings. When chkImmediate is
    ''' checked, it also copies those settings onto the selected line-like figures, so each repaint
    ''' also updates the selection.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim h As Integer, w As Integer
        Dim fig As MfMake

        ' Resets shared render settings so the sample is drawn to the screen at unit scale.
        pubRenderScaling = 1
        pubRenderMetafile = False
        w = PictureBox1.ClientSize.Width
        h = PictureBox1.ClientSize.Height
        fig = New MfMake
        fig.FigType = FigTypeConstants.FIG_LINE
        fig.LineWidth = LineWidth
        fig.GeometricPen = GeometricPen
        fig.LineColor = 0
        fig.LineStyle = LineStyleConstants.Solid
        fig.FillColor = &HFFFFFF
        fig.FillStyle = FillStyleConstants.FSSolid
        ' The sample line runs 20 pixels in from each side at mid-height. For example, a 200 by 50
        ' client area gives (20, 25) to (180, 25).
        fig.AddData(20, h * 0.5)
        fig.AddData(w - 20, h * 0.5)
        ' Point calculation happens before the arrow properties are assigned.
        fig.CalcPoints(False)
        fig.ArrowStyle = ArrowStyle
        fig.ArrowLength = Length
        fig.ArrowAngle = Angle
        fig.ArrowLineWidth = ArrowLineWidth
        fig.ArrowRotation = Rotation

        ' Rendering goes through a raw device context taken from the Graphics object. ReleaseHdc
        ' must follow before the Graphics object is used again.
        fig.Render(e.Graphics.GetHdc.ToInt32, Nothing, Nothing, Nothing, False)
        e.Graphics.ReleaseHdc()

        If chkImmediate.Checked Then
            Try
                Dim s As MfMake.ArrowStyleConstants
                ' Reuses fig to walk the figures of the current page, acting only on those that
                ' are group-selected.
                For Each fig In MfCollection(MfPage)
                    If fig.GroupSelected() Then
                        Select Case fig.FigType
                            ' Only these figure types take arrow settings; other selected figures
                            ' are left unchanged.
                            Case FigTypeConstants.FIG_LINE,
                                 FigTypeConstants.FIG_CURVE,
                                 FigTypeConstants.FIG_FUNC1,
                                 FigTypeConstants.FIG_FUNC2
                                ' The previous style is kept so the code can tell when a figure
                                ' without arrows gains one.
                                s = fig.ArrowStyle
                                fig.ArrowStyle = CType(ArrowStyle, MfMake.ArrowStyleConstants)
                                ' Removing the arrows also zeroes the four arrow parameters.
                                If fig.ArrowStyle = 0 Then
                                    fig.ArrowLength = 0
                                    fig.ArrowAngle = 0
                                    fig.ArrowLineWidth = 0
                                    fig.ArrowRotation = 0
                                ElseIf s = 0 Then
                                    fig.ArrowLength = Length
                                    fig.ArrowAngle = Angle
                                    fig.ArrowLineWidth = ArrowLineWidth
                                    fig.ArrowRotation = Rotation
                                    fig.FillStyle = FillStyleConstants.FSSolid
                                    fig.FillColor = fig.LineColor
                                Else
                                    fig.ArrowLength = Length
                                    fig.ArrowAngle = Angle
                                    fig.ArrowLineWidth = ArrowLineWidth
                                    fig.ArrowRotation = Rotation
                                End If
                        End Select
                    End If
                Next
                ' Redraws the main view so the changed figures appear.
                frmMain.Redraw(False)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Val reads the leading number from the text, so "12abc" gives 12 and non-numeric text gives
    ''' 0. The preview is then repainted.
    ''' </summary>
    Private Sub txtLength_SpinTextChanged() Handles txtLength.SpinTextChanged
        m_Length = Val(txtLength.Text)
        PictureBox1.Refresh()
    End Sub

    Private Sub txtAngle_SpinTextChanged() Handles txtAngle.SpinTextChanged
        m_Angle = Val(txtAngle.Text)
        PictureBox1.Refresh()
    End Sub

    Private Sub txtRotation_SpinTextChanged() Handles txtRotation.SpinTextChanged
        m_Rotation = Val(txtRotation.Text)
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Converts both ends of the stored style to the variant family the box now shows, then
    ''' repaints. Changes made by the ArrowStyle setter are skipped through bInternal.
    ''' </summary>
    Private Sub chkVersion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVersion.CheckedChanged
        Dim s1, s2 As MfMake.ArrowStyleConstants

        If bInternal Then Exit Sub

        s1 = m_ArrowStyle Mod 100
        s2 = m_ArrowStyle \ 100
        If chkVersion.Checked Then
            s1 = Arrow1to2(s1)
            s2 = Arrow1to2(s2)
        Else
            s1 = Arrow2to1(s1)
            s2 = Arrow2to1(s2)
        End If
        m_ArrowStyle = CInt(s1) + 100 * CInt(s2)
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Cursor polling runs only while the form is active.
    ''' </summary>
    Private Sub frmArrow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' On deactivation, polling stops and capture is released so other windows receive mouse input
    ''' normally.
    ''' </summary>
    Private Sub frmArrow_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Timer1.Enabled = False
        If bCapture = True Then
            ReleaseCapture()
            bCapture = False
        End If
    End Sub

    Private Sub frmArrow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Removes one entry, chosen by command identifier, from this window's system menu.
        DeleteMenu(GetSystemMenu(Me.Handle.ToInt32, 0), &HF010, 0)
    End Sub

    ''' <summary>
    ''' Polls the cursor each tick. Inside the window, capture is released so the controls work
    ''' normally. Outside it, the form takes capture, so the next click anywhere is delivered to
    ''' frmArrow_MouseDown.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim p(1), rc(3) As Integer

        GetCursorPos(p(0))

        GetWindowRect(Me.Handle.ToInt32, rc(0))

        ' PtInRect returns nonzero when the point lies inside; the right and bottom edges count as
        ' outside.
        If PtInRect(rc(0), p(0), p(1)) Then
            If bCapture = True Then
                ReleaseCapture()
                bCapture = False
            End If
        Else
            If bCapture = False Then
                SetCapture(Me.Handle.ToInt32)
                bCapture = True
            End If
        End If
    End Sub

    Private Sub frmArrow_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' With capture held, a mouse-down means the user clicked outside the form, so the form
        ' hides itself.
        If bCapture Then Me.Hide()
    End Sub

    ''' <summary>
    ''' Same pattern as the other spin handlers: parse the text with Val, store it and repaint.
    ''' </summary>
    Private Sub txtArrowLineWidth_SpinTextChanged() Handles txtArrowLineWidth.SpinTextChanged
        m_ArrowLineWidth = Val(txtArrowLineWidth.Text)
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Maps a plain shape to its "2" variant. Styles that have no variant, such as ARROW_NONE,
    ''' ARROW_LINE, ARROW_STOP and the semi-line and semi-stop forms, and values already in "2" form
    ''' are returned unchanged.
    ''' </summary>
    Private Function Arrow1to2(ByVal a As MfMake.ArrowStyleConstants) As MfMake.ArrowStyleConstants
        Select Case (a)
            Case MfMake.ArrowStyleConstants.ARROW_TRIANGLE
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_TRIANGLE2
            Case MfMake.ArrowStyleConstants.ARROW_SHARP
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_SHARP2
            Case MfMake.ArrowStyleConstants.ARROW_CIRCLE
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_CIRCLE2
            Case MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE2
            Case MfMake.ArrowStyleConstants.ARROW_RMBS
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_RMBS2
            Case MfMake.ArrowStyleConstants.ARROW_SMALLRMBS
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_SMALLRMBS2
            Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A2
            Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
            Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A2
            Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B
                Arrow1to2 = MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B2
            Case Else
                Arrow1to2 = a
        End Select
    End Function

    ''' <summary>
    ''' Inverse of Arrow1to2: maps "2" variants back to the plain shape and returns any other value
    ''' unchanged.
    ''' </summary>
    Private Function Arrow2to1(ByVal a As MfMake.ArrowStyleConstants) As MfMake.ArrowStyleConstants
        Select Case (a)
            Case MfMake.ArrowStyleConstants.ARROW_TRIANGLE2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_TRIANGLE
            Case MfMake.ArrowStyleConstants.ARROW_SHARP2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_SHARP
            Case MfMake.ArrowStyleConstants.ARROW_CIRCLE2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_CIRCLE
            Case MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_SMALLCIRCLE
            Case MfMake.ArrowStyleConstants.ARROW_RMBS2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_RMBS
            Case MfMake.ArrowStyleConstants.ARROW_SMALLRMBS2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_SMALLRMBS
            Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_A
            Case MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_SEMITRIANGLE_B
            Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_SEMISHARP_A
            Case MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B2
                Arrow2to1 = MfMake.ArrowStyleConstants.ARROW_SEMISHARP_B
            Case Else
                Arrow2to1 = a
        End Select
    End Function

    ''' <summary>
    ''' Turning the box on repaints the preview, and that Paint pass applies the current settings to
    ''' the selection at once.
    ''' </summary>
    Private Sub chkImmediate_CheckedChanged(sender As Object, e As EventArgs) Handles chkImmediate.CheckedChanged
        If chkImmediate.Checked Then
            PictureBox1.Refresh()
        End If
    End Sub
End Class
