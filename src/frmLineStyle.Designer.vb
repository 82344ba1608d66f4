<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLineStyle
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナによって生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbStyle = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbWidth = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbPitch = New System.Windows.Forms.ComboBox()
        Me.ColButton1 = New ColorButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "線の種類(&S):"
        '
        'cmbStyle
        '
        Me.cmbStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStyle.FormattingEnabled = True
        Me.cmbStyle.Location = New System.Drawing.Point(120, 8)
        Me.cmbStyle.Name = "cmbStyle"
        Me.cmbStyle.Size = New System.Drawing.Size(100, 21)
        Me.cmbStyle.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "線の幅(&W):"
        '
        'cmbWidth
        '
        Me.cmbWidth.FormattingEnabled = True
        Me.cmbWidth.Location = New System.Drawing.Point(120, 32)
        Me.cmbWidth.Name = "cmbWidth"
        Me.cmbWidth.Size = New System.Drawing.Size(100, 21)
        Me.cmbWidth.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "線の色(&C):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "点線のピッチ(&P):"
        '
        'cmbPitch
        '
        Me.cmbPitch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPitch.FormattingEnabled = True
        Me.cmbPitch.Location = New System.Drawing.Point(120, 80)
        Me.cmbPitch.Name = "cmbPitch"
        Me.cmbPitch.Size = New System.Drawing.Size(100, 21)
        Me.cmbPitch.TabIndex = 7
        '
        'ColButton1
        '
        Me.ColButton1.Color = 0
        Me.ColButton1.Color2 = 0
        Me.ColButton1.DefaultColor = System.Drawing.Color.Black
        Me.ColButton1.DisableTransparent = False
        Me.ColButton1.Location = New System.Drawing.Point(120, 56)
        Me.ColButton1.Name = "ColButton1"
        Me.ColButton1.Size = New System.Drawing.Size(100, 21)
        Me.ColButton1.TabIndex = 5
        Me.ColButton1.ToolTipString = Nothing
        Me.ColButton1.Transparent = False
        '
        'frmLineStyle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(230, 111)
        Me.Controls.Add(Me.cmbPitch)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ColButton1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbWidth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbStyle)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLineStyle"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "線の設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbStyle As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbWidth As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ColButton1 As ColorButton
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbPitch As ComboBox
#End Region
End Class
