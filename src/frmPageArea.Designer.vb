<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPageArea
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtMarkerAdjust = New SpinButton()
        Me.txtLineAdjust = New SpinButton()
        Me.cmdMove = New System.Windows.Forms.Button()
        Me.txtPageName = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ページ名(&P):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "線幅の補正(&L):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "頂点図形の補正(&V):"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Picture1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 184)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "説明:"
        '
        'Picture1
        '
        Me.Picture1.Location = New System.Drawing.Point(8, 20)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(312, 156)
        Me.Picture1.TabIndex = 0
        Me.Picture1.TabStop = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(224, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(112, 24)
        Me.cmdHelp.TabIndex = 9
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(224, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(112, 24)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(224, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(112, 24)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txtMarkerAdjust
        '
        Me.txtMarkerAdjust.DisableF2Edit = False
        Me.txtMarkerAdjust.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMarkerAdjust.Location = New System.Drawing.Point(132, 56)
        Me.txtMarkerAdjust.Maximum = 32767.0!
        Me.txtMarkerAdjust.Minimum = 0!
        Me.txtMarkerAdjust.Name = "txtMarkerAdjust"
        Me.txtMarkerAdjust.Size = New System.Drawing.Size(84, 20)
        Me.txtMarkerAdjust.SmallChange = 10.0!
        Me.txtMarkerAdjust.SpinDisabled = False
        Me.txtMarkerAdjust.TabIndex = 5
        Me.txtMarkerAdjust.Text = "50"
        Me.txtMarkerAdjust.ToolTipString = ""
        '
        'txtLineAdjust
        '
        Me.txtLineAdjust.DisableF2Edit = False
        Me.txtLineAdjust.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLineAdjust.Location = New System.Drawing.Point(132, 32)
        Me.txtLineAdjust.Maximum = 32767.0!
        Me.txtLineAdjust.Minimum = 0!
        Me.txtLineAdjust.Name = "txtLineAdjust"
        Me.txtLineAdjust.Size = New System.Drawing.Size(84, 20)
        Me.txtLineAdjust.SmallChange = 10.0!
        Me.txtLineAdjust.SpinDisabled = False
        Me.txtLineAdjust.TabIndex = 3
        Me.txtLineAdjust.Text = "50"
        Me.txtLineAdjust.ToolTipString = ""
        '
        'cmdMove
        '
        Me.cmdMove.Location = New System.Drawing.Point(224, 86)
        Me.cmdMove.Name = "cmdMove"
        Me.cmdMove.Size = New System.Drawing.Size(112, 24)
        Me.cmdMove.TabIndex = 10
        Me.cmdMove.Text = "ページに移動(&M)"
        Me.cmdMove.UseVisualStyleBackColor = True
        '
        'txtPageName
        '
        Me.txtPageName.FormattingEnabled = True
        Me.txtPageName.Location = New System.Drawing.Point(85, 8)
        Me.txtPageName.Name = "txtPageName"
        Me.txtPageName.Size = New System.Drawing.Size(131, 21)
        Me.txtPageName.TabIndex = 1
        '
        'frmPageArea
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(342, 328)
        Me.Controls.Add(Me.txtPageName)
        Me.Controls.Add(Me.cmdMove)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtMarkerAdjust)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtLineAdjust)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPageArea"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "他ページの表示"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtLineAdjust As SpinButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMarkerAdjust As SpinButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdMove As Button
    Friend WithEvents txtPageName As ComboBox
End Class
