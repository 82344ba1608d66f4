<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClipboard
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.chkSkipRows = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkSkipCols = New System.Windows.Forms.CheckBox()
        Me.txtSkipRows = New MetafileComposer.SpinButton()
        Me.txtSkipCols = New MetafileComposer.SpinButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkSkipRows
        '
        Me.chkSkipRows.AutoSize = True
        Me.chkSkipRows.Checked = True
        Me.chkSkipRows.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSkipRows.Location = New System.Drawing.Point(12, 172)
        Me.chkSkipRows.Name = "chkSkipRows"
        Me.chkSkipRows.Size = New System.Drawing.Size(125, 17)
        Me.chkSkipRows.TabIndex = 1
        Me.chkSkipRows.Text = "行を読み飛ばす(&R)"
        Me.chkSkipRows.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(12, 29)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(409, 133)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "クリップボードの内容を数値に変換できません。"
        '
        'chkSkipCols
        '
        Me.chkSkipCols.AutoSize = True
        Me.chkSkipCols.Location = New System.Drawing.Point(12, 196)
        Me.chkSkipCols.Name = "chkSkipCols"
        Me.chkSkipCols.Size = New System.Drawing.Size(126, 17)
        Me.chkSkipCols.TabIndex = 3
        Me.chkSkipCols.Text = "列を読み飛ばす(&C)"
        Me.chkSkipCols.UseVisualStyleBackColor = True
        '
        'txtSkipRows
        '
        Me.txtSkipRows.DisableF2Edit = False
        Me.txtSkipRows.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSkipRows.Location = New System.Drawing.Point(143, 170)
        Me.txtSkipRows.Maximum = 32767.0!
        Me.txtSkipRows.Minimum = 1.0!
        Me.txtSkipRows.Name = "txtSkipRows"
        Me.txtSkipRows.Size = New System.Drawing.Size(88, 20)
        Me.txtSkipRows.SmallChange = 1.0!
        Me.txtSkipRows.SpinDisabled = False
        Me.txtSkipRows.TabIndex = 2
        Me.txtSkipRows.Text = "1"
        Me.txtSkipRows.ToolTipString = "読み飛ばす行数"
        '
        'txtSkipCols
        '
        Me.txtSkipCols.DisableF2Edit = False
        Me.txtSkipCols.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSkipCols.Location = New System.Drawing.Point(143, 194)
        Me.txtSkipCols.Maximum = 32767.0!
        Me.txtSkipCols.Minimum = 1.0!
        Me.txtSkipCols.Name = "txtSkipCols"
        Me.txtSkipCols.Size = New System.Drawing.Size(88, 20)
        Me.txtSkipCols.SmallChange = 1.0!
        Me.txtSkipCols.SpinDisabled = False
        Me.txtSkipCols.TabIndex = 4
        Me.txtSkipCols.Text = "1"
        Me.txtSkipCols.ToolTipString = "読み飛ばす列数"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(301, 168)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(120, 24)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "再試行"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(301, 192)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(120, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmClipboard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(433, 225)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtSkipCols)
        Me.Controls.Add(Me.txtSkipRows)
        Me.Controls.Add(Me.chkSkipCols)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.chkSkipRows)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClipboard"
        Me.Text = "クリップボードの読み込み"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkSkipRows As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkSkipCols As System.Windows.Forms.CheckBox
    Friend WithEvents txtSkipRows As SpinButton
    Friend WithEvents txtSkipCols As SpinButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
