''' <summary>
''' A dialog that previews the text in ShowText and enables OK only while at least one of the
''' skip-rows or skip-columns boxes is checked. The preview is drawn by MfMake straight onto the
''' picture box's device context during Paint, so callers must set ShowText before the form is
''' shown.
''' </summary>
Public Class frmClipboard

    Public Centered As Boolean
    Public ShowText As String

    Private Sub frmClipboard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub chkSkipRows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipRows.CheckedChanged
        ' Both check handlers evaluate the same expression, so OK tracks the combined state
        ' whichever box changes.
        Me.cmdOK.Enabled = Me.chkSkipRows.Checked Or Me.chkSkipCols.Checked
    End Sub

    Private Sub chkSkipCols_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSkipCols.CheckedChanged
        Me.cmdOK.Enabled = Me.chkSkipRows.Checked Or Me.chkSkipCols.Checked
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        e.Graphics.Clear(Color.White)
        Dim hdc As Integer = e.Graphics.GetHdc.ToInt32
        Dim mfm As New MfMake

        pubRenderScaling = 1.0F
        mfm.FontName = Font.Name
        mfm.FontSize = Font.SizeInPoints
        mfm.SetDiagonal(0.0F, 0.0F, Me.PictureBox1.ClientSize.Width, Me.PictureBox1.ClientSize.Height, False)
        mfm.CalcPoints(False)
        mfm.FigType = FigTypeConstants.FIG_FUNDAMENTAL
        ' Line breaks and tabs become caption markup, so "a<tab>b<CRLF>c" is rendered as
        ' "a<TAB>b<BR>c".
        mfm.Caption = Replace(Replace(ShowText, vbCrLf, "<BR>"), vbTab, "<TAB>")
        mfm.TextAlign = TextAlignConstants.TA_LEFT Or TextAlignConstants.TA_VCENTER
        Dim sngFiguresPoint(,) As Single, Command() As Byte, CommandLen As Integer, tmpOutEMF As Boolean
        ' The shared pubOutEMF flag is forced off during Render and then restored, so the preview
        ' does not change the setting other rendering uses.
        tmpOutEMF = pubOutEMF
        pubOutEMF = False
        mfm.Render(hdc, sngFiguresPoint, Command, CommandLen, False)
        pubOutEMF = tmpOutEMF
        ' The device context taken by GetHdc must be released before this Graphics object can be
        ' used again.
        e.Graphics.ReleaseHdc()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
