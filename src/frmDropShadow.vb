' Lets the user edit drop shadow settings (mode, width, distance, angle, color) and shows a live
' preview. Each change event calls UpdatePreview, which copies mReference's settings into a
' temporary MfMake, applies the current field values, and draws the shape through GDI into a
' cached bitmap. The template buttons and the preview click both end by redrawing. OK accepts the
' values unless the mode is 0.
Option Strict Off
Option Explicit On

''' <summary>
''' ドロップシャドウを設定するフォームを表すクラスです。
''' </summary>
Public Class frmDropShadow
    Public Centered As Boolean

    ''' <summary>
    ''' 規定にするオブジェクトを指定します。
    ''' </summary>
    Friend mReference As MfMake

    ''' <summary>
    ''' プレビューに使う図形名を指定します。
    ''' </summary>
    Private ThisFundType As String

    ''' <summary>
    ''' プレビューの更新を中止する場合は True に設定してください。
    ''' </summary>
    Private bPreventRefresh As Boolean


    Private Sub frmDropShadow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ThisFundType = "rect"
        bPreventRefresh = False
        UpdatePreview()

    End Sub

#Region "外観テンプレート ボタン"
    ''' <summary>
    ''' Each template sets bPreventRefresh around its five assignments, so their change events don't
    ''' redraw; one UpdatePreview then draws the final state.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        bPreventRefresh = True
        txtMode.Text = "5"
        txtWidth.Text = "5"
        txtDistance.Text = "3"
        txtAngle.Text = "315"
        colButton1.Color = 0
        bPreventRefresh = False
        UpdatePreview()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        bPreventRefresh = True
        txtMode.Text = "3"
        txtWidth.Text = "10"
        txtDistance.Text = "0"
        txtAngle.Text = "315"
        colButton1.Color = 0
        bPreventRefresh = False
        UpdatePreview()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        bPreventRefresh = True
        txtMode.Text = "-5"
        txtWidth.Text = "5"
        txtDistance.Text = "5"
        txtAngle.Text = "315"
        colButton1.Color = 0
        bPreventRefresh = False
        UpdatePreview()
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        bPreventRefresh = True
        txtMode.Text = "-3"
        txtWidth.Text = "10"
        txtDistance.Text = "0"
        txtAngle.Text = "315"
        colButton1.Color = 0
        bPreventRefresh = False
        UpdatePreview()
    End Sub
#End Region

#Region "プレビュー"
    ''' <summary>
    ''' This bitmap is created once at the picture box's size and set as its Image. Later redraws
    ''' paint into it, so it keeps its first size.
    ''' </summary>
    Private bmpPreview As Bitmap

    Private Sub UpdatePreview()
        ' Any failing statement is skipped, so an error leaves a partial or stale preview instead
        ' of raising.
        On Error Resume Next

        ' The bitmap is created before the suppression checks, so the box gets an image even when
        ' drawing is skipped.
        If bmpPreview Is Nothing Then
            With PictureBox1.ClientRectangle
                bmpPreview = New Bitmap(.Width, .Height)
            End With
            PictureBox1.Image = bmpPreview
        End If

        'プレビューの更新中ならば
        If bPreventRefresh Then Exit Sub
        If PictureBox1.Visible = False Then Exit Sub
        If mReference Is Nothing Then Exit Sub

        Dim mTemp As New MfMake

        Dim iWidth, iHeight As Integer
        With PictureBox1.ClientSize
            iWidth = .Width
            iHeight = .Height
        End With

        'テンポラリオブジェクトに、代入したいオブジェクトの設定をコピー
        mReference.CopyObject(mTemp, False, False)
        With mTemp
            ' The shape is inset 20 pixels on each side. A 200×150 box gives the corners (20,20)
            ' and (180,130).
            .SetDiagonal(20, 20, iWidth - 20, iHeight - 20, False)
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            .FundType = ThisFundType
            .CalcPoints(False)
            ' Val reads only leading numeric text, so empty or non-numeric input becomes 0.
            .DropShadowMode = CInt2(Val(txtMode.Text))
            .DropShadowWidth = CInt2(Val(txtWidth.Text))
            .DropShadowDistance = CInt2(Val(txtDistance.Text))
            .DropShadowAngle = CInt2(Val(txtAngle.Text))
            .DropShadowColor = colButton1.Color
        End With

        'プレビュー
        pubRenderMetafile = False
        pubRenderScaling = 1
        With Graphics.FromImage(bmpPreview)
            Dim d As Integer = .GetHdc.ToInt32
            Dim clrBrush2 As Integer = CreateSolidBrush(RGB(255, 255, 255))
            Dim r As Integer() = {0, 0, iWidth, iHeight}
            ' Filling the whole bitmap with white erases the previous preview. The brush is
            ' deleted right after use.
            FillRect(d, r(0), clrBrush2)
            DeleteObject(clrBrush2)
            mTemp.Render(d, Nothing, Nothing, Nothing, False)
            ' The DC is released before Dispose and Refresh so the GDI drawing is in the bitmap
            ' when it is shown.
            .ReleaseHdc()
            .Dispose()
        End With
        PictureBox1.Refresh()

    End Sub

    Private Sub txtMode_SpinTextChanged() Handles txtMode.SpinTextChanged, txtWidth.SpinTextChanged, txtDistance.SpinTextChanged, txtAngle.SpinTextChanged
        UpdatePreview()
    End Sub

    Private Sub colButton1_ColorChanged() Handles colButton1.ColorChanged
        UpdatePreview()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Select Case ThisFundType
            Case "rect"
                ThisFundType = "ellipse"
            Case "ellipse"
                ThisFundType = "triup"
            Case "triup"
                ThisFundType = "tridown"
            Case "tridown"
                ThisFundType = "rhombus"
            ' This also catches rhombus and any unexpected value, wrapping back to rect.
            Case Else
                ThisFundType = "rect"
        End Select
        UpdatePreview()
    End Sub
#End Region

    ''' <summary>
    ''' OKボタン
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        'ドロップシャドウの濃さが0なら
        If Val(txtMode.Text) = 0 Then
            ' Only 0 is rejected; the templates use negative modes. Focus returns to txtMode and
            ' the dialog stays open.
            GMsgBox("影の濃さは0にできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            ActiveControl = txtMode
            Exit Sub
        End If
        DialogResult = DialogResult.OK
    End Sub

End Class
