<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColorButton
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    ' メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' Windows フォーム デザイナを使用して変更できます。  
    ' コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.PopupMenuColor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopupMenuCopyRGB = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenuPasteRGB = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PopupMenuColor.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.ContextMenuStrip = Me.PopupMenuColor
        Me.ComboBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBox1.DropDownHeight = 1
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.IntegralHeight = False
        Me.ComboBox1.Location = New System.Drawing.Point(0, 0)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(108, 20)
        Me.ComboBox1.TabIndex = 0
        '
        'PopupMenuColor
        '
        Me.PopupMenuColor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopupMenuCopyRGB, Me.PopupMenuPasteRGB})
        Me.PopupMenuColor.Name = "PopupMenuColor"
        Me.PopupMenuColor.Size = New System.Drawing.Size(247, 48)
        '
        'PopupMenuCopyRGB
        '
        Me.PopupMenuCopyRGB.Name = "PopupMenuCopyRGB"
        Me.PopupMenuCopyRGB.Size = New System.Drawing.Size(246, 22)
        Me.PopupMenuCopyRGB.Text = "RGBの値をクリップボードにコピー"
        '
        'PopupMenuPasteRGB
        '
        Me.PopupMenuPasteRGB.Name = "PopupMenuPasteRGB"
        Me.PopupMenuPasteRGB.Size = New System.Drawing.Size(246, 22)
        Me.PopupMenuPasteRGB.Text = "RGBの値をクリップボードから貼り付け"
        '
        'Timer1
        '
        '
        'ToolTip1
        '
        '
        'ColorButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ComboBox1)
        Me.Name = "ColorButton"
        Me.PopupMenuColor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PopupMenuColor As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopupMenuCopyRGB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenuPasteRGB As System.Windows.Forms.ToolStripMenuItem

End Class
