' Collects calculation options in a modal dialog and checks them before the dialog closes. Edits
' to segment length, used length, offset or the data-length checkbox call UpdateEnsemble, which
' recomputes the maximum ensemble count from comma-separated per-dataset values and sets
' bSettingErr when the list lengths disagree. CheckValue reads that flag and the computed maximum
' before the OK, Step or Segment button sets DialogResult. The public fields StepParam, CalcStep
' and ShowMeanSD tell the caller which button closed the dialog. PowerSpectra greys out options,
' keeping each checkbox state in its Tag so it can be restored later.
Imports System.Math

Public Class frmCalcTF

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        cmbDetrend.SelectedIndex = 0
        cmbWindow.SelectedIndex = 0
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        '計算する値を選択する
        If CheckValue() Then
            ' Reached only when CheckValue passes, so an invalid setting keeps the dialog open.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    '値のチェック
    Private Function CheckValue() As Boolean

        ' This flag holds the result of the most recent UpdateEnsemble run, not a fresh check.
        If bSettingErr Then
            GMsgBox("処理するデータ長または計算開始インデックスの個数が読み込んだデータ長の個数と一致しません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            txtDataUse.Focus()
            Return False
        End If

        ' Val reads only the leading number, so empty text counts as 0.
        If Val(txtEnsemble.Text) > Val(txtMaxEnsemble.Text) Then
            GMsgBox("アンサンブル数が計算可能な最大アンサンブル数を越えています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            txtEnsemble.Focus()
            Return False
        End If

        Return True

    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    '最大アンサンブル数を更新する
    Public Sub UpdateEnsemble()

        Dim MaxLen(), UseLen(), Offset() As String

        ' The flag is cleared first, so each early exit below leaves it False unless a count
        ' mismatch is found.
        bSettingErr = False

        ' With no loaded lengths, txtMaxEnsemble keeps its previous value.
        If Len(txtDataLen.Text) = 0 Then Exit Sub

        '読み込んだデータ長
        MaxLen = Split(txtDataLen.Text, ",")
        ' Split returns one element per comma-separated entry, so "4096,2048" gives DataNum 2.
        Dim DataNum As Integer = UBound(MaxLen) + 1

        '処理するデータ長
        UseLen = Split(txtDataUse.Text, ",")
        Dim DataUseNum As Integer = UBound(UseLen) + 1

        '有効なデータが一つの場合は
        'データ数と同じ値を生成する
        If DataUseNum = 1 And DataNum > 1 Then
            DataUseNum = DataNum
            ReDim UseLen(DataUseNum - 1)
            Dim i As Integer
            For i = 0 To DataUseNum - 1
                UseLen(i) = txtDataUse.Text
            Next
        Else
            If DataUseNum <> DataNum Then
                bSettingErr = True
                Return
            End If
        End If

        Dim j As Integer
        ' Each used length is capped at its loaded length, so 5000 against 4096 becomes 4096.
        For j = 0 To DataUseNum - 1

            '処理するデータ長がデータ長より大きい時
            If Eval(UseLen(j)).Real > Eval(MaxLen(j)).Real Then

                UseLen(j) = MaxLen(j)

            End If

        Next

        '計算開始インデックス
        Offset = Split(txtOffset.Text, ",")
        Dim DataOffsetNum As Integer = UBound(Offset) + 1

        '有効なデータが一つの場合は
        'データ数と同じ値を生成する
        If DataOffsetNum = 1 And DataNum > 1 Then
            DataOffsetNum = DataNum
            ReDim Offset(DataOffsetNum - 1)
            Dim i As Integer
            For i = 0 To DataOffsetNum - 1
                Offset(i) = txtOffset.Text
            Next
        Else
            If DataOffsetNum <> DataNum Then
                bSettingErr = True
                Return
            End If
        End If

        'セグメント長
        Dim N As Integer = CInt2(Eval(txtSegLen.Text).Real)

        ' A zero segment exponent stops here without updating the maximum.
        If N = 0 Then Exit Sub

        ' N is an exponent, so the segment has 2^N points and H is half of that; N=10 gives a
        ' 1024-point segment and H=512.
        Dim H As Integer = CInt2(2 ^ N / 2)
        Dim ens As Integer
        Dim k As Integer

        For j = 0 To DataNum - 1
            ' Segments advance by H. With used length 4096, offset 0 and H=512, k=3584 and
            ' Int(3584/512)=7 segments.
            k = CInt2(Eval(UseLen(j)).Real - Eval(Offset(j)).Real - H)
            ' A dataset shorter than offset plus H adds nothing; ens starts at 0 and sums across
            ' all datasets.
            If k > 0 Then
                '移動窓幅
                ens = ens + CInt2(Int(k / H))
            End If
        Next

        txtMaxEnsemble.Text = ens

    End Sub

    Private Sub txtSegLen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSegLen.TextChanged

        UpdateEnsemble()

    End Sub

    Private Sub txtDataUse_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDataUse.TextChanged

        UpdateEnsemble()

    End Sub

    Private Sub txtOffset_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOffset.TextChanged

        UpdateEnsemble()

    End Sub

    ''' <summary>
    ''' Holds the last accepted step parameters, which are offered as the initial input the next
    ''' time.
    ''' </summary>
    Public StepParam As String

    Public CalcStep As Boolean

    Private Sub cmdStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStep.Click

        '計算する値を選択する
        If Not CheckValue() Then Exit Sub

        Dim sPrompt As String = "ステップ応答計算を計算してクリップボードにコピーします。" & "<br 2>" & _
            "引数 hcpt [,posneg] [,impres]<BR 2>" & _
            "hcpt: 高域遮断フィルタをかけ始める点数(0のときはかけない)<br>" & _
            "posneg: 強制的に正(1)または負(-1)のステップ応答を計算<br>" & _
            "impres: インパルス応答を返す(1)"
        Dim sTitle As String = ""
        Dim sValue As String = StepParam
        Dim sDefault As String = "0"
        Dim sInput As String
        Dim res As String = ""
        sInput = Narrow(GInputBox(Nothing, sPrompt, sTitle, sValue, sDefault, res, False))
        ' Empty input returns without changing StepParam or CalcStep, so the dialog stays open.
        If Len(sInput) = 0 Then Exit Sub

        StepParam = sInput
        ' CalcStep lets the caller tell a Step close apart from a plain OK.
        CalcStep = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub chkDataLen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataLen.CheckedChanged

        If chkDataLen.Checked Then
            ' Changing the text also fires txtDataUse_TextChanged, so UpdateEnsemble may run twice
            ' here.
            txtDataUse.Text = txtDataLen.Text
        End If
        UpdateEnsemble()

    End Sub

    Public Sub PowerSpectra(ByVal b As Boolean)

        ' When True, only input power remains selectable and step calculation is disabled.
        If b Then
            Gray(chkGain)
            Gray(chkPhase)
            Gray(chkPhase2)
            Gray(chkCoh)
            Gray(chkOutPower)
            Gray(chkRealImag)
            Gray(chkCrossAbs)
            Gray(chkCrossPhase)
            Gray(chkCrossRI)
            chkInPower.Checked = True
            cmdStep.Enabled = False
        Else
            UnGray(chkGain)
            UnGray(chkPhase)
            UnGray(chkPhase2)
            UnGray(chkCoh)
            UnGray(chkOutPower)
            UnGray(chkRealImag)
            UnGray(chkCrossAbs)
            UnGray(chkCrossPhase)
            UnGray(chkCrossRI)
            cmdStep.Enabled = True
        End If

    End Sub

    Private Sub Gray(ByVal c As CheckBox)

        c.ForeColor = SystemColors.GrayText
        ' The state is saved before unchecking; reversing these lines would store Unchecked and
        ' lose the user's choice.
        c.Tag = c.CheckState
        c.Checked = False
        c.Enabled = False

    End Sub

    Private Sub UnGray(ByVal c As CheckBox)

        ' chkFreq's colour serves as the normal text colour.
        c.ForeColor = chkFreq.ForeColor
        ' A Tag that was never set has length 0, so the checkbox keeps its current state.
        If Len(c.Tag) > 0 Then
            c.CheckState = CType(c.Tag, Windows.Forms.CheckState)
        End If
        c.Enabled = True

    End Sub

    ''' <summary>
    ''' Set only by the Segment button after validation succeeds.
    ''' </summary>
    Public ShowMeanSD As Boolean

    Private Sub cmdSegment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSegment.Click

        '計算する値を選択する
        If CheckValue() Then
            ShowMeanSD = True
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub txtSegLen_SpinTextChanged() Handles txtSegLen.SpinTextChanged

        UpdateEnsemble()

    End Sub

    Private Sub chkPhase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPhase.CheckedChanged

        ' Keeps the two phase options mutually exclusive; unchecking the other box does not
        ' trigger a further change.
        If chkPhase.Checked Then
            chkPhase2.Checked = False
        End If

    End Sub

    Private Sub chkPhase2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPhase2.CheckedChanged

        If chkPhase2.Checked Then
            chkPhase.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Shared between UpdateEnsemble, which sets it, and CheckValue, which reports it.
    ''' </summary>
    Private bSettingErr As Boolean

    Public Centered As Boolean

End Class
