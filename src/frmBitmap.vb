''' <summary>
''' A dialog for setting the background picture's position and size, redrawing it through
''' frmMain.BkBmpRedraw whenever a checkbox or spin field changes. The chkAdjustCanvas and chkFix
''' states decide whether the width and height fields can be edited, and the same rule is applied on
''' activation and on each checkbox change. Closing the dialog by the user only hides it, so its
''' values persist between uses. The cmdFund button confirms once, then hides the dialog with Tag
''' set to "Fund".
''' </summary>
Public Class frmBitmap
    '***-----------------------------------------------------***
    '*   背景ピクチャーの位置とサイズを変更するダイアログ     *
    '***-----------------------------------------------------***
#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
        'InitializeComponent() 呼び出しの後で初期化を追加します。
        bInitialized = True
    End Sub

#End Region

    ''' <summary>
    ''' Stays False while InitializeComponent sets the designer values, so change events raised
    ''' during construction skip BkBmpRedraw.
    ''' </summary>
    Private bInitialized As Boolean

    Private Sub frmBitmap_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        '---アクティベート: キャンバスに合わせるときは横幅を自動的に設定して、
        Me.txtZoomW.Enabled = Not Me.chkAdjustCanvas.Checked
        If Me.txtZoomW.Enabled Then
            '他は固定状態を反映する
            Me.txtZoomH.Enabled = Not Me.chkFix.Checked
        Else
            ' When the width follows the canvas, the height is locked too, whatever chkFix says.
            Me.txtZoomH.Enabled = False
        End If
    End Sub

    Private Sub frmBitmap_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        '---クローズ: インスタンスは消さないでおく
        If e.CloseReason = CloseReason.UserClosing Then
            ' Cancelling and hiding keeps this instance and its field values alive; closes for any
            ' other reason go ahead normally.
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub frmBitmap_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---最初の表示: ダイアログの値で背景ピクチャーを描画
        frmMain.BkBmpRedraw()
    End Sub

#Region " 各種のハンドラー"
    Private Sub chkAdjustCanvas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAdjustCanvas.CheckedChanged
        If Me.bInitialized Then
            '---チェック状態が変更
            Me.txtZoomW.Enabled = Not Me.chkAdjustCanvas.Checked
            If Me.txtZoomW.Enabled Then
                '---固定状態を反映
                Me.txtZoomH.Enabled = Not Me.chkFix.Checked
            Else
                Me.txtZoomH.Enabled = False
            End If
            '---背景ピクチャーを再描画
            frmMain.BkBmpRedraw()
        End If
    End Sub

    Private Sub chkFix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFix.CheckedChanged
        If Me.bInitialized Then
            '---チェック状態が変更
            If Me.chkAdjustCanvas.Checked Then
                Me.txtZoomH.Enabled = False
            Else
                ' With the canvas option off, a checked chkFix locks the height field and an
                ' unchecked one frees it.
                Me.txtZoomH.Enabled = Not Me.chkFix.Checked
            End If
            '---背景ピクチャーを再描画
            frmMain.BkBmpRedraw()
        End If
    End Sub

    Private Sub cmdFund_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFund.Click
        ' Static keeps the flag across clicks on this instance, so once the user ticks the
        ' checkbox in frmMsgBox, later clicks skip the confirmation.
        Static bSettingMsgBox As Boolean
        Dim vRslt As MsgBoxResult
        '---基本図形化に確認メッセージを出すかどうか
        If Not bSettingMsgBox Then
            frmMsgBox.SetFeedback()
            vRslt = GMsgBox("このページのグリッドの背面に基本図形オブジェクトを配置して、背景ピクチャーを基本図形として表示します。<BR>基本図形に変換したピクチャーはファイルに保存されます。", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "", Nothing, 0)
            ' On Cancel, Tag is left untouched and the dialog stays open.
            If vRslt = MsgBoxResult.Cancel Then Exit Sub
            bSettingMsgBox = frmMsgBox.Checked()
        End If
        '---ダイアログを閉じて処理を行う
        Me.Tag = "Fund"
        Me.Hide()
    End Sub

    Private Sub txtLeft_SpinTextChanged() Handles txtLeft.SpinTextChanged
        If Me.bInitialized Then
            '---描画
            frmMain.BkBmpRedraw()
        End If
    End Sub

    Private Sub txtTop_SpinTextChanged() Handles txtTop.SpinTextChanged
        If Me.bInitialized Then
            '---描画
            frmMain.BkBmpRedraw()
        End If
    End Sub

    Private Sub txtZoomW_SpinTextChanged() Handles txtZoomW.SpinTextChanged
        ' A width below 5 (for example "3") triggers no redraw, so the last drawn picture stays
        ' until a valid value is entered.
        If Me.bInitialized Then
            '---最低値チェック
            If CSng(Eval(txtZoomW.Text).Real) >= 5 Then
                '---描画
                frmMain.BkBmpRedraw()
            End If
        End If
    End Sub

    Private Sub txtZoomH_SpinTextChanged() Handles txtZoomH.SpinTextChanged
        ' Height edits redraw only while the field is enabled, that is, when neither
        ' chkAdjustCanvas nor chkFix is checked, and only for values of 5 or more.
        If Me.bInitialized AndAlso Me.txtZoomH.Enabled Then
            '---最低値チェック
            If CSng(Eval(txtZoomH.Text).Real) >= 5 Then
                '---描画
                frmMain.BkBmpRedraw()
            End If
        End If
    End Sub
#End Region

End Class
