<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpellCheck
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdAddDictionary = New System.Windows.Forms.Button()
        Me.cmdIgnore = New System.Windows.Forms.Button()
        Me.cmdIgnoreAll = New System.Windows.Forms.Button()
        Me.txtWord = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.txtCorrect = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdCorrectAll = New System.Windows.Forms.Button()
        Me.cmdCorrect = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "辞書にない単語:"
        '
        'cmdAddDictionary
        '
        Me.cmdAddDictionary.Location = New System.Drawing.Point(8, 56)
        Me.cmdAddDictionary.Name = "cmdAddDictionary"
        Me.cmdAddDictionary.Size = New System.Drawing.Size(104, 24)
        Me.cmdAddDictionary.TabIndex = 1
        Me.cmdAddDictionary.Text = "登録(&D)"
        Me.ToolTip1.SetToolTip(Me.cmdAddDictionary, "この単語をユーザー辞書に登録して、次に進みます。")
        Me.cmdAddDictionary.UseVisualStyleBackColor = True
        '
        'cmdIgnore
        '
        Me.cmdIgnore.Location = New System.Drawing.Point(120, 56)
        Me.cmdIgnore.Name = "cmdIgnore"
        Me.cmdIgnore.Size = New System.Drawing.Size(104, 24)
        Me.cmdIgnore.TabIndex = 2
        Me.cmdIgnore.Text = "スキップ(&S)"
        Me.ToolTip1.SetToolTip(Me.cmdIgnore, "この単語をスキップして、次に進みます。")
        Me.cmdIgnore.UseVisualStyleBackColor = True
        '
        'cmdIgnoreAll
        '
        Me.cmdIgnoreAll.Location = New System.Drawing.Point(232, 56)
        Me.cmdIgnoreAll.Name = "cmdIgnoreAll"
        Me.cmdIgnoreAll.Size = New System.Drawing.Size(104, 24)
        Me.cmdIgnoreAll.TabIndex = 3
        Me.cmdIgnoreAll.Text = "すべてスキップ(&T)"
        Me.ToolTip1.SetToolTip(Me.cmdIgnoreAll, "スペルチェックの終了まで、この単語をスキップします。")
        Me.cmdIgnoreAll.UseVisualStyleBackColor = True
        '
        'txtWord
        '
        Me.txtWord.ForeColor = System.Drawing.Color.Red
        Me.txtWord.Location = New System.Drawing.Point(8, 32)
        Me.txtWord.Name = "txtWord"
        Me.txtWord.Size = New System.Drawing.Size(328, 20)
        Me.txtWord.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "修正候補(&L):"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(8, 104)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(328, 186)
        Me.ListBox1.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.ListBox1, "修正候補をクリックすると修正ボックスに入力できます。")
        '
        'txtCorrect
        '
        Me.txtCorrect.Location = New System.Drawing.Point(8, 316)
        Me.txtCorrect.Name = "txtCorrect"
        Me.txtCorrect.Size = New System.Drawing.Size(328, 20)
        Me.txtCorrect.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 296)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "修正(&W):"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(232, 340)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(104, 24)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "キャンセル"
        Me.ToolTip1.SetToolTip(Me.cmdCancel, "スペルチェックを終了します。")
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdCorrectAll
        '
        Me.cmdCorrectAll.Enabled = False
        Me.cmdCorrectAll.Location = New System.Drawing.Point(120, 340)
        Me.cmdCorrectAll.Name = "cmdCorrectAll"
        Me.cmdCorrectAll.Size = New System.Drawing.Size(104, 24)
        Me.cmdCorrectAll.TabIndex = 10
        Me.cmdCorrectAll.Text = "すべて置換(&A)"
        Me.ToolTip1.SetToolTip(Me.cmdCorrectAll, "スペルチェックの終了まで、同じ単語をすべて置換します。")
        Me.cmdCorrectAll.UseVisualStyleBackColor = True
        '
        'cmdCorrect
        '
        Me.cmdCorrect.Enabled = False
        Me.cmdCorrect.Location = New System.Drawing.Point(8, 340)
        Me.cmdCorrect.Name = "cmdCorrect"
        Me.cmdCorrect.Size = New System.Drawing.Size(104, 24)
        Me.cmdCorrect.TabIndex = 9
        Me.cmdCorrect.Text = "置換(&R)"
        Me.ToolTip1.SetToolTip(Me.cmdCorrect, "この単語を置換して、次に進みます。")
        Me.cmdCorrect.UseVisualStyleBackColor = True
        '
        'frmSpellCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(344, 373)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdCorrectAll)
        Me.Controls.Add(Me.cmdCorrect)
        Me.Controls.Add(Me.txtCorrect)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtWord)
        Me.Controls.Add(Me.cmdIgnoreAll)
        Me.Controls.Add(Me.cmdIgnore)
        Me.Controls.Add(Me.cmdAddDictionary)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSpellCheck"
        Me.Text = "スペルチェック"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdAddDictionary As System.Windows.Forms.Button
    Friend WithEvents cmdIgnore As System.Windows.Forms.Button
    Friend WithEvents cmdIgnoreAll As System.Windows.Forms.Button
    Friend WithEvents txtWord As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents txtCorrect As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdCorrectAll As System.Windows.Forms.Button
    Friend WithEvents cmdCorrect As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
