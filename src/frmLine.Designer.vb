Imports System.ComponentModel
Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLine
    Inherits Form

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
        Me.optLine = New System.Windows.Forms.RadioButton()
        Me.optSpline = New System.Windows.Forms.RadioButton()
        Me.optBezier = New System.Windows.Forms.RadioButton()
        Me.lblVertexCount = New System.Windows.Forms.Label()
        Me.chkNoPeriodic = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtEndVectorLength = New MetafileComposer.SpinButton()
        Me.txtStartVectorLength = New MetafileComposer.SpinButton()
        Me.cmbEndVector = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbStartVector = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtDistance = New MetafileComposer.SpinButton()
        Me.txtPoints = New MetafileComposer.SpinButton()
        Me.cmdCalc = New System.Windows.Forms.Button()
        Me.optByPixels = New System.Windows.Forms.RadioButton()
        Me.optByPoints = New System.Windows.Forms.RadioButton()
        Me.cmdString = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAngle = New System.Windows.Forms.Button()
        Me.lblAngle = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optLine
        '
        Me.optLine.AutoSize = True
        Me.optLine.Checked = True
        Me.optLine.Location = New System.Drawing.Point(12, 12)
        Me.optLine.Name = "optLine"
        Me.optLine.Size = New System.Drawing.Size(66, 17)
        Me.optLine.TabIndex = 0
        Me.optLine.TabStop = True
        Me.optLine.Text = "直線(&L)"
        Me.ToolTip1.SetToolTip(Me.optLine, "指定した点を結んだ折れ線を描きます。")
        Me.optLine.UseVisualStyleBackColor = True
        '
        'optSpline
        '
        Me.optSpline.AutoSize = True
        Me.optSpline.Location = New System.Drawing.Point(12, 36)
        Me.optSpline.Name = "optSpline"
        Me.optSpline.Size = New System.Drawing.Size(68, 17)
        Me.optSpline.TabIndex = 1
        Me.optSpline.Text = "曲線(&C)"
        Me.ToolTip1.SetToolTip(Me.optSpline, "指定した点を3次スプライン補間で結んだ曲線を描きます。")
        Me.optSpline.UseVisualStyleBackColor = True
        '
        'optBezier
        '
        Me.optBezier.AutoSize = True
        Me.optBezier.Location = New System.Drawing.Point(12, 60)
        Me.optBezier.Name = "optBezier"
        Me.optBezier.Size = New System.Drawing.Size(97, 17)
        Me.optBezier.TabIndex = 2
        Me.optBezier.Text = "ベジェ曲線(&B)"
        Me.ToolTip1.SetToolTip(Me.optBezier, "指定した点をもとにベジェ曲線を描きます。")
        Me.optBezier.UseVisualStyleBackColor = True
        '
        'lblVertexCount
        '
        Me.lblVertexCount.AutoSize = True
        Me.lblVertexCount.Location = New System.Drawing.Point(12, 100)
        Me.lblVertexCount.Name = "lblVertexCount"
        Me.lblVertexCount.Size = New System.Drawing.Size(60, 13)
        Me.lblVertexCount.TabIndex = 3
        Me.lblVertexCount.Text = "頂点の数:"
        '
        'chkNoPeriodic
        '
        Me.chkNoPeriodic.AutoSize = True
        Me.chkNoPeriodic.Location = New System.Drawing.Point(12, 128)
        Me.chkNoPeriodic.Name = "chkNoPeriodic"
        Me.chkNoPeriodic.Size = New System.Drawing.Size(224, 17)
        Me.chkNoPeriodic.TabIndex = 5
        Me.chkNoPeriodic.Text = "閉鎖曲線を周期関数で補間しない(&N)"
        Me.chkNoPeriodic.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtEndVectorLength)
        Me.GroupBox2.Controls.Add(Me.txtStartVectorLength)
        Me.GroupBox2.Controls.Add(Me.cmbEndVector)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cmbStartVector)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 156)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(284, 68)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ベクトル:"
        '
        'txtEndVectorLength
        '
        Me.txtEndVectorLength.DisableF2Edit = False
        Me.txtEndVectorLength.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEndVectorLength.Location = New System.Drawing.Point(212, 40)
        Me.txtEndVectorLength.Maximum = 32767.0!
        Me.txtEndVectorLength.Minimum = 0!
        Me.txtEndVectorLength.Name = "txtEndVectorLength"
        Me.txtEndVectorLength.Size = New System.Drawing.Size(64, 20)
        Me.txtEndVectorLength.SmallChange = 1.0!
        Me.txtEndVectorLength.SpinDisabled = False
        Me.txtEndVectorLength.TabIndex = 5
        Me.txtEndVectorLength.Text = "10"
        Me.txtEndVectorLength.ToolTipString = "終点ベクトルの長さを設定します。"
        '
        'txtStartVectorLength
        '
        Me.txtStartVectorLength.DisableF2Edit = False
        Me.txtStartVectorLength.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStartVectorLength.Location = New System.Drawing.Point(212, 16)
        Me.txtStartVectorLength.Maximum = 32767.0!
        Me.txtStartVectorLength.Minimum = 0!
        Me.txtStartVectorLength.Name = "txtStartVectorLength"
        Me.txtStartVectorLength.Size = New System.Drawing.Size(64, 20)
        Me.txtStartVectorLength.SmallChange = 1.0!
        Me.txtStartVectorLength.SpinDisabled = False
        Me.txtStartVectorLength.TabIndex = 2
        Me.txtStartVectorLength.Text = "10"
        Me.txtStartVectorLength.ToolTipString = "始点ベクトルの長さを設定します。"
        '
        'cmbEndVector
        '
        Me.cmbEndVector.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbEndVector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEndVector.FormattingEnabled = True
        Me.cmbEndVector.Items.AddRange(New Object() {"なし", "0°", "90°", "180°", "270°", "角度指定...", "直線に移行"})
        Me.cmbEndVector.Location = New System.Drawing.Point(68, 40)
        Me.cmbEndVector.Name = "cmbEndVector"
        Me.cmbEndVector.Size = New System.Drawing.Size(139, 21)
        Me.cmbEndVector.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cmbEndVector, "終点ベクトルの方向を設定します。")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "終点(&V):"
        '
        'cmbStartVector
        '
        Me.cmbStartVector.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbStartVector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStartVector.FormattingEnabled = True
        Me.cmbStartVector.Items.AddRange(New Object() {"なし", "0°", "90°", "180°", "270°", "角度指定...", "直線から移行"})
        Me.cmbStartVector.Location = New System.Drawing.Point(68, 16)
        Me.cmbStartVector.Name = "cmbStartVector"
        Me.cmbStartVector.Size = New System.Drawing.Size(139, 21)
        Me.cmbStartVector.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cmbStartVector, "始点ベクトルの方向を設定します。")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "始点(&U):"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtDistance)
        Me.GroupBox1.Controls.Add(Me.txtPoints)
        Me.GroupBox1.Controls.Add(Me.cmdCalc)
        Me.GroupBox1.Controls.Add(Me.optByPixels)
        Me.GroupBox1.Controls.Add(Me.optByPoints)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 232)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(284, 96)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "補間の方法:"
        '
        'txtDistance
        '
        Me.txtDistance.DisableF2Edit = False
        Me.txtDistance.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDistance.Location = New System.Drawing.Point(212, 40)
        Me.txtDistance.Maximum = 32767.0!
        Me.txtDistance.Minimum = 0!
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(63, 20)
        Me.txtDistance.SmallChange = 1.0!
        Me.txtDistance.SpinDisabled = False
        Me.txtDistance.TabIndex = 3
        Me.txtDistance.Text = "5"
        Me.txtDistance.ToolTipString = ""
        '
        'txtPoints
        '
        Me.txtPoints.DisableF2Edit = False
        Me.txtPoints.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPoints.Location = New System.Drawing.Point(212, 16)
        Me.txtPoints.Maximum = 32767.0!
        Me.txtPoints.Minimum = 0!
        Me.txtPoints.Name = "txtPoints"
        Me.txtPoints.Size = New System.Drawing.Size(64, 20)
        Me.txtPoints.SmallChange = 1.0!
        Me.txtPoints.SpinDisabled = False
        Me.txtPoints.TabIndex = 1
        Me.txtPoints.Text = "200"
        Me.txtPoints.ToolTipString = ""
        '
        'cmdCalc
        '
        Me.cmdCalc.Location = New System.Drawing.Point(176, 68)
        Me.cmdCalc.Name = "cmdCalc"
        Me.cmdCalc.Size = New System.Drawing.Size(100, 24)
        Me.cmdCalc.TabIndex = 4
        Me.cmdCalc.Text = "再計算(&R)"
        Me.ToolTip1.SetToolTip(Me.cmdCalc, "補間点数から補間距離を、またはその逆を算出します。")
        Me.cmdCalc.UseVisualStyleBackColor = True
        '
        'optByPixels
        '
        Me.optByPixels.AutoSize = True
        Me.optByPixels.Location = New System.Drawing.Point(8, 44)
        Me.optByPixels.Name = "optByPixels"
        Me.optByPixels.Size = New System.Drawing.Size(185, 17)
        Me.optByPixels.TabIndex = 2
        Me.optByPixels.Text = "補間距離（ピクセル）で指定(&D)"
        Me.optByPixels.UseVisualStyleBackColor = True
        '
        'optByPoints
        '
        Me.optByPoints.AutoSize = True
        Me.optByPoints.Checked = True
        Me.optByPoints.Location = New System.Drawing.Point(8, 20)
        Me.optByPoints.Name = "optByPoints"
        Me.optByPoints.Size = New System.Drawing.Size(117, 17)
        Me.optByPoints.TabIndex = 0
        Me.optByPoints.TabStop = True
        Me.optByPoints.Text = "総点数で指定(&P)"
        Me.optByPoints.UseVisualStyleBackColor = True
        '
        'cmdString
        '
        Me.cmdString.Location = New System.Drawing.Point(192, 332)
        Me.cmdString.Name = "cmdString"
        Me.cmdString.Size = New System.Drawing.Size(100, 24)
        Me.cmdString.TabIndex = 8
        Me.cmdString.Text = "文字列(&S)..."
        Me.ToolTip1.SetToolTip(Me.cmdString, "回り込み表示する文字列を設定します。")
        Me.cmdString.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(192, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(192, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdAngle
        '
        Me.cmdAngle.Location = New System.Drawing.Point(192, 94)
        Me.cmdAngle.Name = "cmdAngle"
        Me.cmdAngle.Size = New System.Drawing.Size(100, 24)
        Me.cmdAngle.TabIndex = 12
        Me.cmdAngle.Text = "傾き(&A)..."
        Me.cmdAngle.UseVisualStyleBackColor = True
        Me.cmdAngle.Visible = False
        '
        'lblAngle
        '
        Me.lblAngle.AutoSize = True
        Me.lblAngle.Location = New System.Drawing.Point(92, 100)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(33, 13)
        Me.lblAngle.TabIndex = 4
        Me.lblAngle.Text = "角度"
        Me.lblAngle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(192, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 11
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmLine
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(301, 366)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.lblAngle)
        Me.Controls.Add(Me.cmdAngle)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdString)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.chkNoPeriodic)
        Me.Controls.Add(Me.lblVertexCount)
        Me.Controls.Add(Me.optBezier)
        Me.Controls.Add(Me.optSpline)
        Me.Controls.Add(Me.optLine)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLine"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "直線と曲線の設定"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optLine As RadioButton
    Friend WithEvents optSpline As RadioButton
    Friend WithEvents optBezier As RadioButton
    Friend WithEvents lblVertexCount As Label
    Friend WithEvents chkNoPeriodic As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbStartVector As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbEndVector As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents optByPoints As RadioButton
    Friend WithEvents cmdCalc As Button
    Friend WithEvents optByPixels As RadioButton
    Friend WithEvents cmdString As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdAngle As Button
    Friend WithEvents lblAngle As Label
    Friend WithEvents txtEndVectorLength As SpinButton
    Friend WithEvents txtStartVectorLength As SpinButton
    Friend WithEvents txtDistance As SpinButton
    Friend WithEvents txtPoints As SpinButton
    Friend WithEvents cmdHelp As Button
    Friend WithEvents ToolTip1 As ToolTip
End Class
