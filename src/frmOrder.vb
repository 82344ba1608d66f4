''' <summary>
''' Lets the user reorder the series of a group and flag some for removal, with a preview of each
''' series' line and marker style. Before showing the form, the caller fills per-series style
''' through the write-only properties, calls SetMaxSeries and sets SeriesOrder for every row. After
''' an OK result, it reads back SeriesOrder and SeriesRemove. nOrder maps each display row to a
''' zero-based series index. Every handler that changes the order or the removal flags repaints
''' Picture1, whose Paint handler draws the rows in nOrder sequence and syncs chkDel to the selected
''' series.
''' </summary>
Public Class frmOrder
    Public Centered As Boolean

    ''' <summary>
    ''' Per-series style arrays indexed by zero-based series number, with 100 slots (0 to 99). A
    ''' color of -1 means an invisible line, or no marker outline or fill. Widths and sizes are
    ''' expression strings that are evaluated when painting.
    ''' </summary>
    Dim sColor(99) As Integer, sStyle(99) As Integer, sWidth(99) As String, sMarker(99) As Integer
    Dim sMarkerColor(99) As Integer, sMarkerWidth(99) As String, sMarkerFColor(99) As Integer, sMarkerSize(99) As String
    ''' <summary>
    ''' nOrder(k) is the series drawn in row k, while bRemove is indexed by series, not by row.
    ''' nMaxSer is the count passed to SetMaxSeries.
    ''' </summary>
    Dim nOrder(99) As Integer, bRemove(99) As Boolean, nMaxSer As Integer, sRemove As String

    ''' <summary>
    ''' Fills the combo with one-based labels 1..n, so its SelectedIndex equals the zero-based
    ''' series index, and then selects the first series. n must be at least 1 for that selection to
    ''' succeed.
    ''' </summary>
    Public Sub SetMaxSeries(ByVal n As Integer)
        Dim i As Integer

        With cmbSer
            .Items.Clear()
            For i = 1 To n
                .Items.Add(CStr(i))
            Next i
            .SelectedIndex = 0
        End With
        nMaxSer = n
    End Sub

    ''' <summary>
    ''' Default property, so the caller can read a removal flag as form(index).
    ''' </summary>
    Default Public Property SeriesRemove(ByVal Index As Integer) As Boolean
        Get
            SeriesRemove = bRemove(Index)
        End Get
        Set(ByVal Value As Boolean)
            bRemove(Index) = Value
        End Set
    End Property
    Property SeriesOrder(ByVal Index As Integer) As Integer
        Get
            SeriesOrder = nOrder(Index)
        End Get
        Set(ByVal Value As Integer)
            nOrder(Index) = Value
        End Set
    End Property
    WriteOnly Property SeriesColor(ByVal Index As Integer) As Integer
        Set(ByVal Value As Integer)
            sColor(Index) = Value
        End Set
    End Property
    WriteOnly Property SeriesStyle(ByVal Index As Integer) As Integer
        Set(ByVal Value As Integer)
            sStyle(Index) = Value
        End Set
    End Property
    WriteOnly Property SeriesWidth(ByVal Index As Integer) As String
        Set(ByVal Value As String)
            sWidth(Index) = Value
        End Set
    End Property
    WriteOnly Property SeriesMarker(ByVal Index As Integer) As Integer
        Set(ByVal Value As Integer)
            sMarker(Index) = Value
        End Set
    End Property
    WriteOnly Property SeriesMarkerColor(ByVal Index As Integer) As Integer
        Set(ByVal Value As Integer)
            sMarkerColor(Index) = Value
        End Set
    End Property
    WriteOnly Property SeriesMarkerWidth(ByVal Index As Integer) As String
        Set(ByVal Value As String)
            sMarkerWidth(Index) = Value
        End Set
    End Property
    WriteOnly Property SeriesMarkerFColor(ByVal Index As Integer) As Integer
        Set(ByVal Value As Integer)
            sMarkerFColor(Index) = Value
        End Set
    End Property
    WriteOnly Property SeriesMarkerSize(ByVal Index As Integer) As String
        Set(ByVal Value As String)
            sMarkerSize(Index) = Value
        End Set
    End Property

    Private Sub chkDel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDel.CheckedChanged
        Dim n As Integer
        n = cmbSer.SelectedIndex
        If n >= 0 Then
            ' Paint sets chkDel.Checked from bRemove, which raises this event again; the
            ' comparison stops that from triggering another refresh.
            If bRemove(n) <> chkDel.Checked Then
                bRemove(n) = chkDel.Checked
                Picture1.Refresh()
            End If
        End If
    End Sub

    Private Sub cmbSer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSer.SelectedIndexChanged
        Picture1.Refresh()
    End Sub

    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        Dim i As Integer
        ' Finds the row holding the selected series; if no row matches, i ends at nMaxSer and the
        ' move below is skipped.
        For i = 0 To nMaxSer - 1
            If nOrder(i) = cmbSer.SelectedIndex Then Exit For
        Next
        ' Swaps with the next row; the last row cannot move down.
        If i < nMaxSer - 1 Then
            nOrder(i) = nOrder(i + 1)
            nOrder(i + 1) = cmbSer.SelectedIndex
            Picture1.Refresh()
        End If
    End Sub

    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        Dim i As Integer
        For i = 0 To nMaxSer - 1
            If nOrder(i) = cmbSer.SelectedIndex Then Exit For
        Next
        ' Swaps with the previous row; the first row cannot move up.
        If i > 0 Then
            nOrder(i) = nOrder(i - 1)
            nOrder(i - 1) = cmbSer.SelectedIndex
            Picture1.Refresh()
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sRem As String, i As Integer
        ' The loop reaches nMaxSer only when every series is flagged, and in that case the form
        ' shows a warning and stays open.
        For i = 0 To nMaxSer - 1
            If bRemove(i) = False Then Exit For
        Next
        If i = nMaxSer Then
            GMsgBox("グループからすべての系列を削除することはできません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        ' Builds a comma list of one-based series numbers to confirm; for example, flags on series
        ' 0 and 2 give "1,3".
        For i = 0 To nMaxSer - 1
            If bRemove(i) Then
                If Len(sRem) > 0 Then
                    sRem = sRem & "," & CStr(i + 1)
                Else
                    sRem = CStr(i + 1)
                End If
            End If
        Next
        If Len(sRem) > 0 Then
            Picture1.SuspendLayout()
            Dim nResult As MsgBoxResult = GMsgBox("系列 " & sRem & " を削除します。", MsgBoxStyle.OkCancel, "", Nothing, 0)
            Picture1.ResumeLayout()
            ' Cancel leaves the dialog open with DialogResult unchanged.
            If nResult <> MsgBoxResult.Ok Then Exit Sub
        End If
        ' Setting DialogResult closes a modally shown form and reports OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdReverse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReverse.Click
        ' Copies first, because reversing in place would overwrite entries still to be read; for
        ' example, order 0,1,2 becomes 2,1,0.
        Dim n(99) As Integer, i As Integer
        For i = 0 To nMaxSer - 1
            n(i) = nOrder(i)
        Next
        For i = 0 To nMaxSer - 1
            nOrder(i) = n(nMaxSer - 1 - i)
        Next
        Picture1.Refresh()
    End Sub

    Private Sub Picture1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        Dim n As Integer
        n = nMaxSer
        ' Uses the same row height as Paint, treating the list as at least ten rows tall, so short
        ' lists keep fixed-size rows.
        If n < 10 Then n = 10
        ' Maps y to a row: with height 200 and n of 10, y of 55 gives Int(2.75) = 2. Clamping
        ' keeps clicks below the last series on that series.
        Dim Index As Integer = CInt2(Int(CDbl(n * e.Y) / CDbl(Picture1.ClientSize.Height)))
        If Index < 0 Then Index = 0
        If Index >= nMaxSer Then Index = nMaxSer - 1
        cmbSer.SelectedIndex = nOrder(Index)
    End Sub

    Private Sub Picture1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Dim i As Integer, j As Integer, k As Integer, fsize As Single, m As Integer, nHeight As Integer
        Dim pic As MfMake, marker As MfMake
        Dim pnt(,) As Single, flg() As Byte, npnt As Integer
        Dim sTemp As String, szTemp As SizeF
        Dim n As Integer
        n = nMaxSer
        ' Each row takes 1/n of the height; with nMaxSer 4 and height 200, n is 10 and row 2 is
        ' centered at 2.5/10*200 = 50.
        If n < 10 Then n = 10
        m = Picture1.ClientRectangle.Width - 50
        nHeight = Picture1.ClientRectangle.Height
        ' Global render settings are set before any MfMake renders below.
        pubRenderScaling = 1
        pubRenderMetafile = False
        With e.Graphics
            .Clear(SystemColors.Control)
            For k = 0 To nMaxSer - 1
                j = nOrder(k)
                sTemp = "[" & CStr(j + 1) & "]"
                szTemp = .MeasureString(sTemp, Font)
                ' The selected series is labelled in brackets and the others are padded with
                ' spaces. The bracketed width is measured for both, so every label right-aligns at
                ' the same x of 25.
                If j = cmbSer.SelectedIndex Then
                    chkDel.Checked = bRemove(j)
                Else
                    sTemp = " " & CStr(j + 1) & " "
                End If
                ' Series flagged for removal get a white label.
                If bRemove(j) Then
                    .DrawString(sTemp, Font, Brushes.White, 25 - szTemp.Width, (k + 0.5) / n * nHeight - szTemp.Height / 2)
                Else
                    .DrawString(sTemp, Font, SystemBrushes.WindowText, 25 - szTemp.Width, (k + 0.5) / n * nHeight - szTemp.Height / 2)
                End If
                pic = New MfMake
                With pic
                    .FigType = FigTypeConstants.FIG_LINE
                    If sColor(j) = -1 Then
                        .LineStyle = LineStyleConstants.Invisible
                    Else
                        .LineStyle = sStyle(j)
                        .LineColor = sColor(j)
                    End If
                    .LineWidth = Eval(sWidth(j)).Real
                    ' Five points are spread evenly from x 35 to x 35+m; with a client width of
                    ' 250, m is 200 and x runs 35, 85, 135, 185, 235.
                    For i = 0 To 4
                        .AddData(35 + m / 4 * i, (k + 0.5) / n * nHeight)
                    Next i
                    .CalcPoints(False)
                    If sMarker(j) <> 0 Then
                        marker = New MfMake
                        With marker
                            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                            If sMarkerColor(j) = -1 Then
                                .LineStyle = LineStyleConstants.Invisible
                            Else
                                .LineStyle = LineStyleConstants.Solid
                                .LineColor = sMarkerColor(j)
                            End If
                            If sMarkerFColor(j) = -1 Then
                                .FillStyle = FillStyleConstants.FSTransparent
                            Else
                                .FillStyle = FillStyleConstants.FSSolid
                                .FillColor = sMarkerFColor(j)
                            End If
                            .LineWidth = Eval(sMarkerWidth(j)).Real
                            .FundType = frmSeries.IndexToFundType(sMarker(j))
                            ' The marker is a square with corners at plus or minus half the
                            ' evaluated size around the origin, attached as a child of the line
                            ' figure.
                            fsize = Eval(sMarkerSize(j)).Real / 2
                            .AddData(-fsize, -fsize)
                            .AddData(-fsize, fsize)
                            .AddData(fsize, fsize)
                            .AddData(fsize, -fsize)
                            .CalcPoints(False)
                            .IsLineMarker = True
                        End With
                        .Children.Add(marker, Nothing, Nothing, Nothing)
                    End If
                End With
                ' GetHdc locks the Graphics, so ReleaseHdc must follow before the next row's
                ' MeasureString and DrawString use it.
                pic.Render(.GetHdc().ToInt32, pnt, flg, npnt, False)
                .ReleaseHdc()
            Next k
        End With
    End Sub
End Class
