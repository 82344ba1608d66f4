<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMarker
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.imcMarker = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbMarkerWidth = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.chkIsometric = New System.Windows.Forms.CheckBox
        Me.colMarkerFill = New MetafileComposer.ColorButton
        Me.colMarkerLine = New MetafileComposer.ColorButton
        Me.cmbSize = New MetafileComposer.SpinButton
        Me.GroupBox1.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "マーカーの種類(&M):"
        '
        'imcMarker
        '
        Me.imcMarker.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.imcMarker.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.imcMarker.FormattingEnabled = True
        Me.imcMarker.IntegralHeight = False
        Me.imcMarker.Location = New System.Drawing.Point(118, 8)
        Me.imcMarker.Name = "imcMarker"
        Me.imcMarker.Size = New System.Drawing.Size(100, 21)
        Me.imcMarker.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "輪郭線の太さ(&W):"
        '
        'cmbMarkerWidth
        '
        Me.cmbMarkerWidth.FormattingEnabled = True
        Me.cmbMarkerWidth.Location = New System.Drawing.Point(118, 32)
        Me.cmbMarkerWidth.Name = "cmbMarkerWidth"
        Me.cmbMarkerWidth.Size = New System.Drawing.Size(100, 21)
        Me.cmbMarkerWidth.TabIndex = 3
        Me.cmbMarkerWidth.Text = "1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "輪郭線の色(&C):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "塗りつぶし(&F):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "サイズ(&S):"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(224, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(224, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.picPreview)
        Me.GroupBox1.Location = New System.Drawing.Point(224, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(96, 84)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プレビュー:"
        '
        'picPreview
        '
        Me.picPreview.Location = New System.Drawing.Point(12, 16)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(72, 60)
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'chkIsometric
        '
        Me.chkIsometric.AutoSize = True
        Me.chkIsometric.Location = New System.Drawing.Point(14, 132)
        Me.chkIsometric.Name = "chkIsometric"
        Me.chkIsometric.Size = New System.Drawing.Size(158, 17)
        Me.chkIsometric.TabIndex = 10
        Me.chkIsometric.Text = "頂点図形を正方に保つ(&I)"
        Me.chkIsometric.UseVisualStyleBackColor = True
        '
        'colMarkerFill
        '
        Me.colMarkerFill.Color = CType(0, Long)
        Me.colMarkerFill.Color2 = CType(0, Long)
        Me.colMarkerFill.DefaultColor = System.Drawing.Color.Black
        Me.colMarkerFill.DisableTransparent = False
        Me.colMarkerFill.Location = New System.Drawing.Point(118, 80)
        Me.colMarkerFill.Name = "colMarkerFill"
        Me.colMarkerFill.Size = New System.Drawing.Size(100, 21)
        Me.colMarkerFill.TabIndex = 7
        Me.colMarkerFill.ToolTipString = ""
        Me.colMarkerFill.Transparent = False
        '
        'colMarkerLine
        '
        Me.colMarkerLine.Color = CType(0, Long)
        Me.colMarkerLine.Color2 = CType(0, Long)
        Me.colMarkerLine.DefaultColor = System.Drawing.Color.Black
        Me.colMarkerLine.DisableTransparent = False
        Me.colMarkerLine.Location = New System.Drawing.Point(118, 56)
        Me.colMarkerLine.Name = "colMarkerLine"
        Me.colMarkerLine.Size = New System.Drawing.Size(100, 21)
        Me.colMarkerLine.TabIndex = 5
        Me.colMarkerLine.ToolTipString = ""
        Me.colMarkerLine.Transparent = False
        '
        'cmbSize
        '
        Me.cmbSize.DisableF2Edit = False
        Me.cmbSize.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSize.Location = New System.Drawing.Point(118, 104)
        Me.cmbSize.Maximum = 100
        Me.cmbSize.Minimum = 1
        Me.cmbSize.Name = "cmbSize"
        Me.cmbSize.Size = New System.Drawing.Size(100, 20)
        Me.cmbSize.SmallChange = 1
        Me.cmbSize.SpinDisabled = False
        Me.cmbSize.TabIndex = 9
        Me.cmbSize.Text = "10"
        Me.cmbSize.ToolTipString = Nothing
        '
        'frmMarker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(332, 157)
        Me.Controls.Add(Me.cmbSize)
        Me.Controls.Add(Me.chkIsometric)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.colMarkerFill)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.colMarkerLine)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbMarkerWidth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.imcMarker)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMarker"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "頂点図形の設定"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents imcMarker As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbMarkerWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents colMarkerLine As MetafileComposer.ColorButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents colMarkerFill As MetafileComposer.ColorButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents chkIsometric As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSize As MetafileComposer.SpinButton
End Class
