<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopyVertexData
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    ' Windows フォーム デザイナーを使用して変更できます。  
    ' コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtMaxRepeat = New MetafileComposer.XText()
        Me.txtStepLength = New MetafileComposer.XText()
        Me.txtStartIndex = New MetafileComposer.XText()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.optAverage = New System.Windows.Forms.RadioButton()
        Me.optMaxValue = New System.Windows.Forms.RadioButton()
        Me.optMinValue = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.optMinIndex = New System.Windows.Forms.RadioButton()
        Me.optMaxIndex = New System.Windows.Forms.RadioButton()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.txtOffset = New MetafileComposer.XText()
        Me.txtNumAverage = New MetafileComposer.XText()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkCopyX = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(222, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "1. セグメント内の計算開始インデックス(&S):"
        '
        'ToolTip1
        '
        '
        'txtMaxRepeat
        '
        Me.txtMaxRepeat.DisableAutoSelect = False
        Me.txtMaxRepeat.DisableF2Edit = False
        Me.txtMaxRepeat.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMaxRepeat.HandleReturn = False
        Me.txtMaxRepeat.Location = New System.Drawing.Point(339, 78)
        Me.txtMaxRepeat.Name = "txtMaxRepeat"
        Me.txtMaxRepeat.Size = New System.Drawing.Size(88, 20)
        Me.txtMaxRepeat.TabIndex = 7
        Me.txtMaxRepeat.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtMaxRepeat, "0のときは最後まで繰り返す。")
        '
        'txtStepLength
        '
        Me.txtStepLength.DisableAutoSelect = False
        Me.txtStepLength.DisableF2Edit = False
        Me.txtStepLength.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStepLength.HandleReturn = False
        Me.txtStepLength.Location = New System.Drawing.Point(339, 54)
        Me.txtStepLength.Name = "txtStepLength"
        Me.txtStepLength.Size = New System.Drawing.Size(88, 20)
        Me.txtStepLength.TabIndex = 5
        Me.txtStepLength.Text = "600"
        Me.ToolTip1.SetToolTip(Me.txtStepLength, "繰り返すときのステップ長(点数)。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "0のときは繰り返さない。")
        '
        'txtStartIndex
        '
        Me.txtStartIndex.DisableAutoSelect = False
        Me.txtStartIndex.DisableF2Edit = False
        Me.txtStartIndex.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStartIndex.HandleReturn = False
        Me.txtStartIndex.Location = New System.Drawing.Point(339, 6)
        Me.txtStartIndex.Name = "txtStartIndex"
        Me.txtStartIndex.Size = New System.Drawing.Size(88, 20)
        Me.txtStartIndex.TabIndex = 1
        Me.txtStartIndex.Text = "0"
        Me.ToolTip1.SetToolTip(Me.txtStartIndex, "各区間内の処理開始インデックス。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "最初の点のインデックスは0。")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "2. 処理する点数(&N):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "3. セグメント長(&L)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(138, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "4. 最大のセグメント数(&M)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(277, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "5. オフセット(最初のセグメントの開始インデックス) (&O)"
        '
        'optAverage
        '
        Me.optAverage.AutoSize = True
        Me.optAverage.Checked = True
        Me.optAverage.Location = New System.Drawing.Point(12, 132)
        Me.optAverage.Name = "optAverage"
        Me.optAverage.Size = New System.Drawing.Size(164, 17)
        Me.optAverage.TabIndex = 11
        Me.optAverage.TabStop = True
        Me.optAverage.Text = "処理する範囲の平均値(&A)"
        Me.optAverage.UseVisualStyleBackColor = True
        '
        'optMaxValue
        '
        Me.optMaxValue.AutoSize = True
        Me.optMaxValue.Location = New System.Drawing.Point(12, 152)
        Me.optMaxValue.Name = "optMaxValue"
        Me.optMaxValue.Size = New System.Drawing.Size(164, 17)
        Me.optMaxValue.TabIndex = 12
        Me.optMaxValue.Text = "処理する範囲の最大値(&B)"
        Me.optMaxValue.UseVisualStyleBackColor = True
        '
        'optMinValue
        '
        Me.optMinValue.AutoSize = True
        Me.optMinValue.Location = New System.Drawing.Point(12, 172)
        Me.optMinValue.Name = "optMinValue"
        Me.optMinValue.Size = New System.Drawing.Size(165, 17)
        Me.optMinValue.TabIndex = 13
        Me.optMinValue.Text = "処理する範囲の最小値(&C)"
        Me.optMinValue.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(439, 6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(439, 32)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'optMinIndex
        '
        Me.optMinIndex.AutoSize = True
        Me.optMinIndex.Location = New System.Drawing.Point(12, 212)
        Me.optMinIndex.Name = "optMinIndex"
        Me.optMinIndex.Size = New System.Drawing.Size(231, 17)
        Me.optMinIndex.TabIndex = 17
        Me.optMinIndex.Text = "処理する範囲の最小値のインデックス(&E)"
        Me.optMinIndex.UseVisualStyleBackColor = True
        '
        'optMaxIndex
        '
        Me.optMaxIndex.AutoSize = True
        Me.optMaxIndex.Location = New System.Drawing.Point(12, 192)
        Me.optMaxIndex.Name = "optMaxIndex"
        Me.optMaxIndex.Size = New System.Drawing.Size(232, 17)
        Me.optMaxIndex.TabIndex = 16
        Me.optMaxIndex.Text = "処理する範囲の最大値のインデックス(&D)"
        Me.optMaxIndex.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(439, 58)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 18
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 232)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(176, 17)
        Me.RadioButton1.TabIndex = 19
        Me.RadioButton1.Text = "処理する範囲の標準偏差(&F)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'txtOffset
        '
        Me.txtOffset.DisableAutoSelect = False
        Me.txtOffset.DisableF2Edit = False
        Me.txtOffset.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOffset.HandleReturn = False
        Me.txtOffset.Location = New System.Drawing.Point(339, 102)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(88, 20)
        Me.txtOffset.TabIndex = 10
        Me.txtOffset.Text = "0"
        '
        'txtNumAverage
        '
        Me.txtNumAverage.DisableAutoSelect = False
        Me.txtNumAverage.DisableF2Edit = False
        Me.txtNumAverage.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumAverage.HandleReturn = False
        Me.txtNumAverage.Location = New System.Drawing.Point(339, 30)
        Me.txtNumAverage.Name = "txtNumAverage"
        Me.txtNumAverage.Size = New System.Drawing.Size(88, 20)
        Me.txtNumAverage.TabIndex = 3
        Me.txtNumAverage.Text = "100"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.d_copyyvalue
        Me.PictureBox1.Location = New System.Drawing.Point(274, 151)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(264, 96)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 20
        Me.PictureBox1.TabStop = False
        '
        'chkCopyX
        '
        Me.chkCopyX.AutoSize = True
        Me.chkCopyX.Location = New System.Drawing.Point(12, 258)
        Me.chkCopyX.Name = "chkCopyX"
        Me.chkCopyX.Size = New System.Drawing.Size(290, 17)
        Me.chkCopyX.TabIndex = 21
        Me.chkCopyX.Text = "処理する範囲のX座標の平均値と組にしてコピー(&X)"
        Me.chkCopyX.UseVisualStyleBackColor = True
        '
        'frmCopyVertexData
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(551, 287)
        Me.Controls.Add(Me.chkCopyX)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.optMinIndex)
        Me.Controls.Add(Me.optMaxIndex)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.optMinValue)
        Me.Controls.Add(Me.optMaxValue)
        Me.Controls.Add(Me.optAverage)
        Me.Controls.Add(Me.txtOffset)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtMaxRepeat)
        Me.Controls.Add(Me.txtStepLength)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtNumAverage)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtStartIndex)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopyVertexData"
        Me.Text = "頂点の数を指定してY値のコピー"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtStartIndex As MetafileComposer.XText
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNumAverage As MetafileComposer.XText
    Friend WithEvents txtStepLength As MetafileComposer.XText
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMaxRepeat As MetafileComposer.XText
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOffset As MetafileComposer.XText
    Friend WithEvents optAverage As System.Windows.Forms.RadioButton
    Friend WithEvents optMaxValue As System.Windows.Forms.RadioButton
    Friend WithEvents optMinValue As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents optMinIndex As System.Windows.Forms.RadioButton
    Friend WithEvents optMaxIndex As System.Windows.Forms.RadioButton
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkCopyX As System.Windows.Forms.CheckBox
End Class
