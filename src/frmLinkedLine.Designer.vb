<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLinkedLine
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLinkedLine))
        Me.lblLinkInfo = New System.Windows.Forms.Label()
        Me.lblRange = New System.Windows.Forms.Label()
        Me.optColRow_0 = New System.Windows.Forms.RadioButton()
        Me.optColRow_1 = New System.Windows.Forms.RadioButton()
        Me.chkXYPlot = New System.Windows.Forms.CheckBox()
        Me.chkLast = New System.Windows.Forms.CheckBox()
        Me.chkSwapXandY = New System.Windows.Forms.CheckBox()
        Me.chkUseSettings = New System.Windows.Forms.CheckBox()
        Me.cmdSeries = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdError = New System.Windows.Forms.Button()
        Me.chkErrBars = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lblLinkInfo
        '
        Me.lblLinkInfo.AutoSize = True
        Me.lblLinkInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblLinkInfo.Name = "lblLinkInfo"
        Me.lblLinkInfo.Size = New System.Drawing.Size(47, 13)
        Me.lblLinkInfo.TabIndex = 0
        Me.lblLinkInfo.Text = "リンク元"
        '
        'lblRange
        '
        Me.lblRange.AutoSize = True
        Me.lblRange.Location = New System.Drawing.Point(12, 32)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(33, 13)
        Me.lblRange.TabIndex = 1
        Me.lblRange.Text = "範囲"
        '
        'optColRow_0
        '
        Me.optColRow_0.AutoSize = True
        Me.optColRow_0.Checked = True
        Me.optColRow_0.Location = New System.Drawing.Point(12, 57)
        Me.optColRow_0.Name = "optColRow_0"
        Me.optColRow_0.Size = New System.Drawing.Size(133, 17)
        Me.optColRow_0.TabIndex = 2
        Me.optColRow_0.TabStop = True
        Me.optColRow_0.Text = "各列を系列とする(&C)"
        Me.ToolTip1.SetToolTip(Me.optColRow_0, "同じ系列のデータが縦に並ぶ")
        Me.optColRow_0.UseVisualStyleBackColor = True
        '
        'optColRow_1
        '
        Me.optColRow_1.AutoSize = True
        Me.optColRow_1.Location = New System.Drawing.Point(174, 57)
        Me.optColRow_1.Name = "optColRow_1"
        Me.optColRow_1.Size = New System.Drawing.Size(132, 17)
        Me.optColRow_1.TabIndex = 3
        Me.optColRow_1.Text = "各行を系列とする(&R)"
        Me.ToolTip1.SetToolTip(Me.optColRow_1, "同じ系列のデータが横に並ぶ")
        Me.optColRow_1.UseVisualStyleBackColor = True
        '
        'chkXYPlot
        '
        Me.chkXYPlot.AutoSize = True
        Me.chkXYPlot.Checked = True
        Me.chkXYPlot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkXYPlot.Location = New System.Drawing.Point(13, 85)
        Me.chkXYPlot.Name = "chkXYPlot"
        Me.chkXYPlot.Size = New System.Drawing.Size(254, 17)
        Me.chkXYPlot.TabIndex = 4
        Me.chkXYPlot.Text = "最初の系列をXデータとしてXYプロットする(&X)"
        Me.chkXYPlot.UseVisualStyleBackColor = True
        '
        'chkLast
        '
        Me.chkLast.AutoSize = True
        Me.chkLast.Location = New System.Drawing.Point(34, 108)
        Me.chkLast.Name = "chkLast"
        Me.chkLast.Size = New System.Drawing.Size(276, 17)
        Me.chkLast.TabIndex = 5
        Me.chkLast.Text = "最後の系列だけをYデータとしてXYプロットする(&Q)"
        Me.chkLast.UseVisualStyleBackColor = True
        '
        'chkSwapXandY
        '
        Me.chkSwapXandY.AutoSize = True
        Me.chkSwapXandY.Location = New System.Drawing.Point(34, 131)
        Me.chkSwapXandY.Name = "chkSwapXandY"
        Me.chkSwapXandY.Size = New System.Drawing.Size(187, 17)
        Me.chkSwapXandY.TabIndex = 6
        Me.chkSwapXandY.Text = "XデータとYデータを交換する(&W)"
        Me.chkSwapXandY.UseVisualStyleBackColor = True
        '
        'chkUseSettings
        '
        Me.chkUseSettings.AutoSize = True
        Me.chkUseSettings.Location = New System.Drawing.Point(12, 158)
        Me.chkUseSettings.Name = "chkUseSettings"
        Me.chkUseSettings.Size = New System.Drawing.Size(137, 17)
        Me.chkUseSettings.TabIndex = 7
        Me.chkUseSettings.Text = "スタイルを適用する(&L)"
        Me.chkUseSettings.UseVisualStyleBackColor = True
        '
        'cmdSeries
        '
        Me.cmdSeries.Location = New System.Drawing.Point(164, 153)
        Me.cmdSeries.Name = "cmdSeries"
        Me.cmdSeries.Size = New System.Drawing.Size(146, 24)
        Me.cmdSeries.TabIndex = 8
        Me.cmdSeries.Text = "スタイルの設定(&A)..."
        Me.ToolTip1.SetToolTip(Me.cmdSeries, "系列ごとの線のスタイルを設定します。")
        Me.cmdSeries.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(320, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(320, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(320, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 11
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdError
        '
        Me.cmdError.Location = New System.Drawing.Point(164, 179)
        Me.cmdError.Name = "cmdError"
        Me.cmdError.Size = New System.Drawing.Size(146, 24)
        Me.cmdError.TabIndex = 13
        Me.cmdError.Text = "エラーバーの設定(&O)..."
        Me.ToolTip1.SetToolTip(Me.cmdError, "エラーバーの系列を設定します。")
        Me.cmdError.UseVisualStyleBackColor = True
        '
        'chkErrBars
        '
        Me.chkErrBars.AutoSize = True
        Me.chkErrBars.Location = New System.Drawing.Point(12, 184)
        Me.chkErrBars.Name = "chkErrBars"
        Me.chkErrBars.Size = New System.Drawing.Size(150, 17)
        Me.chkErrBars.TabIndex = 12
        Me.chkErrBars.Text = "エラーバーを表示する(&E)"
        Me.chkErrBars.UseVisualStyleBackColor = True
        '
        'frmLinkedLine
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(429, 212)
        Me.Controls.Add(Me.cmdError)
        Me.Controls.Add(Me.chkErrBars)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdSeries)
        Me.Controls.Add(Me.chkUseSettings)
        Me.Controls.Add(Me.chkSwapXandY)
        Me.Controls.Add(Me.chkLast)
        Me.Controls.Add(Me.chkXYPlot)
        Me.Controls.Add(Me.optColRow_1)
        Me.Controls.Add(Me.optColRow_0)
        Me.Controls.Add(Me.lblRange)
        Me.Controls.Add(Me.lblLinkInfo)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLinkedLine"
        Me.Text = "テーブルからリンク貼り付け"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblLinkInfo As Label
    Friend WithEvents lblRange As Label
    Friend WithEvents optColRow_0 As RadioButton
    Friend WithEvents optColRow_1 As RadioButton
    Friend WithEvents chkXYPlot As CheckBox
    Friend WithEvents chkLast As CheckBox
    Friend WithEvents chkSwapXandY As CheckBox
    Friend WithEvents chkUseSettings As CheckBox
    Friend WithEvents cmdSeries As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents chkErrBars As CheckBox
    Friend WithEvents cmdError As Button
End Class
