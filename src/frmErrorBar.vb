''' <summary>
''' Dialog that collects how pasted series become error bars: the X and Y error-bar choice, the
''' order of data and error series, and a live text explanation of the resulting series layout.
''' Every radio-button or check-box change goes through UpdateComment, which rewrites lblComment and
''' enables or disables the order controls. UpdateComment does nothing until the Load event sets
''' bLoaded, and Shown calls it once so that values set through the properties before display are
''' reflected. Callers read and write the choices as integers through nErrBarX, nErrBarY and
''' nXYOrder, which map to radio-button indices.
''' </summary>
Public Class frmErrorBar
    Inherits System.Windows.Forms.Form

    '注意!!Microsoft Windows フォーム デザイナを使用するときは
    '変更を行う際ご注意ください。
    'デザイナを使用して変更する場合でも、コード エディタから行う場合と同じように
    'コードを変更できます。

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()


        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' The arrays are filled only after InitializeComponent. Any CheckedChanged raised while
        ' the designer sets up controls reaches UpdateComment while bLoaded is still False, so the
        ' empty arrays are never indexed at that point.
        optBarX(0) = optBarX_0
        optBarX(1) = optBarX_1
        optBarX(2) = optBarX_2
        optBarX(3) = optBarX_3
        optBarY(0) = optBarY_0
        optBarY(1) = optBarY_1
        optBarY(2) = optBarY_2
        optBarY(3) = optBarY_3
    End Sub

#End Region

    Public Centered As Boolean
    ''' <summary>
    ''' Each array has four elements, indices 0 to 3, and index n holds button _n. Index 0 is the
    ''' choice for which UpdateComment's label text treats that axis as having no error series.
    ''' </summary>
    Public optBarX(3), optBarY(3) As RadioButton

    ''' <summary>
    ''' Each Paint handler loads a bitmap from My.Resources inside Using so it is disposed after
    ''' drawing. It passes that bitmap, white, and the button being painted to DrawButtonImage. Only
    ''' buttons 1 to 3 of each axis have such a handler.
    ''' </summary>
    Private Sub optBarY_1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optBarY_1.Paint
        Using bmp As Bitmap = My.Resources.ERR_YUP
            DrawButtonImage(e, bmp, Color.White, optBarY_1)
        End Using
    End Sub
    Private Sub optBarY_2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optBarY_2.Paint
        Using bmp As Bitmap = My.Resources.ERR_YDOWN
            DrawButtonImage(e, bmp, Color.White, optBarY_2)
        End Using
    End Sub
    Private Sub optBarY_3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optBarY_3.Paint
        Using bmp As Bitmap = My.Resources.ERR_YBOTH
            DrawButtonImage(e, bmp, Color.White, optBarY_3)
        End Using
    End Sub

    Private Sub optBarX_1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optBarX_1.Paint
        Using bmp As Bitmap = My.Resources.ERR_XRIGHT
            DrawButtonImage(e, bmp, Color.White, optBarX_1)
        End Using
    End Sub
    Private Sub optBarX_2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optBarX_2.Paint
        Using bmp As Bitmap = My.Resources.ERR_XLEFT
            DrawButtonImage(e, bmp, Color.White, optBarX_2)
        End Using
    End Sub
    Private Sub optBarX_3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optBarX_3.Paint
        Using bmp As Bitmap = My.Resources.ERR_XBOTH
            DrawButtonImage(e, bmp, Color.White, optBarX_3)
        End Using
    End Sub

    Private Sub frmErrorBar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Setting Handled stops further processing of F1. It opens the same help topic as cmdHelp.
        If e.KeyCode = Keys.F1 Then
            ShowHelp(0, "pastedata", "error")
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clicking a new button raises CheckedChanged on both the button being cleared and the one
    ''' being set, so UpdateComment can run twice per click. This is harmless because it only
    ''' recomputes from the current control state.
    ''' </summary>
    Private Sub optBarY_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optBarY_0.CheckedChanged, optBarY_1.CheckedChanged, optBarY_2.CheckedChanged, optBarY_3.CheckedChanged
        UpdateComment()
    End Sub

    Private Sub optBarX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optBarX_0.CheckedChanged, optBarX_1.CheckedChanged, optBarX_2.CheckedChanged, optBarX_3.CheckedChanged
        UpdateComment()
    End Sub


    Private Sub chkXYPlot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkXYPlot.CheckedChanged
        UpdateComment()
    End Sub

    Private Sub chkErrAft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkErrAft.CheckedChanged
        UpdateComment()
    End Sub

    Private Sub chkXYOrder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateComment()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "pastedata", "error")
    End Sub

    ''' <summary>
    ''' Stays False until Load runs. It guards UpdateComment against events raised during
    ''' construction or while properties are set before the form loads.
    ''' </summary>
    Private bLoaded As Boolean

    Private Sub frmErrorBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bLoaded = True
    End Sub


    ''' <summary>
    ''' Load has already set bLoaded here, so this call brings the label and enabled state in line
    ''' with choices made through the properties before display.
    ''' </summary>
    Private Sub frmErrorBar_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        UpdateComment()
    End Sub

    Private Sub optOrder1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOrder_0.CheckedChanged
        UpdateComment()
    End Sub

    Private Sub optOrder2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOrder_1.CheckedChanged
        UpdateComment()
    End Sub

    Private Sub optOrder3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optOrder_2.CheckedChanged
        UpdateComment()
    End Sub

    ''' <summary>
    ''' Chooses the explanation by nested tests in a fixed order. First chkErrAft picks between
    ''' error series placed after all data series and error series grouped with each graph's data.
    ''' Then chkXYPlot picks whether series 1 is X data or X is equally spaced. Then it checks
    ''' whether the Y and X choices are index 0, and finally the optOrder choice. For example, with
    ''' both boxes checked, both choices non-zero and optOrder_1 selected, the label assigns ten
    ''' series as X, three Y, three X-error, three Y-error.
    ''' </summary>
    Private Sub UpdateComment()
        If bLoaded Then
            Dim bEnable As Boolean
            ' Not binds tighter than And, so this reads (Not Y0) And (Not X0). The order controls
            ' are enabled only when both axes have a non-zero choice. For example, Y=2 and X=1
            ' enables them, while Y=0 and X=3 disables them.
            bEnable = Not optBarY(0).Checked And Not optBarX(0).Checked
            GroupBox4.Enabled = bEnable
            optOrder_0.Enabled = bEnable
            optOrder_1.Enabled = bEnable
            optOrder_2.Enabled = bEnable
            Dim msg As String
            ' This text is shown in every case where chkXYPlot is unchecked and the X choice is
            ' non-zero. The message says X errors need series 1 to be the X data.
            msg = "[系列1をXデータとする]がチェックされていないときは、X誤差はプロットできません。"

            If chkErrAft.Checked Then
                ' This branch covers error series placed in blocks after all data series. The
                ' series counts in the text assume three graphs.
                If chkXYPlot.Checked Then
                    If optBarY(0).Checked Then
                        If optBarX(0).Checked Then
                            lblComment.Text = "系列1→Xデータ" & vbCrLf & "系列2,3,4→Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & "のようになります。どの系列も誤差データとして扱いません。"
                        Else
                            lblComment.Text = "系列1→Xデータ" & vbCrLf & "系列2,3,4→Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & "系列5,6,7→X誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & "のようになります。(系列数が7のとき)"
                        End If
                    Else
                        If optBarX(0).Checked Then
                            lblComment.Text = "系列1→Xデータ" & vbCrLf & "系列2,3,4→Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & "系列5,6,7→Y誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & "のようになります。(系列数が7のとき)"
                        Else
                            ' The order options only matter here, where both error kinds exist.
                            ' They decide which block of three series is Y error, X error or Y
                            ' data.
                            If optOrder_0.Checked Then
                                lblComment.Text = "系列1→Xデータ" & vbCrLf & _
                                                  "系列2,3,4 →Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "系列5,6,7 →Y誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "系列8,9,10→X誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "のようになります。(系列数が10のとき)"
                            ElseIf optOrder_1.Checked Then
                                lblComment.Text = "系列1→Xデータ" & vbCrLf & _
                                                  "系列2,3,4 →Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "系列5,6,7 →X誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "系列8,9,10→Y誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "のようになります。(系列数が10のとき)"
                            Else
                                lblComment.Text = "系列1→Xデータ" & vbCrLf & _
                                                  "系列2,3,4 →X誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "系列5,6,7 →Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "系列8,9,10→Y誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & _
                                                  "のようになります。(系列数が10のとき)"
                            End If
                        End If
                    End If
                Else
                    ' Without chkXYPlot, X is equally spaced, so only the Y-error-only case yields
                    ' a layout. Every non-zero X choice falls back to msg.
                    If optBarY(0).Checked Then
                        If optBarX(0).Checked Then
                            lblComment.Text = "X…等間隔にプロット" & vbCrLf & "系列1,2,3→Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & "のようになります。どの系列も誤差データとして扱いません。"
                        Else
                            lblComment.Text = msg
                        End If
                    Else
                        If optBarX(0).Checked Then
                            lblComment.Text = "X…等間隔にプロット" & vbCrLf & "系列1,2,3→Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & "系列4,5,6→Y誤差 (グラフ1,グラフ2,グラフ3)" & vbCrLf & "のようになります。(系列数が6のとき)"
                        Else
                            lblComment.Text = msg
                        End If
                    End If
                End If
            Else
                ' This branch covers error series interleaved with each graph's data, so each
                ' graph uses a consecutive group of two or three series.
                If chkXYPlot.Checked Then
                    If optBarY(0).Checked Then
                        If optBarX(0).Checked Then
                            lblComment.Text = "系列1→Xデータ" & vbCrLf & "系列2,3,4→Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & "のようになります。どの系列も誤差データとして扱いません。"
                        Else
                            lblComment.Text = "系列1→Xデータ" & vbCrLf & "系列2,3→Yデータ、X誤差 (グラフ1)" & vbCrLf & "系列4,5→Yデータ、X誤差 (グラフ2)" & vbCrLf & "系列6,7→Yデータ、X誤差 (グラフ3)" & vbCrLf & "のようになります。"
                        End If
                    Else
                        If optBarX(0).Checked Then
                            lblComment.Text = "系列1→Xデータ" & vbCrLf & "系列2,3→Yデータとその誤差 (グラフ1)" & vbCrLf & "系列4,5→Yデータとその誤差 (グラフ2)" & vbCrLf & "系列6,7→Yデータとその誤差 (グラフ3)" & vbCrLf & "のようになります。"
                        Else
                            ' Here the order applies within each group of three rather than across
                            ' blocks. For example, optOrder_2 puts X error before the Y data and Y
                            ' error in every group.
                            If optOrder_0.Checked Then
                                lblComment.Text = "系列1→Xデータ" & vbCrLf & _
                                                  "系列2,3,4 →Yデータ、Y誤差、X誤差 (グラフ1)" & vbCrLf & _
                                                  "系列5,6,7 →Yデータ、Y誤差、X誤差 (グラフ2)" & vbCrLf & _
                                                  "系列8,9,10→Yデータ、Y誤差、X誤差 (グラフ3)" & vbCrLf & _
                                                  "のようになります。"
                            ElseIf optOrder_1.Checked Then
                                lblComment.Text = "系列1→Xデータ" & vbCrLf & _
                                                  "系列2,3,4 →Yデータ、X誤差、Y誤差 (グラフ1)" & vbCrLf & _
                                                  "系列5,6,7 →Yデータ、X誤差、Y誤差 (グラフ2)" & vbCrLf & _
                                                  "系列8,9,10→Yデータ、X誤差、Y誤差 (グラフ3)" & vbCrLf & _
                                                  "のようになります。"
                            Else
                                lblComment.Text = "系列1→Xデータ" & vbCrLf & _
                                                  "系列2,3,4 →X誤差、Yデータ、Y誤差 (グラフ1)" & vbCrLf & _
                                                  "系列5,6,7 →X誤差、Yデータ、Y誤差 (グラフ2)" & vbCrLf & _
                                                  "系列8,9,10→X誤差、Yデータ、Y誤差 (グラフ3)" & vbCrLf & _
                                                  "のようになります。"
                            End If
                        End If
                    End If
                Else
                    ' These are the same equally-spaced-X cases as in the blocked layout, but with
                    ' Y data and Y error paired per graph.
                    If optBarY(0).Checked Then
                        If optBarX(0).Checked Then
                            lblComment.Text = "X…等間隔にプロット" & vbCrLf & "系列1,2,3→Yデータ (グラフ1,グラフ2,グラフ3)" & vbCrLf & "どの系列も誤差データとして扱いません。"
                        Else
                            lblComment.Text = msg
                        End If
                    Else
                        If optBarX(0).Checked Then
                            lblComment.Text = "X…等間隔にプロット" & vbCrLf & "系列1,2→Yデータとその誤差 (グラフ1)" & vbCrLf & "系列3,4→Yデータとその誤差 (グラフ2)" & vbCrLf & "系列5,6→Yデータとその誤差 (グラフ3)" & vbCrLf & "のようになります。"
                        Else
                            lblComment.Text = msg
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The getter returns the first checked index among 0 to 2 and otherwise 3, including when no
    ''' button is checked. The setter indexes the array directly, so a value outside 0 to 3 throws
    ''' IndexOutOfRangeException. Checking the button raises CheckedChanged, which refreshes the
    ''' label once the form is loaded.
    ''' </summary>
    Public Property nErrBarX() As Integer
        Get
            If optBarX(0).Checked Then
                nErrBarX = 0
            ElseIf optBarX(1).Checked Then
                nErrBarX = 1
            ElseIf optBarX(2).Checked Then
                nErrBarX = 2
            Else
                nErrBarX = 3
            End If
        End Get
        Set(ByVal Value As Integer)
            optBarX(Value).Checked = True
        End Set
    End Property

    ''' <summary>
    ''' This mirrors nErrBarX for the Y buttons, with the same fallback to 3 and the same 0 to 3
    ''' range on set.
    ''' </summary>
    Public Property nErrBarY() As Integer
        Get
            If optBarY(0).Checked Then
                nErrBarY = 0
            ElseIf optBarY(1).Checked Then
                nErrBarY = 1
            ElseIf optBarY(2).Checked Then
                nErrBarY = 2
            Else
                nErrBarY = 3
            End If
        End Get
        Set(ByVal Value As Integer)
            optBarY(Value).Checked = True
        End Set
    End Property

    ''' <summary>
    ''' The getter falls back to 2 whenever neither optOrder_0 nor optOrder_1 is checked.
    ''' </summary>
    Public Property nXYOrder() As Integer
        Get
            If optOrder_0.Checked Then
                nXYOrder = 0
            ElseIf optOrder_1.Checked Then
                nXYOrder = 1
            Else
                nXYOrder = 2
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the error-bar setters, this never throws. Any value other than 0 or 1, such
            ' as -1 or 7, selects optOrder_2.
            Select Case Value
                Case 0
                    optOrder_0.Checked = True
                Case 1
                    optOrder_1.Checked = True
                Case Else
                    optOrder_2.Checked = True
            End Select
        End Set
    End Property
End Class
