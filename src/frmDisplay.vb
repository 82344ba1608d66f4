''' <summary>
''' 全画面表示。印刷するページ（マスターページ以外）を順にモニター全体に表示する。
''' クリック・→・Space・PageDown で次のページ、←・BackSpace・PageUp で前のページ、Esc で終了。
''' ページの FlipMode が 0 以外ならフェードで切り替える。
''' </summary>
Public Class frmDisplay

    Private nPageShown As Integer
    Private bmpPage As Bitmap
    Private bmpPrev As Bitmap
    Private nFade As Integer ' 0～255：フェードの進み具合（255 で完了）

    ''' <summary>
    ''' 表示先のモニターの範囲（左, 上, 右, 下）を設定する。bOverlap が 0 以外なら
    ''' メインウィンドウと同じモニターに表示する。
    ''' </summary>
    Public Sub SetPosition(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nRight As Integer, ByVal nBottom As Integer, ByVal bOverlap As Integer)
        Me.StartPosition = FormStartPosition.Manual
        Me.Bounds = New Rectangle(nLeft, nTop, nRight - nLeft, nBottom - nTop)
        Me.TopMost = (bOverlap = 0)
    End Sub

    ''' <summary>画像だけの特殊効果（imgextn.dll）が使えるかどうか</summary>
    Public Function CanImgExtn() As Boolean
        Try
            Using bm As New Bitmap(1, 1)
                Using g As Graphics = Graphics.FromImage(bm)
                    Dim hdc As IntPtr = g.GetHdc()
                    Try
                        modImgExtn.AlphaBlendFill(hdc.ToInt32, 0, 0, 1, 1, 0, 0, 0)
                    Finally
                        g.ReleaseHdc(hdc)
                    End Try
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub frmDisplay_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        nPageShown = MfPage
        ShowPage(nPageShown, False)
    End Sub

    Private Sub frmDisplay_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        timFade.Enabled = False
        If bmpPage IsNot Nothing Then bmpPage.Dispose() : bmpPage = Nothing
        If bmpPrev IsNot Nothing Then bmpPrev.Dispose() : bmpPrev = Nothing
    End Sub

    ' 全画面で表示できるページ（印刷する・マスターでない）
    Private Function IsShowable(ByVal p As Integer) As Boolean
        If p < 0 OrElse p > MfPageMax Then Return False
        Return MfCollection(p).Printable AndAlso Not MfCollection(p).Master
    End Function

    Private Sub ShowPage(ByVal p As Integer, ByVal bEffect As Boolean)
        Dim w As Integer = ClientSize.Width, h As Integer = ClientSize.Height
        If w <= 0 Or h <= 0 Or CanvasWidth <= 0 Then Exit Sub
        ' キャンバスの縦横比を保って画面に合わせる
        Dim r As Double = Math.Min(w / CanvasWidth, h / CanvasHeight)
        Dim pw As Integer = CInt2(CanvasWidth * r), ph As Integer = CInt2(CanvasHeight * r)
        If bmpPrev IsNot Nothing Then bmpPrev.Dispose()
        bmpPrev = bmpPage
        bmpPage = New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmpPage)
            g.Clear(Color.Black)
            Dim pg As Bitmap = MfCollection(p).Thumbnail(pw, ph, True)
            If pg IsNot Nothing Then
                g.DrawImage(pg, (w - pw) \ 2, (h - ph) \ 2, pw, ph)
                pg.Dispose()
            End If
        End Using
        nPageShown = p
        If bEffect AndAlso bmpPrev IsNot Nothing AndAlso MfCollection(p).FlipMode <> 0 Then
            nFade = 0
            timFade.Enabled = True
        Else
            nFade = 255
        End If
        Invalidate()
    End Sub

    Private Sub MoveBy(ByVal d As Integer)
        Dim p As Integer = nPageShown + d
        Do While p >= 0 AndAlso p <= MfPageMax AndAlso Not IsShowable(p)
            p += d
        Loop
        If p < 0 OrElse p > MfPageMax Then
            ' 最後のページの次で終了する
            If d > 0 Then Close()
            Exit Sub
        End If
        ShowPage(p, True)
    End Sub

    Private Sub timFade_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timFade.Tick
        nFade = Math.Min(255, nFade + 32)
        If nFade >= 255 Then timFade.Enabled = False
        Invalidate()
    End Sub

    Private Sub frmDisplay_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        If bmpPage Is Nothing Then Exit Sub
        If nFade < 255 AndAlso bmpPrev IsNot Nothing Then
            e.Graphics.DrawImageUnscaled(bmpPrev, 0, 0)
            Dim cm As New Imaging.ColorMatrix With {.Matrix33 = nFade / 255.0!}
            Using ia As New Imaging.ImageAttributes
                ia.SetColorMatrix(cm)
                e.Graphics.DrawImage(bmpPage, New Rectangle(0, 0, bmpPage.Width, bmpPage.Height), 0, 0, bmpPage.Width, bmpPage.Height, GraphicsUnit.Pixel, ia)
            End Using
        Else
            e.Graphics.DrawImageUnscaled(bmpPage, 0, 0)
        End If
    End Sub

    Private Sub frmDisplay_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Close()
            Case Keys.Right, Keys.Down, Keys.Space, Keys.Enter, Keys.PageDown
                MoveBy(1)
            Case Keys.Left, Keys.Up, Keys.Back, Keys.PageUp
                MoveBy(-1)
            Case Keys.Home
                nPageShown = -1 : MoveBy(1)
        End Select
    End Sub

    Private Sub frmDisplay_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
        If e.Button = MouseButtons.Left Then
            MoveBy(1)
        ElseIf e.Button = MouseButtons.Right Then
            MoveBy(-1)
        End If
    End Sub
End Class
