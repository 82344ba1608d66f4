<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopyCells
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optDelimCR = New System.Windows.Forms.RadioButton()
        Me.optDelimTab = New System.Windows.Forms.RadioButton()
        Me.chkCopyAsValue = New System.Windows.Forms.CheckBox()
        Me.chkInsertSpace = New System.Windows.Forms.CheckBox()
        Me.chkPageNum = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkLeftRight = New System.Windows.Forms.CheckBox()
        Me.chkTopBottom = New System.Windows.Forms.CheckBox()
        Me.chkSwap = New System.Windows.Forms.CheckBox()
        Me.chkColMatch = New System.Windows.Forms.CheckBox()
        Me.txtPageNum = New MetafileComposer.XText()
        Me.txtPages = New MetafileComposer.XText()
        Me.chkRowMatch = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "コピー元ページ(&P):"
        '
        'optDelimCR
        '
        Me.optDelimCR.AutoSize = True
        Me.optDelimCR.Checked = True
        Me.optDelimCR.Location = New System.Drawing.Point(8, 52)
        Me.optDelimCR.Name = "optDelimCR"
        Me.optDelimCR.Size = New System.Drawing.Size(162, 17)
        Me.optDelimCR.TabIndex = 2
        Me.optDelimCR.TabStop = True
        Me.optDelimCR.Text = "下に行を追加してコピー(&R)"
        Me.optDelimCR.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.optDelimCR.UseVisualStyleBackColor = True
        '
        'optDelimTab
        '
        Me.optDelimTab.AutoSize = True
        Me.optDelimTab.Location = New System.Drawing.Point(8, 72)
        Me.optDelimTab.Name = "optDelimTab"
        Me.optDelimTab.Size = New System.Drawing.Size(163, 17)
        Me.optDelimTab.TabIndex = 3
        Me.optDelimTab.Text = "右に列を追加してコピー(&C)"
        Me.optDelimTab.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.optDelimTab.UseVisualStyleBackColor = True
        '
        'chkCopyAsValue
        '
        Me.chkCopyAsValue.AutoSize = True
        Me.chkCopyAsValue.Checked = True
        Me.chkCopyAsValue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCopyAsValue.Location = New System.Drawing.Point(8, 96)
        Me.chkCopyAsValue.Name = "chkCopyAsValue"
        Me.chkCopyAsValue.Size = New System.Drawing.Size(112, 17)
        Me.chkCopyAsValue.TabIndex = 4
        Me.chkCopyAsValue.Text = "値としてコピー(&V)"
        Me.ToolTip1.SetToolTip(Me.chkCopyAsValue, "セルに数式が含まれるとき計算結果を値としてコピーします。")
        Me.chkCopyAsValue.UseVisualStyleBackColor = True
        '
        'chkInsertSpace
        '
        Me.chkInsertSpace.AutoSize = True
        Me.chkInsertSpace.Checked = True
        Me.chkInsertSpace.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInsertSpace.Location = New System.Drawing.Point(8, 116)
        Me.chkInsertSpace.Name = "chkInsertSpace"
        Me.chkInsertSpace.Size = New System.Drawing.Size(308, 17)
        Me.chkInsertSpace.TabIndex = 5
        Me.chkInsertSpace.Text = "指定したページにテーブルがないときは空白値を挿入(&Z)"
        Me.chkInsertSpace.UseVisualStyleBackColor = True
        '
        'chkPageNum
        '
        Me.chkPageNum.AutoSize = True
        Me.chkPageNum.Location = New System.Drawing.Point(8, 136)
        Me.chkPageNum.Name = "chkPageNum"
        Me.chkPageNum.Size = New System.Drawing.Size(230, 17)
        Me.chkPageNum.TabIndex = 6
        Me.chkPageNum.Text = "先頭行または列にページ番号を挿入(&N)"
        Me.chkPageNum.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(296, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 12
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(296, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(296, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkLeftRight
        '
        Me.chkLeftRight.AutoSize = True
        Me.chkLeftRight.Location = New System.Drawing.Point(8, 156)
        Me.chkLeftRight.Name = "chkLeftRight"
        Me.chkLeftRight.Size = New System.Drawing.Size(165, 17)
        Me.chkLeftRight.TabIndex = 13
        Me.chkLeftRight.Text = "左端と右端の列をコピー(&L)"
        Me.ToolTip1.SetToolTip(Me.chkLeftRight, "左端と右端の列をコピーします。")
        Me.chkLeftRight.UseVisualStyleBackColor = True
        '
        'chkTopBottom
        '
        Me.chkTopBottom.AutoSize = True
        Me.chkTopBottom.Location = New System.Drawing.Point(8, 176)
        Me.chkTopBottom.Name = "chkTopBottom"
        Me.chkTopBottom.Size = New System.Drawing.Size(166, 17)
        Me.chkTopBottom.TabIndex = 14
        Me.chkTopBottom.Text = "上端と下端の行をコピー(&T)"
        Me.ToolTip1.SetToolTip(Me.chkTopBottom, "上端と下端の行をコピーします。")
        Me.chkTopBottom.UseVisualStyleBackColor = True
        '
        'chkSwap
        '
        Me.chkSwap.AutoSize = True
        Me.chkSwap.Location = New System.Drawing.Point(8, 196)
        Me.chkSwap.Name = "chkSwap"
        Me.chkSwap.Size = New System.Drawing.Size(278, 17)
        Me.chkSwap.TabIndex = 15
        Me.chkSwap.Text = "左端と右端または上端と下端を交換してコピー(&S)"
        Me.ToolTip1.SetToolTip(Me.chkSwap, "左端と右端または上端と下端を交換してコピーします。")
        Me.chkSwap.UseVisualStyleBackColor = True
        '
        'chkColMatch
        '
        Me.chkColMatch.AutoSize = True
        Me.chkColMatch.Location = New System.Drawing.Point(8, 219)
        Me.chkColMatch.Name = "chkColMatch"
        Me.chkColMatch.Size = New System.Drawing.Size(197, 17)
        Me.chkColMatch.TabIndex = 16
        Me.chkColMatch.Text = "先頭セルが一致する列を検索(&A)"
        Me.chkColMatch.UseVisualStyleBackColor = True
        '
        'txtPageNum
        '
        Me.txtPageNum.DisableAutoSelect = False
        Me.txtPageNum.DisableF2Edit = False
        Me.txtPageNum.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPageNum.HandleReturn = False
        Me.txtPageNum.Location = New System.Drawing.Point(240, 136)
        Me.txtPageNum.Name = "txtPageNum"
        Me.txtPageNum.Size = New System.Drawing.Size(60, 20)
        Me.txtPageNum.TabIndex = 7
        Me.txtPageNum.Text = "#"
        Me.ToolTip1.SetToolTip(Me.txtPageNum, "ページ番号に付ける文字列を指定します。")
        '
        'txtPages
        '
        Me.txtPages.DisableAutoSelect = False
        Me.txtPages.DisableF2Edit = False
        Me.txtPages.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPages.HandleReturn = False
        Me.txtPages.Location = New System.Drawing.Point(8, 24)
        Me.txtPages.Name = "txtPages"
        Me.txtPages.Size = New System.Drawing.Size(280, 20)
        Me.txtPages.TabIndex = 1
        '
        'chkRowMatch
        '
        Me.chkRowMatch.AutoSize = True
        Me.chkRowMatch.Location = New System.Drawing.Point(8, 242)
        Me.chkRowMatch.Name = "chkRowMatch"
        Me.chkRowMatch.Size = New System.Drawing.Size(197, 17)
        Me.chkRowMatch.TabIndex = 17
        Me.chkRowMatch.Text = "先頭セルが一致する行を検索(&B)"
        Me.chkRowMatch.UseVisualStyleBackColor = True
        '
        'frmCopyCells
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(404, 276)
        Me.Controls.Add(Me.chkRowMatch)
        Me.Controls.Add(Me.chkColMatch)
        Me.Controls.Add(Me.chkSwap)
        Me.Controls.Add(Me.chkTopBottom)
        Me.Controls.Add(Me.chkLeftRight)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtPageNum)
        Me.Controls.Add(Me.chkPageNum)
        Me.Controls.Add(Me.chkInsertSpace)
        Me.Controls.Add(Me.chkCopyAsValue)
        Me.Controls.Add(Me.optDelimTab)
        Me.Controls.Add(Me.optDelimCR)
        Me.Controls.Add(Me.txtPages)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopyCells"
        Me.Text = "複数ページからコピー"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPages As MetafileComposer.XText
    Friend WithEvents optDelimCR As System.Windows.Forms.RadioButton
    Friend WithEvents optDelimTab As System.Windows.Forms.RadioButton
    Friend WithEvents chkCopyAsValue As System.Windows.Forms.CheckBox
    Friend WithEvents chkInsertSpace As System.Windows.Forms.CheckBox
    Friend WithEvents chkPageNum As System.Windows.Forms.CheckBox
    Friend WithEvents txtPageNum As MetafileComposer.XText
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkLeftRight As System.Windows.Forms.CheckBox
    Friend WithEvents chkTopBottom As System.Windows.Forms.CheckBox
    Friend WithEvents chkSwap As System.Windows.Forms.CheckBox
    Friend WithEvents chkColMatch As System.Windows.Forms.CheckBox
    Friend WithEvents chkRowMatch As System.Windows.Forms.CheckBox
End Class
