<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTableFormat
    Inherits DialogForm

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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTableFormat))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtMaxRows = New MetafileComposer.SpinButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkAutoWidth = New System.Windows.Forms.CheckBox()
        Me.txtLeftWidth = New MetafileComposer.SpinButton()
        Me.chkLeftWidth = New System.Windows.Forms.CheckBox()
        Me.txtMinWidth = New MetafileComposer.SpinButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTopHeight = New MetafileComposer.SpinButton()
        Me.chkTopHeight = New System.Windows.Forms.CheckBox()
        Me.txtHeight = New MetafileComposer.SpinButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCols = New MetafileComposer.SpinButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtRows = New MetafileComposer.SpinButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtBaseline = New MetafileComposer.SpinButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSpace = New MetafileComposer.SpinButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.picSample = New System.Windows.Forms.PictureBox()
        Me.colLeftBack = New MetafileComposer.ColorButton()
        Me.cmdLeft = New System.Windows.Forms.Button()
        Me.chkLeft = New System.Windows.Forms.CheckBox()
        Me.colTopBack = New MetafileComposer.ColorButton()
        Me.cmdTop = New System.Windows.Forms.Button()
        Me.chkTop = New System.Windows.Forms.CheckBox()
        Me.cmdVert = New System.Windows.Forms.Button()
        Me.chkVert = New System.Windows.Forms.CheckBox()
        Me.cmdHorz = New System.Windows.Forms.Button()
        Me.chkHorz = New System.Windows.Forms.CheckBox()
        Me.cmdOuterLR = New System.Windows.Forms.Button()
        Me.chkOuterLR = New System.Windows.Forms.CheckBox()
        Me.cmdOuterUD = New System.Windows.Forms.Button()
        Me.chkOuterUD = New System.Windows.Forms.CheckBox()
        Me.colLeftTop = New MetafileComposer.ColorButton()
        Me.colCellBack = New MetafileComposer.ColorButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.picSample, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtMaxRows)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.chkAutoWidth)
        Me.GroupBox1.Controls.Add(Me.txtLeftWidth)
        Me.GroupBox1.Controls.Add(Me.chkLeftWidth)
        Me.GroupBox1.Controls.Add(Me.txtMinWidth)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtTopHeight)
        Me.GroupBox1.Controls.Add(Me.chkTopHeight)
        Me.GroupBox1.Controls.Add(Me.txtHeight)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtCols)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtRows)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 238)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "基本設定:"
        '
        'txtMaxRows
        '
        Me.txtMaxRows.DisableF2Edit = False
        Me.txtMaxRows.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMaxRows.Location = New System.Drawing.Point(168, 191)
        Me.txtMaxRows.Maximum = 32767.0!
        Me.txtMaxRows.Minimum = 0!
        Me.txtMaxRows.Name = "txtMaxRows"
        Me.txtMaxRows.Size = New System.Drawing.Size(64, 20)
        Me.txtMaxRows.SmallChange = 1.0!
        Me.txtMaxRows.SpinDisabled = False
        Me.txtMaxRows.TabIndex = 14
        Me.txtMaxRows.Text = "100"
        Me.txtMaxRows.ToolTipString = "画面に表示する最大行数を指定します。テーブルの内容には影響しません。"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 195)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "表示最大行数(&D):"
        '
        'chkAutoWidth
        '
        Me.chkAutoWidth.AutoSize = True
        Me.chkAutoWidth.Checked = True
        Me.chkAutoWidth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoWidth.Location = New System.Drawing.Point(12, 168)
        Me.chkAutoWidth.Name = "chkAutoWidth"
        Me.chkAutoWidth.Size = New System.Drawing.Size(172, 17)
        Me.chkAutoWidth.TabIndex = 12
        Me.chkAutoWidth.Text = "列の幅を自動的に広げる(&Y)"
        Me.ToolTip1.SetToolTip(Me.chkAutoWidth, "列の幅をセルの内容に合わせて自動的に広げます。")
        Me.chkAutoWidth.UseVisualStyleBackColor = True
        '
        'txtLeftWidth
        '
        Me.txtLeftWidth.DisableF2Edit = False
        Me.txtLeftWidth.Enabled = False
        Me.txtLeftWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLeftWidth.Location = New System.Drawing.Point(168, 136)
        Me.txtLeftWidth.Maximum = 32767.0!
        Me.txtLeftWidth.Minimum = 0!
        Me.txtLeftWidth.Name = "txtLeftWidth"
        Me.txtLeftWidth.Size = New System.Drawing.Size(64, 20)
        Me.txtLeftWidth.SmallChange = 1.0!
        Me.txtLeftWidth.SpinDisabled = False
        Me.txtLeftWidth.TabIndex = 11
        Me.txtLeftWidth.Text = "30"
        Me.txtLeftWidth.ToolTipString = "1列目の最小幅をピクセル単位で設定します。"
        '
        'chkLeftWidth
        '
        Me.chkLeftWidth.AutoSize = True
        Me.chkLeftWidth.Location = New System.Drawing.Point(12, 140)
        Me.chkLeftWidth.Name = "chkLeftWidth"
        Me.chkLeftWidth.Size = New System.Drawing.Size(124, 17)
        Me.chkLeftWidth.TabIndex = 10
        Me.chkLeftWidth.Text = "1列目を別指定(&X)"
        Me.ToolTip1.SetToolTip(Me.chkLeftWidth, "1列目の幅を別に設定します。")
        Me.chkLeftWidth.UseVisualStyleBackColor = True
        '
        'txtMinWidth
        '
        Me.txtMinWidth.DisableF2Edit = False
        Me.txtMinWidth.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMinWidth.Location = New System.Drawing.Point(168, 112)
        Me.txtMinWidth.Maximum = 32767.0!
        Me.txtMinWidth.Minimum = 0!
        Me.txtMinWidth.Name = "txtMinWidth"
        Me.txtMinWidth.Size = New System.Drawing.Size(64, 20)
        Me.txtMinWidth.SmallChange = 1.0!
        Me.txtMinWidth.SpinDisabled = False
        Me.txtMinWidth.TabIndex = 9
        Me.txtMinWidth.Text = "30"
        Me.txtMinWidth.ToolTipString = "列の最小幅をピクセル単位で設定します。"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 116)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "列の最小幅(&W):"
        '
        'txtTopHeight
        '
        Me.txtTopHeight.DisableF2Edit = False
        Me.txtTopHeight.Enabled = False
        Me.txtTopHeight.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTopHeight.Location = New System.Drawing.Point(168, 88)
        Me.txtTopHeight.Maximum = 32767.0!
        Me.txtTopHeight.Minimum = 0!
        Me.txtTopHeight.Name = "txtTopHeight"
        Me.txtTopHeight.Size = New System.Drawing.Size(64, 20)
        Me.txtTopHeight.SmallChange = 1.0!
        Me.txtTopHeight.SpinDisabled = False
        Me.txtTopHeight.TabIndex = 7
        Me.txtTopHeight.Text = "10"
        Me.txtTopHeight.ToolTipString = "1行目の高さをピクセル単位で設定します。"
        '
        'chkTopHeight
        '
        Me.chkTopHeight.AutoSize = True
        Me.chkTopHeight.Location = New System.Drawing.Point(12, 92)
        Me.chkTopHeight.Name = "chkTopHeight"
        Me.chkTopHeight.Size = New System.Drawing.Size(126, 17)
        Me.chkTopHeight.TabIndex = 6
        Me.chkTopHeight.Text = "1行目を別指定(&M)"
        Me.ToolTip1.SetToolTip(Me.chkTopHeight, "1行目の高さを別に設定します。")
        Me.chkTopHeight.UseVisualStyleBackColor = True
        '
        'txtHeight
        '
        Me.txtHeight.DisableF2Edit = False
        Me.txtHeight.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHeight.Location = New System.Drawing.Point(168, 64)
        Me.txtHeight.Maximum = 32767.0!
        Me.txtHeight.Minimum = 0!
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(64, 20)
        Me.txtHeight.SmallChange = 1.0!
        Me.txtHeight.SpinDisabled = False
        Me.txtHeight.TabIndex = 5
        Me.txtHeight.Text = "10"
        Me.txtHeight.ToolTipString = "行の高さをピクセル単位で設定します。"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "行の高さ(&L):"
        '
        'txtCols
        '
        Me.txtCols.DisableF2Edit = False
        Me.txtCols.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCols.Location = New System.Drawing.Point(168, 40)
        Me.txtCols.Maximum = 32767.0!
        Me.txtCols.Minimum = 0!
        Me.txtCols.Name = "txtCols"
        Me.txtCols.Size = New System.Drawing.Size(64, 20)
        Me.txtCols.SmallChange = 1.0!
        Me.txtCols.SpinDisabled = False
        Me.txtCols.TabIndex = 3
        Me.txtCols.Text = "1"
        Me.txtCols.ToolTipString = "テーブルの列数を設定します。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "テーブルの列数(&C):"
        '
        'txtRows
        '
        Me.txtRows.DisableF2Edit = False
        Me.txtRows.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRows.Location = New System.Drawing.Point(168, 16)
        Me.txtRows.Maximum = 32767.0!
        Me.txtRows.Minimum = 0!
        Me.txtRows.Name = "txtRows"
        Me.txtRows.Size = New System.Drawing.Size(64, 20)
        Me.txtRows.SmallChange = 1.0!
        Me.txtRows.SpinDisabled = False
        Me.txtRows.TabIndex = 1
        Me.txtRows.Text = "1"
        Me.txtRows.ToolTipString = "テーブルの行数を設定します。"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "テーブルの行数(&R):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtBaseline)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtSpace)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 252)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(240, 68)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "文字の設定:"
        '
        'txtBaseline
        '
        Me.txtBaseline.DisableF2Edit = False
        Me.txtBaseline.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBaseline.Location = New System.Drawing.Point(168, 40)
        Me.txtBaseline.Maximum = 32767.0!
        Me.txtBaseline.Minimum = 0!
        Me.txtBaseline.Name = "txtBaseline"
        Me.txtBaseline.Size = New System.Drawing.Size(64, 20)
        Me.txtBaseline.SmallChange = 1.0!
        Me.txtBaseline.SpinDisabled = False
        Me.txtBaseline.TabIndex = 3
        Me.txtBaseline.Text = "0"
        Me.txtBaseline.ToolTipString = "英文フォントの基線を何パーセント上にずらせるかを設定します。"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(152, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "英文フォントの基線調整(&B):"
        '
        'txtSpace
        '
        Me.txtSpace.DisableF2Edit = False
        Me.txtSpace.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSpace.Location = New System.Drawing.Point(168, 16)
        Me.txtSpace.Maximum = 32767.0!
        Me.txtSpace.Minimum = 0!
        Me.txtSpace.Name = "txtSpace"
        Me.txtSpace.Size = New System.Drawing.Size(64, 20)
        Me.txtSpace.SmallChange = 1.0!
        Me.txtSpace.SpinDisabled = False
        Me.txtSpace.TabIndex = 1
        Me.txtSpace.Text = "2"
        Me.txtSpace.ToolTipString = "文字の左右に表示する間隔をピクセル単位で設定します。"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(126, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "罫線と文字との間隔(&I):"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.picSample)
        Me.GroupBox3.Controls.Add(Me.colLeftBack)
        Me.GroupBox3.Controls.Add(Me.cmdLeft)
        Me.GroupBox3.Controls.Add(Me.chkLeft)
        Me.GroupBox3.Controls.Add(Me.colTopBack)
        Me.GroupBox3.Controls.Add(Me.cmdTop)
        Me.GroupBox3.Controls.Add(Me.chkTop)
        Me.GroupBox3.Controls.Add(Me.cmdVert)
        Me.GroupBox3.Controls.Add(Me.chkVert)
        Me.GroupBox3.Controls.Add(Me.cmdHorz)
        Me.GroupBox3.Controls.Add(Me.chkHorz)
        Me.GroupBox3.Controls.Add(Me.cmdOuterLR)
        Me.GroupBox3.Controls.Add(Me.chkOuterLR)
        Me.GroupBox3.Controls.Add(Me.cmdOuterUD)
        Me.GroupBox3.Controls.Add(Me.chkOuterUD)
        Me.GroupBox3.Controls.Add(Me.colLeftTop)
        Me.GroupBox3.Controls.Add(Me.colCellBack)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(256, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(316, 352)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "罫線と背景色の設定:"
        '
        'picSample
        '
        Me.picSample.BackColor = System.Drawing.Color.White
        Me.picSample.Location = New System.Drawing.Point(16, 220)
        Me.picSample.Name = "picSample"
        Me.picSample.Size = New System.Drawing.Size(292, 124)
        Me.picSample.TabIndex = 17
        Me.picSample.TabStop = False
        '
        'colLeftBack
        '
        Me.colLeftBack.Color = 0
        Me.colLeftBack.Color2 = -1
        Me.colLeftBack.DefaultColor = System.Drawing.Color.Black
        Me.colLeftBack.DisableTransparent = False
        Me.colLeftBack.Enabled = False
        Me.colLeftBack.Location = New System.Drawing.Point(228, 180)
        Me.colLeftBack.Name = "colLeftBack"
        Me.colLeftBack.Size = New System.Drawing.Size(80, 21)
        Me.colLeftBack.TabIndex = 16
        Me.colLeftBack.ToolTipString = "1列目の背景色"
        Me.colLeftBack.Transparent = True
        '
        'cmdLeft
        '
        Me.cmdLeft.Location = New System.Drawing.Point(140, 180)
        Me.cmdLeft.Name = "cmdLeft"
        Me.cmdLeft.Size = New System.Drawing.Size(80, 24)
        Me.cmdLeft.TabIndex = 15
        Me.cmdLeft.Text = "線の設定"
        Me.cmdLeft.UseVisualStyleBackColor = True
        '
        'chkLeft
        '
        Me.chkLeft.AutoSize = True
        Me.chkLeft.Location = New System.Drawing.Point(12, 184)
        Me.chkLeft.Name = "chkLeft"
        Me.chkLeft.Size = New System.Drawing.Size(125, 17)
        Me.chkLeft.TabIndex = 14
        Me.chkLeft.Text = "1列目を別指定(&Q)"
        Me.chkLeft.UseVisualStyleBackColor = True
        '
        'colTopBack
        '
        Me.colTopBack.Color = 0
        Me.colTopBack.Color2 = -1
        Me.colTopBack.DefaultColor = System.Drawing.Color.Black
        Me.colTopBack.DisableTransparent = False
        Me.colTopBack.Enabled = False
        Me.colTopBack.Location = New System.Drawing.Point(228, 152)
        Me.colTopBack.Name = "colTopBack"
        Me.colTopBack.Size = New System.Drawing.Size(80, 21)
        Me.colTopBack.TabIndex = 13
        Me.colTopBack.ToolTipString = "1行目の背景色"
        Me.colTopBack.Transparent = True
        '
        'cmdTop
        '
        Me.cmdTop.Location = New System.Drawing.Point(140, 152)
        Me.cmdTop.Name = "cmdTop"
        Me.cmdTop.Size = New System.Drawing.Size(80, 24)
        Me.cmdTop.TabIndex = 12
        Me.cmdTop.Text = "線の設定"
        Me.cmdTop.UseVisualStyleBackColor = True
        '
        'chkTop
        '
        Me.chkTop.AutoSize = True
        Me.chkTop.Location = New System.Drawing.Point(12, 156)
        Me.chkTop.Name = "chkTop"
        Me.chkTop.Size = New System.Drawing.Size(124, 17)
        Me.chkTop.TabIndex = 11
        Me.chkTop.Text = "1行目を別指定(&P)"
        Me.chkTop.UseVisualStyleBackColor = True
        '
        'cmdVert
        '
        Me.cmdVert.Location = New System.Drawing.Point(140, 124)
        Me.cmdVert.Name = "cmdVert"
        Me.cmdVert.Size = New System.Drawing.Size(80, 24)
        Me.cmdVert.TabIndex = 10
        Me.cmdVert.Text = "線の設定"
        Me.cmdVert.UseVisualStyleBackColor = True
        '
        'chkVert
        '
        Me.chkVert.AutoSize = True
        Me.chkVert.Location = New System.Drawing.Point(12, 128)
        Me.chkVert.Name = "chkVert"
        Me.chkVert.Size = New System.Drawing.Size(81, 17)
        Me.chkVert.TabIndex = 9
        Me.chkVert.Text = "縦罫線(&V)"
        Me.chkVert.UseVisualStyleBackColor = True
        '
        'cmdHorz
        '
        Me.cmdHorz.Location = New System.Drawing.Point(140, 96)
        Me.cmdHorz.Name = "cmdHorz"
        Me.cmdHorz.Size = New System.Drawing.Size(80, 24)
        Me.cmdHorz.TabIndex = 8
        Me.cmdHorz.Text = "線の設定"
        Me.cmdHorz.UseVisualStyleBackColor = True
        '
        'chkHorz
        '
        Me.chkHorz.AutoSize = True
        Me.chkHorz.Location = New System.Drawing.Point(12, 100)
        Me.chkHorz.Name = "chkHorz"
        Me.chkHorz.Size = New System.Drawing.Size(81, 17)
        Me.chkHorz.TabIndex = 7
        Me.chkHorz.Text = "横罫線(&H)"
        Me.chkHorz.UseVisualStyleBackColor = True
        '
        'cmdOuterLR
        '
        Me.cmdOuterLR.Location = New System.Drawing.Point(140, 68)
        Me.cmdOuterLR.Name = "cmdOuterLR"
        Me.cmdOuterLR.Size = New System.Drawing.Size(80, 24)
        Me.cmdOuterLR.TabIndex = 6
        Me.cmdOuterLR.Text = "線の設定"
        Me.cmdOuterLR.UseVisualStyleBackColor = True
        '
        'chkOuterLR
        '
        Me.chkOuterLR.AutoSize = True
        Me.chkOuterLR.Location = New System.Drawing.Point(12, 72)
        Me.chkOuterLR.Name = "chkOuterLR"
        Me.chkOuterLR.Size = New System.Drawing.Size(106, 17)
        Me.chkOuterLR.TabIndex = 5
        Me.chkOuterLR.Text = "左右の外枠(&O)"
        Me.chkOuterLR.UseVisualStyleBackColor = True
        '
        'cmdOuterUD
        '
        Me.cmdOuterUD.Location = New System.Drawing.Point(140, 40)
        Me.cmdOuterUD.Name = "cmdOuterUD"
        Me.cmdOuterUD.Size = New System.Drawing.Size(80, 24)
        Me.cmdOuterUD.TabIndex = 4
        Me.cmdOuterUD.Text = "線の設定"
        Me.cmdOuterUD.UseVisualStyleBackColor = True
        '
        'chkOuterUD
        '
        Me.chkOuterUD.AutoSize = True
        Me.chkOuterUD.Location = New System.Drawing.Point(12, 44)
        Me.chkOuterUD.Name = "chkOuterUD"
        Me.chkOuterUD.Size = New System.Drawing.Size(106, 17)
        Me.chkOuterUD.TabIndex = 3
        Me.chkOuterUD.Text = "上下の外枠(&U)"
        Me.chkOuterUD.UseVisualStyleBackColor = True
        '
        'colLeftTop
        '
        Me.colLeftTop.Color = 0
        Me.colLeftTop.Color2 = -1
        Me.colLeftTop.DefaultColor = System.Drawing.Color.Black
        Me.colLeftTop.DisableTransparent = False
        Me.colLeftTop.Enabled = False
        Me.colLeftTop.Location = New System.Drawing.Point(228, 16)
        Me.colLeftTop.Name = "colLeftTop"
        Me.colLeftTop.Size = New System.Drawing.Size(80, 21)
        Me.colLeftTop.TabIndex = 2
        Me.colLeftTop.ToolTipString = "左上隅セルの背景色"
        Me.colLeftTop.Transparent = True
        '
        'colCellBack
        '
        Me.colCellBack.Color = 0
        Me.colCellBack.Color2 = -1
        Me.colCellBack.DefaultColor = System.Drawing.Color.Black
        Me.colCellBack.DisableTransparent = False
        Me.colCellBack.Location = New System.Drawing.Point(140, 16)
        Me.colCellBack.Name = "colCellBack"
        Me.colCellBack.Size = New System.Drawing.Size(80, 21)
        Me.colCellBack.TabIndex = 1
        Me.colCellBack.ToolTipString = "セルの背景色"
        Me.colCellBack.Transparent = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "セルの背景色(&F):"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(580, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(100, 24)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(580, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 24)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(580, 60)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(100, 24)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "ヘルプ"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'frmTableFormat
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(686, 370)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTableFormat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "テーブルの形式"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.picSample, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtRows As MetafileComposer.SpinButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCols As MetafileComposer.SpinButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTopHeight As MetafileComposer.SpinButton
    Friend WithEvents chkTopHeight As System.Windows.Forms.CheckBox
    Friend WithEvents txtHeight As MetafileComposer.SpinButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLeftWidth As MetafileComposer.SpinButton
    Friend WithEvents chkLeftWidth As System.Windows.Forms.CheckBox
    Friend WithEvents txtMinWidth As MetafileComposer.SpinButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSpace As MetafileComposer.SpinButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBaseline As MetafileComposer.SpinButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents colCellBack As MetafileComposer.ColorButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkVert As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHorz As System.Windows.Forms.Button
    Friend WithEvents chkHorz As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOuterLR As System.Windows.Forms.Button
    Friend WithEvents chkOuterLR As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOuterUD As System.Windows.Forms.Button
    Friend WithEvents chkOuterUD As System.Windows.Forms.CheckBox
    Friend WithEvents colLeftTop As MetafileComposer.ColorButton
    Friend WithEvents colLeftBack As MetafileComposer.ColorButton
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents chkLeft As System.Windows.Forms.CheckBox
    Friend WithEvents colTopBack As MetafileComposer.ColorButton
    Friend WithEvents cmdTop As System.Windows.Forms.Button
    Friend WithEvents chkTop As System.Windows.Forms.CheckBox
    Friend WithEvents cmdVert As System.Windows.Forms.Button
    Friend WithEvents picSample As System.Windows.Forms.PictureBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkAutoWidth As System.Windows.Forms.CheckBox
    Friend WithEvents txtMaxRows As MetafileComposer.SpinButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
