<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPicShow
#Region "Windows フォーム デザイナーで生成されたコード "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    'フォームは、コンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuShowRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuShowLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuShowDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuShowUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCloseOthers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCloseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuShowLeftTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuShowRightDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuPrev = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuShowRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShowLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShowDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShowUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuShowLeftTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuShowRightDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuCloseOthers = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCloseAll = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuPopup.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(121, 108)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(145, 116)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'MenuPopup
        '
        Me.MenuPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuPrev, Me.MenuNext, Me.ToolStripSeparator1, Me.MenuShowRight, Me.MenuShowLeft, Me.MenuShowDown, Me.MenuShowUp, Me.ToolStripSeparator2, Me.MenuShowLeftTop, Me.MenuShowRightDown, Me.ToolStripSeparator3, Me.MenuCloseOthers, Me.MenuCloseAll})
        Me.MenuPopup.Name = "MenuPopup"
        Me.MenuPopup.Size = New System.Drawing.Size(302, 242)
        '
        'MenuPrev
        '
        Me.MenuPrev.Name = "MenuPrev"
        Me.MenuPrev.Size = New System.Drawing.Size(301, 22)
        Me.MenuPrev.Text = "前のページの同じ位置のピクチャーを表示(&B)"
        '
        'MenuNext
        '
        Me.MenuNext.Name = "MenuNext"
        Me.MenuNext.Size = New System.Drawing.Size(301, 22)
        Me.MenuNext.Text = "次のページの同じ位置のピクチャーを表示(&N)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(298, 6)
        '
        'MenuShowRight
        '
        Me.MenuShowRight.Name = "MenuShowRight"
        Me.MenuShowRight.Size = New System.Drawing.Size(301, 22)
        Me.MenuShowRight.Text = "右のピクチャーを表示(左下に折り返して探索)(&R)"
        '
        'MenuShowLeft
        '
        Me.MenuShowLeft.Name = "MenuShowLeft"
        Me.MenuShowLeft.Size = New System.Drawing.Size(301, 22)
        Me.MenuShowLeft.Text = "左のピクチャーを表示(右上に折り返して探索)(&L)"
        '
        'MenuShowDown
        '
        Me.MenuShowDown.Name = "MenuShowDown"
        Me.MenuShowDown.Size = New System.Drawing.Size(301, 22)
        Me.MenuShowDown.Text = "下のピクチャーを表示(右上に折り返して探索)(&D)"
        '
        'MenuShowUp
        '
        Me.MenuShowUp.Name = "MenuShowUp"
        Me.MenuShowUp.Size = New System.Drawing.Size(301, 22)
        Me.MenuShowUp.Text = "上のピクチャーを表示(左下に折り返して探索)(&U)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(298, 6)
        '
        'MenuShowLeftTop
        '
        Me.MenuShowLeftTop.Name = "MenuShowLeftTop"
        Me.MenuShowLeftTop.Size = New System.Drawing.Size(301, 22)
        Me.MenuShowLeftTop.Text = "左上端のピクチャーを表示(&F)"
        '
        'MenuShowRightDown
        '
        Me.MenuShowRightDown.Name = "MenuShowRightDown"
        Me.MenuShowRightDown.Size = New System.Drawing.Size(301, 22)
        Me.MenuShowRightDown.Text = "右下端のピクチャーを表示(&G)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(298, 6)
        '
        'MenuCloseOthers
        '
        Me.MenuCloseOthers.Name = "MenuCloseOthers"
        Me.MenuCloseOthers.Size = New System.Drawing.Size(301, 22)
        Me.MenuCloseOthers.Text = "他のピクチャーを閉じる(&C)"
        '
        'MenuCloseAll
        '
        Me.MenuCloseAll.Name = "MenuCloseAll"
        Me.MenuCloseAll.Size = New System.Drawing.Size(301, 22)
        Me.MenuCloseAll.Text = "すべてのピクチャーを閉じる(&A)"
        '
        'frmPicShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(493, 379)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmPicShow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmPicShow"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuPopup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
