Imports System.ComponentModel
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmGetTimeSeries
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkChooseCenter = New System.Windows.Forms.CheckBox()
        Me.optMiddleLeftRight = New System.Windows.Forms.RadioButton()
        Me.optMiddleUpDown = New System.Windows.Forms.RadioButton()
        Me.optRightLeft = New System.Windows.Forms.RadioButton()
        Me.optLeftRight = New System.Windows.Forms.RadioButton()
        Me.optBottomUp = New System.Windows.Forms.RadioButton()
        Me.optTopDown = New System.Windows.Forms.RadioButton()
        Me.ColButton1 = New MetafileComposer.ColorButton()
        Me.optThisColor = New System.Windows.Forms.RadioButton()
        Me.optOtherColor = New System.Windows.Forms.RadioButton()
        Me.chkAdvanced = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtBlue = New MetafileComposer.XText()
        Me.txtGreen = New MetafileComposer.XText()
        Me.txtRed = New MetafileComposer.XText()
        Me.optOrColor = New System.Windows.Forms.RadioButton()
        Me.optAndColor = New System.Windows.Forms.RadioButton()
        Me.chkBlue = New System.Windows.Forms.CheckBox()
        Me.chkGreen = New System.Windows.Forms.CheckBox()
        Me.chkRed = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtNumPoints = New MetafileComposer.XText()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkChooseCenter)
        Me.GroupBox1.Controls.Add(Me.optMiddleLeftRight)
        Me.GroupBox1.Controls.Add(Me.optMiddleUpDown)
        Me.GroupBox1.Controls.Add(Me.optRightLeft)
        Me.GroupBox1.Controls.Add(Me.optLeftRight)
        Me.GroupBox1.Controls.Add(Me.optBottomUp)
        Me.GroupBox1.Controls.Add(Me.optTopDown)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(264, 112)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "頂点の探索方向(&D):"
        '
        'chkChooseCenter
        '
        Me.chkChooseCenter.AutoSize = True
        Me.chkChooseCenter.Location = New System.Drawing.Point(12, 84)
        Me.chkChooseCenter.Name = "chkChooseCenter"
        Me.chkChooseCenter.Size = New System.Drawing.Size(143, 17)
        Me.chkChooseCenter.TabIndex = 6
        Me.chkChooseCenter.Text = "線幅の中央を取得(&M)"
        Me.chkChooseCenter.UseVisualStyleBackColor = True
        '
        'optMiddleLeftRight
        '
        Me.optMiddleLeftRight.AutoSize = True
        Me.optMiddleLeftRight.Location = New System.Drawing.Point(136, 60)
        Me.optMiddleLeftRight.Name = "optMiddleLeftRight"
        Me.optMiddleLeftRight.Size = New System.Drawing.Size(108, 17)
        Me.optMiddleLeftRight.TabIndex = 5
        Me.optMiddleLeftRight.Text = "中央から左右へ"
        Me.optMiddleLeftRight.UseVisualStyleBackColor = True
        '
        'optMiddleUpDown
        '
        Me.optMiddleUpDown.AutoSize = True
        Me.optMiddleUpDown.Location = New System.Drawing.Point(12, 60)
        Me.optMiddleUpDown.Name = "optMiddleUpDown"
        Me.optMiddleUpDown.Size = New System.Drawing.Size(108, 17)
        Me.optMiddleUpDown.TabIndex = 4
        Me.optMiddleUpDown.Text = "中央から上下へ"
        Me.optMiddleUpDown.UseVisualStyleBackColor = True
        '
        'optRightLeft
        '
        Me.optRightLeft.AutoSize = True
        Me.optRightLeft.Location = New System.Drawing.Point(136, 40)
        Me.optRightLeft.Name = "optRightLeft"
        Me.optRightLeft.Size = New System.Drawing.Size(82, 17)
        Me.optRightLeft.TabIndex = 3
        Me.optRightLeft.Text = "右から左へ"
        Me.optRightLeft.UseVisualStyleBackColor = True
        '
        'optLeftRight
        '
        Me.optLeftRight.AutoSize = True
        Me.optLeftRight.Location = New System.Drawing.Point(12, 40)
        Me.optLeftRight.Name = "optLeftRight"
        Me.optLeftRight.Size = New System.Drawing.Size(82, 17)
        Me.optLeftRight.TabIndex = 2
        Me.optLeftRight.Text = "左から右へ"
        Me.optLeftRight.UseVisualStyleBackColor = True
        '
        'optBottomUp
        '
        Me.optBottomUp.AutoSize = True
        Me.optBottomUp.Location = New System.Drawing.Point(136, 20)
        Me.optBottomUp.Name = "optBottomUp"
        Me.optBottomUp.Size = New System.Drawing.Size(82, 17)
        Me.optBottomUp.TabIndex = 1
        Me.optBottomUp.Text = "下から上へ"
        Me.optBottomUp.UseVisualStyleBackColor = True
        '
        'optTopDown
        '
        Me.optTopDown.AutoSize = True
        Me.optTopDown.Checked = True
        Me.optTopDown.Location = New System.Drawing.Point(12, 20)
        Me.optTopDown.Name = "optTopDown"
        Me.optTopDown.Size = New System.Drawing.Size(82, 17)
        Me.optTopDown.TabIndex = 0
        Me.optTopDown.TabStop = True
        Me.optTopDown.Text = "上から下へ"
        Me.optTopDown.UseVisualStyleBackColor = True
        '
        'ColButton1
        '
        Me.ColButton1.Color = 0
        Me.ColButton1.Color2 = 0
        Me.ColButton1.DefaultColor = System.Drawing.Color.Black
        Me.ColButton1.DisableTransparent = False
        Me.ColButton1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ColButton1.Location = New System.Drawing.Point(12, 132)
        Me.ColButton1.Name = "ColButton1"
        Me.ColButton1.Size = New System.Drawing.Size(100, 22)
        Me.ColButton1.TabIndex = 1
        Me.ColButton1.ToolTipString = ""
        Me.ColButton1.Transparent = False
        '
        'optThisColor
        '
        Me.optThisColor.AutoSize = True
        Me.optThisColor.Checked = True
        Me.optThisColor.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optThisColor.Location = New System.Drawing.Point(124, 132)
        Me.optThisColor.Name = "optThisColor"
        Me.optThisColor.Size = New System.Drawing.Size(111, 17)
        Me.optThisColor.TabIndex = 2
        Me.optThisColor.TabStop = True
        Me.optThisColor.Text = "この色を探索(&C)"
        Me.optThisColor.UseVisualStyleBackColor = True
        '
        'optOtherColor
        '
        Me.optOtherColor.AutoSize = True
        Me.optOtherColor.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optOtherColor.Location = New System.Drawing.Point(124, 152)
        Me.optOtherColor.Name = "optOtherColor"
        Me.optOtherColor.Size = New System.Drawing.Size(157, 17)
        Me.optOtherColor.TabIndex = 3
        Me.optOtherColor.Text = "この色でない色を探索(&O)"
        Me.optOtherColor.UseVisualStyleBackColor = True
        '
        'chkAdvanced
        '
        Me.chkAdvanced.AutoSize = True
        Me.chkAdvanced.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkAdvanced.Location = New System.Drawing.Point(12, 172)
        Me.chkAdvanced.Name = "chkAdvanced"
        Me.chkAdvanced.Size = New System.Drawing.Size(131, 17)
        Me.chkAdvanced.TabIndex = 4
        Me.chkAdvanced.Text = "高度な探索条件(&V)"
        Me.chkAdvanced.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtBlue)
        Me.GroupBox2.Controls.Add(Me.txtGreen)
        Me.GroupBox2.Controls.Add(Me.txtRed)
        Me.GroupBox2.Controls.Add(Me.optOrColor)
        Me.GroupBox2.Controls.Add(Me.optAndColor)
        Me.GroupBox2.Controls.Add(Me.chkBlue)
        Me.GroupBox2.Controls.Add(Me.chkGreen)
        Me.GroupBox2.Controls.Add(Me.chkRed)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 196)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(264, 152)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "検査対象の色要素と閾値:"
        '
        'txtBlue
        '
        Me.txtBlue.DisableAutoSelect = False
        Me.txtBlue.DisableF2Edit = False
        Me.txtBlue.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBlue.HandleReturn = False
        Me.txtBlue.Location = New System.Drawing.Point(88, 72)
        Me.txtBlue.Name = "txtBlue"
        Me.txtBlue.Size = New System.Drawing.Size(100, 20)
        Me.txtBlue.TabIndex = 5
        Me.txtBlue.Text = "<128"
        Me.ToolTip1.SetToolTip(Me.txtBlue, "指定した値よりも暗い点を検出するときは <、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "明るい点を検出するときは >、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "完全に一致する" &
        "点を検出するときは == を値の前に付けます。")
        '
        'txtGreen
        '
        Me.txtGreen.DisableAutoSelect = False
        Me.txtGreen.DisableF2Edit = False
        Me.txtGreen.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGreen.HandleReturn = False
        Me.txtGreen.Location = New System.Drawing.Point(88, 48)
        Me.txtGreen.Name = "txtGreen"
        Me.txtGreen.Size = New System.Drawing.Size(100, 20)
        Me.txtGreen.TabIndex = 3
        Me.txtGreen.Text = "<128"
        Me.ToolTip1.SetToolTip(Me.txtGreen, "指定した値よりも暗い点を検出するときは <、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "明るい点を検出するときは >、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "完全に一致する" &
        "点を検出するときは == を値の前に付けます。")
        '
        'txtRed
        '
        Me.txtRed.DisableAutoSelect = False
        Me.txtRed.DisableF2Edit = False
        Me.txtRed.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRed.HandleReturn = False
        Me.txtRed.Location = New System.Drawing.Point(88, 24)
        Me.txtRed.Name = "txtRed"
        Me.txtRed.Size = New System.Drawing.Size(100, 20)
        Me.txtRed.TabIndex = 1
        Me.txtRed.Text = "<128"
        Me.ToolTip1.SetToolTip(Me.txtRed, "指定した値よりも暗い点を検出するときは <、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "明るい点を検出するときは >、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "完全に一致する" &
        "点を検出するときは == を値の前に付けます。")
        '
        'optOrColor
        '
        Me.optOrColor.AutoSize = True
        Me.optOrColor.Enabled = False
        Me.optOrColor.Location = New System.Drawing.Point(12, 124)
        Me.optOrColor.Name = "optOrColor"
        Me.optOrColor.Size = New System.Drawing.Size(216, 17)
        Me.optOrColor.TabIndex = 7
        Me.optOrColor.Text = "いずれかの条件を満たす点を探索(&Y)"
        Me.optOrColor.UseVisualStyleBackColor = True
        '
        'optAndColor
        '
        Me.optAndColor.AutoSize = True
        Me.optAndColor.Checked = True
        Me.optAndColor.Enabled = False
        Me.optAndColor.Location = New System.Drawing.Point(12, 100)
        Me.optAndColor.Name = "optAndColor"
        Me.optAndColor.Size = New System.Drawing.Size(203, 17)
        Me.optAndColor.TabIndex = 6
        Me.optAndColor.TabStop = True
        Me.optAndColor.Text = "すべての条件を満たす色を探索(&A)"
        Me.optAndColor.UseVisualStyleBackColor = True
        '
        'chkBlue
        '
        Me.chkBlue.AutoSize = True
        Me.chkBlue.Checked = True
        Me.chkBlue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBlue.Enabled = False
        Me.chkBlue.Location = New System.Drawing.Point(12, 76)
        Me.chkBlue.Name = "chkBlue"
        Me.chkBlue.Size = New System.Drawing.Size(55, 17)
        Me.chkBlue.TabIndex = 4
        Me.chkBlue.Text = "青(&B)"
        Me.chkBlue.UseVisualStyleBackColor = True
        '
        'chkGreen
        '
        Me.chkGreen.AutoSize = True
        Me.chkGreen.Checked = True
        Me.chkGreen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGreen.Enabled = False
        Me.chkGreen.Location = New System.Drawing.Point(12, 52)
        Me.chkGreen.Name = "chkGreen"
        Me.chkGreen.Size = New System.Drawing.Size(56, 17)
        Me.chkGreen.TabIndex = 2
        Me.chkGreen.Text = "緑(&G)"
        Me.chkGreen.UseVisualStyleBackColor = True
        '
        'chkRed
        '
        Me.chkRed.AutoSize = True
        Me.chkRed.Checked = True
        Me.chkRed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRed.Enabled = False
        Me.chkRed.Location = New System.Drawing.Point(12, 28)
        Me.chkRed.Name = "chkRed"
        Me.chkRed.Size = New System.Drawing.Size(55, 17)
        Me.chkRed.TabIndex = 0
        Me.chkRed.Text = "赤(&R)"
        Me.chkRed.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 360)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "作成点数(&N):"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(284, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(284, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txtNumPoints
        '
        Me.txtNumPoints.DisableAutoSelect = False
        Me.txtNumPoints.DisableF2Edit = False
        Me.txtNumPoints.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNumPoints.HandleReturn = False
        Me.txtNumPoints.Location = New System.Drawing.Point(100, 356)
        Me.txtNumPoints.Name = "txtNumPoints"
        Me.txtNumPoints.Size = New System.Drawing.Size(100, 20)
        Me.txtNumPoints.TabIndex = 7
        Me.txtNumPoints.Text = "1000"
        '
        'frmGetTimeSeries
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(390, 385)
        Me.Controls.Add(Me.txtNumPoints)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.chkAdvanced)
        Me.Controls.Add(Me.optOtherColor)
        Me.Controls.Add(Me.optThisColor)
        Me.Controls.Add(Me.ColButton1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGetTimeSeries"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "折れ線のトレース"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents optRightLeft As RadioButton
    Friend WithEvents optLeftRight As RadioButton
    Friend WithEvents optBottomUp As RadioButton
    Friend WithEvents optTopDown As RadioButton
    Friend WithEvents chkChooseCenter As CheckBox
    Friend WithEvents optMiddleLeftRight As RadioButton
    Friend WithEvents optMiddleUpDown As RadioButton
    Friend WithEvents ColButton1 As ColorButton
    Friend WithEvents optThisColor As RadioButton
    Friend WithEvents optOtherColor As RadioButton
    Friend WithEvents chkAdvanced As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkRed As CheckBox
    Friend WithEvents optAndColor As RadioButton
    Friend WithEvents chkBlue As CheckBox
    Friend WithEvents chkGreen As CheckBox
    Friend WithEvents optOrColor As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents txtBlue As XText
    Friend WithEvents txtGreen As XText
    Friend WithEvents txtRed As XText
    Friend WithEvents txtNumPoints As XText
    Friend WithEvents ToolTip1 As ToolTip
End Class
