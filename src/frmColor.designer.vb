<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColor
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
        Me.picColor = New System.Windows.Forms.Panel()
        Me.btnColor_55 = New System.Windows.Forms.Button()
        Me.btnColor_54 = New System.Windows.Forms.Button()
        Me.btnColor_53 = New System.Windows.Forms.Button()
        Me.btnColor_52 = New System.Windows.Forms.Button()
        Me.btnColor_51 = New System.Windows.Forms.Button()
        Me.btnColor_50 = New System.Windows.Forms.Button()
        Me.btnColor_49 = New System.Windows.Forms.Button()
        Me.btnColor_48 = New System.Windows.Forms.Button()
        Me.btnColorUser_Create = New System.Windows.Forms.Button()
        Me.btnColorUser_15 = New System.Windows.Forms.Button()
        Me.btnColorUser_7 = New System.Windows.Forms.Button()
        Me.btnColorUser_14 = New System.Windows.Forms.Button()
        Me.btnColorUser_6 = New System.Windows.Forms.Button()
        Me.btnColorUser_13 = New System.Windows.Forms.Button()
        Me.btnColorUser_5 = New System.Windows.Forms.Button()
        Me.btnColorUser_12 = New System.Windows.Forms.Button()
        Me.btnColorUser_4 = New System.Windows.Forms.Button()
        Me.btnColorUser_11 = New System.Windows.Forms.Button()
        Me.btnColorUser_3 = New System.Windows.Forms.Button()
        Me.btnColorUser_10 = New System.Windows.Forms.Button()
        Me.btnColorUser_2 = New System.Windows.Forms.Button()
        Me.btnColorUser_9 = New System.Windows.Forms.Button()
        Me.btnColorUser_1 = New System.Windows.Forms.Button()
        Me.btnColorUser_8 = New System.Windows.Forms.Button()
        Me.btnColorUser_0 = New System.Windows.Forms.Button()
        Me.btnTransparentColor = New System.Windows.Forms.Button()
        Me.btnColor_47 = New System.Windows.Forms.Button()
        Me.btnColor_39 = New System.Windows.Forms.Button()
        Me.btnColor_31 = New System.Windows.Forms.Button()
        Me.btnColor_23 = New System.Windows.Forms.Button()
        Me.btnColor_15 = New System.Windows.Forms.Button()
        Me.btnColor_7 = New System.Windows.Forms.Button()
        Me.btnColor_46 = New System.Windows.Forms.Button()
        Me.btnColor_38 = New System.Windows.Forms.Button()
        Me.btnColor_30 = New System.Windows.Forms.Button()
        Me.btnColor_22 = New System.Windows.Forms.Button()
        Me.btnColor_14 = New System.Windows.Forms.Button()
        Me.btnColor_6 = New System.Windows.Forms.Button()
        Me.btnColor_45 = New System.Windows.Forms.Button()
        Me.btnColor_37 = New System.Windows.Forms.Button()
        Me.btnColor_29 = New System.Windows.Forms.Button()
        Me.btnColor_21 = New System.Windows.Forms.Button()
        Me.btnColor_13 = New System.Windows.Forms.Button()
        Me.btnColor_5 = New System.Windows.Forms.Button()
        Me.btnColor_44 = New System.Windows.Forms.Button()
        Me.btnColor_36 = New System.Windows.Forms.Button()
        Me.btnColor_28 = New System.Windows.Forms.Button()
        Me.btnColor_20 = New System.Windows.Forms.Button()
        Me.btnColor_12 = New System.Windows.Forms.Button()
        Me.btnColor_4 = New System.Windows.Forms.Button()
        Me.btnColor_43 = New System.Windows.Forms.Button()
        Me.btnColor_35 = New System.Windows.Forms.Button()
        Me.btnColor_27 = New System.Windows.Forms.Button()
        Me.btnColor_19 = New System.Windows.Forms.Button()
        Me.btnColor_11 = New System.Windows.Forms.Button()
        Me.btnColor_3 = New System.Windows.Forms.Button()
        Me.btnColor_42 = New System.Windows.Forms.Button()
        Me.btnColor_34 = New System.Windows.Forms.Button()
        Me.btnColor_26 = New System.Windows.Forms.Button()
        Me.btnColor_18 = New System.Windows.Forms.Button()
        Me.btnColor_10 = New System.Windows.Forms.Button()
        Me.btnColor_2 = New System.Windows.Forms.Button()
        Me.btnColor_41 = New System.Windows.Forms.Button()
        Me.btnColor_33 = New System.Windows.Forms.Button()
        Me.btnColor_25 = New System.Windows.Forms.Button()
        Me.btnColor_17 = New System.Windows.Forms.Button()
        Me.btnColor_9 = New System.Windows.Forms.Button()
        Me.btnColor_1 = New System.Windows.Forms.Button()
        Me.btnColor_40 = New System.Windows.Forms.Button()
        Me.btnColor_32 = New System.Windows.Forms.Button()
        Me.btnColor_24 = New System.Windows.Forms.Button()
        Me.btnColor_16 = New System.Windows.Forms.Button()
        Me.btnColor_8 = New System.Windows.Forms.Button()
        Me.btnColor_0 = New System.Windows.Forms.Button()
        Me.MenuColor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCopyRGB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPasteRGB = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRGBFromAO = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picColor.SuspendLayout()
        Me.MenuColor.SuspendLayout()
        Me.SuspendLayout()
        '
        'picColor
        '
        Me.picColor.BackColor = System.Drawing.SystemColors.Control
        Me.picColor.Controls.Add(Me.btnColor_55)
        Me.picColor.Controls.Add(Me.btnColor_54)
        Me.picColor.Controls.Add(Me.btnColor_53)
        Me.picColor.Controls.Add(Me.btnColor_52)
        Me.picColor.Controls.Add(Me.btnColor_51)
        Me.picColor.Controls.Add(Me.btnColor_50)
        Me.picColor.Controls.Add(Me.btnColor_49)
        Me.picColor.Controls.Add(Me.btnColor_48)
        Me.picColor.Controls.Add(Me.btnColorUser_Create)
        Me.picColor.Controls.Add(Me.btnColorUser_15)
        Me.picColor.Controls.Add(Me.btnColorUser_7)
        Me.picColor.Controls.Add(Me.btnColorUser_14)
        Me.picColor.Controls.Add(Me.btnColorUser_6)
        Me.picColor.Controls.Add(Me.btnColorUser_13)
        Me.picColor.Controls.Add(Me.btnColorUser_5)
        Me.picColor.Controls.Add(Me.btnColorUser_12)
        Me.picColor.Controls.Add(Me.btnColorUser_4)
        Me.picColor.Controls.Add(Me.btnColorUser_11)
        Me.picColor.Controls.Add(Me.btnColorUser_3)
        Me.picColor.Controls.Add(Me.btnColorUser_10)
        Me.picColor.Controls.Add(Me.btnColorUser_2)
        Me.picColor.Controls.Add(Me.btnColorUser_9)
        Me.picColor.Controls.Add(Me.btnColorUser_1)
        Me.picColor.Controls.Add(Me.btnColorUser_8)
        Me.picColor.Controls.Add(Me.btnColorUser_0)
        Me.picColor.Controls.Add(Me.btnTransparentColor)
        Me.picColor.Controls.Add(Me.btnColor_47)
        Me.picColor.Controls.Add(Me.btnColor_39)
        Me.picColor.Controls.Add(Me.btnColor_31)
        Me.picColor.Controls.Add(Me.btnColor_23)
        Me.picColor.Controls.Add(Me.btnColor_15)
        Me.picColor.Controls.Add(Me.btnColor_7)
        Me.picColor.Controls.Add(Me.btnColor_46)
        Me.picColor.Controls.Add(Me.btnColor_38)
        Me.picColor.Controls.Add(Me.btnColor_30)
        Me.picColor.Controls.Add(Me.btnColor_22)
        Me.picColor.Controls.Add(Me.btnColor_14)
        Me.picColor.Controls.Add(Me.btnColor_6)
        Me.picColor.Controls.Add(Me.btnColor_45)
        Me.picColor.Controls.Add(Me.btnColor_37)
        Me.picColor.Controls.Add(Me.btnColor_29)
        Me.picColor.Controls.Add(Me.btnColor_21)
        Me.picColor.Controls.Add(Me.btnColor_13)
        Me.picColor.Controls.Add(Me.btnColor_5)
        Me.picColor.Controls.Add(Me.btnColor_44)
        Me.picColor.Controls.Add(Me.btnColor_36)
        Me.picColor.Controls.Add(Me.btnColor_28)
        Me.picColor.Controls.Add(Me.btnColor_20)
        Me.picColor.Controls.Add(Me.btnColor_12)
        Me.picColor.Controls.Add(Me.btnColor_4)
        Me.picColor.Controls.Add(Me.btnColor_43)
        Me.picColor.Controls.Add(Me.btnColor_35)
        Me.picColor.Controls.Add(Me.btnColor_27)
        Me.picColor.Controls.Add(Me.btnColor_19)
        Me.picColor.Controls.Add(Me.btnColor_11)
        Me.picColor.Controls.Add(Me.btnColor_3)
        Me.picColor.Controls.Add(Me.btnColor_42)
        Me.picColor.Controls.Add(Me.btnColor_34)
        Me.picColor.Controls.Add(Me.btnColor_26)
        Me.picColor.Controls.Add(Me.btnColor_18)
        Me.picColor.Controls.Add(Me.btnColor_10)
        Me.picColor.Controls.Add(Me.btnColor_2)
        Me.picColor.Controls.Add(Me.btnColor_41)
        Me.picColor.Controls.Add(Me.btnColor_33)
        Me.picColor.Controls.Add(Me.btnColor_25)
        Me.picColor.Controls.Add(Me.btnColor_17)
        Me.picColor.Controls.Add(Me.btnColor_9)
        Me.picColor.Controls.Add(Me.btnColor_1)
        Me.picColor.Controls.Add(Me.btnColor_40)
        Me.picColor.Controls.Add(Me.btnColor_32)
        Me.picColor.Controls.Add(Me.btnColor_24)
        Me.picColor.Controls.Add(Me.btnColor_16)
        Me.picColor.Controls.Add(Me.btnColor_8)
        Me.picColor.Controls.Add(Me.btnColor_0)
        Me.picColor.Location = New System.Drawing.Point(0, 0)
        Me.picColor.Name = "picColor"
        Me.picColor.Size = New System.Drawing.Size(164, 234)
        Me.picColor.TabIndex = 9
        '
        'btnColor_55
        '
        Me.btnColor_55.BackColor = System.Drawing.Color.Purple
        Me.btnColor_55.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_55.Location = New System.Drawing.Point(142, 122)
        Me.btnColor_55.Name = "btnColor_55"
        Me.btnColor_55.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_55.TabIndex = 55
        Me.btnColor_55.UseVisualStyleBackColor = False
        '
        'btnColor_54
        '
        Me.btnColor_54.BackColor = System.Drawing.Color.Navy
        Me.btnColor_54.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_54.Location = New System.Drawing.Point(122, 122)
        Me.btnColor_54.Name = "btnColor_54"
        Me.btnColor_54.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_54.TabIndex = 48
        Me.btnColor_54.UseVisualStyleBackColor = False
        '
        'btnColor_53
        '
        Me.btnColor_53.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_53.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_53.Location = New System.Drawing.Point(102, 122)
        Me.btnColor_53.Name = "btnColor_53"
        Me.btnColor_53.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_53.TabIndex = 41
        Me.btnColor_53.UseVisualStyleBackColor = False
        '
        'btnColor_52
        '
        Me.btnColor_52.BackColor = System.Drawing.Color.Green
        Me.btnColor_52.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_52.Location = New System.Drawing.Point(82, 122)
        Me.btnColor_52.Name = "btnColor_52"
        Me.btnColor_52.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_52.TabIndex = 34
        Me.btnColor_52.UseVisualStyleBackColor = False
        '
        'btnColor_51
        '
        Me.btnColor_51.BackColor = System.Drawing.Color.Olive
        Me.btnColor_51.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_51.Location = New System.Drawing.Point(62, 122)
        Me.btnColor_51.Name = "btnColor_51"
        Me.btnColor_51.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_51.TabIndex = 27
        Me.btnColor_51.UseVisualStyleBackColor = False
        '
        'btnColor_50
        '
        Me.btnColor_50.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor_50.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_50.Location = New System.Drawing.Point(42, 122)
        Me.btnColor_50.Name = "btnColor_50"
        Me.btnColor_50.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_50.TabIndex = 20
        Me.btnColor_50.UseVisualStyleBackColor = False
        '
        'btnColor_49
        '
        Me.btnColor_49.BackColor = System.Drawing.Color.Maroon
        Me.btnColor_49.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_49.Location = New System.Drawing.Point(22, 122)
        Me.btnColor_49.Name = "btnColor_49"
        Me.btnColor_49.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_49.TabIndex = 13
        Me.btnColor_49.UseVisualStyleBackColor = False
        '
        'btnColor_48
        '
        Me.btnColor_48.BackColor = System.Drawing.Color.Black
        Me.btnColor_48.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_48.Location = New System.Drawing.Point(2, 122)
        Me.btnColor_48.Name = "btnColor_48"
        Me.btnColor_48.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_48.TabIndex = 6
        Me.btnColor_48.UseVisualStyleBackColor = False
        '
        'btnColorUser_Create
        '
        Me.btnColorUser_Create.BackColor = System.Drawing.SystemColors.Control
        Me.btnColorUser_Create.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_Create.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnColorUser_Create.Location = New System.Drawing.Point(2, 210)
        Me.btnColorUser_Create.Name = "btnColorUser_Create"
        Me.btnColorUser_Create.Size = New System.Drawing.Size(158, 22)
        Me.btnColorUser_Create.TabIndex = 73
        Me.btnColorUser_Create.Text = "色の作成..."
        Me.btnColorUser_Create.UseVisualStyleBackColor = False
        '
        'btnColorUser_15
        '
        Me.btnColorUser_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_15.Location = New System.Drawing.Point(142, 188)
        Me.btnColorUser_15.Name = "btnColorUser_15"
        Me.btnColorUser_15.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_15.TabIndex = 72
        Me.btnColorUser_15.UseVisualStyleBackColor = False
        '
        'btnColorUser_7
        '
        Me.btnColorUser_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_7.Location = New System.Drawing.Point(142, 166)
        Me.btnColorUser_7.Name = "btnColorUser_7"
        Me.btnColorUser_7.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_7.TabIndex = 64
        Me.btnColorUser_7.UseVisualStyleBackColor = False
        '
        'btnColorUser_14
        '
        Me.btnColorUser_14.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_14.Location = New System.Drawing.Point(122, 188)
        Me.btnColorUser_14.Name = "btnColorUser_14"
        Me.btnColorUser_14.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_14.TabIndex = 71
        Me.btnColorUser_14.UseVisualStyleBackColor = False
        '
        'btnColorUser_6
        '
        Me.btnColorUser_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_6.Location = New System.Drawing.Point(122, 166)
        Me.btnColorUser_6.Name = "btnColorUser_6"
        Me.btnColorUser_6.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_6.TabIndex = 63
        Me.btnColorUser_6.UseVisualStyleBackColor = False
        '
        'btnColorUser_13
        '
        Me.btnColorUser_13.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_13.Location = New System.Drawing.Point(102, 188)
        Me.btnColorUser_13.Name = "btnColorUser_13"
        Me.btnColorUser_13.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_13.TabIndex = 70
        Me.btnColorUser_13.UseVisualStyleBackColor = False
        '
        'btnColorUser_5
        '
        Me.btnColorUser_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_5.Location = New System.Drawing.Point(102, 166)
        Me.btnColorUser_5.Name = "btnColorUser_5"
        Me.btnColorUser_5.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_5.TabIndex = 62
        Me.btnColorUser_5.UseVisualStyleBackColor = False
        '
        'btnColorUser_12
        '
        Me.btnColorUser_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_12.Location = New System.Drawing.Point(82, 188)
        Me.btnColorUser_12.Name = "btnColorUser_12"
        Me.btnColorUser_12.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_12.TabIndex = 69
        Me.btnColorUser_12.UseVisualStyleBackColor = False
        '
        'btnColorUser_4
        '
        Me.btnColorUser_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_4.Location = New System.Drawing.Point(82, 166)
        Me.btnColorUser_4.Name = "btnColorUser_4"
        Me.btnColorUser_4.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_4.TabIndex = 61
        Me.btnColorUser_4.UseVisualStyleBackColor = False
        '
        'btnColorUser_11
        '
        Me.btnColorUser_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_11.Location = New System.Drawing.Point(62, 188)
        Me.btnColorUser_11.Name = "btnColorUser_11"
        Me.btnColorUser_11.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_11.TabIndex = 68
        Me.btnColorUser_11.UseVisualStyleBackColor = False
        '
        'btnColorUser_3
        '
        Me.btnColorUser_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_3.Location = New System.Drawing.Point(62, 166)
        Me.btnColorUser_3.Name = "btnColorUser_3"
        Me.btnColorUser_3.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_3.TabIndex = 60
        Me.btnColorUser_3.UseVisualStyleBackColor = False
        '
        'btnColorUser_10
        '
        Me.btnColorUser_10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_10.Location = New System.Drawing.Point(42, 188)
        Me.btnColorUser_10.Name = "btnColorUser_10"
        Me.btnColorUser_10.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_10.TabIndex = 67
        Me.btnColorUser_10.UseVisualStyleBackColor = False
        '
        'btnColorUser_2
        '
        Me.btnColorUser_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_2.Location = New System.Drawing.Point(42, 166)
        Me.btnColorUser_2.Name = "btnColorUser_2"
        Me.btnColorUser_2.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_2.TabIndex = 59
        Me.btnColorUser_2.UseVisualStyleBackColor = False
        '
        'btnColorUser_9
        '
        Me.btnColorUser_9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_9.Location = New System.Drawing.Point(22, 188)
        Me.btnColorUser_9.Name = "btnColorUser_9"
        Me.btnColorUser_9.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_9.TabIndex = 66
        Me.btnColorUser_9.UseVisualStyleBackColor = False
        '
        'btnColorUser_1
        '
        Me.btnColorUser_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_1.Location = New System.Drawing.Point(22, 166)
        Me.btnColorUser_1.Name = "btnColorUser_1"
        Me.btnColorUser_1.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_1.TabIndex = 58
        Me.btnColorUser_1.UseVisualStyleBackColor = False
        '
        'btnColorUser_8
        '
        Me.btnColorUser_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColorUser_8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_8.Location = New System.Drawing.Point(2, 188)
        Me.btnColorUser_8.Name = "btnColorUser_8"
        Me.btnColorUser_8.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_8.TabIndex = 65
        Me.btnColorUser_8.UseVisualStyleBackColor = False
        '
        'btnColorUser_0
        '
        Me.btnColorUser_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_0.Location = New System.Drawing.Point(2, 166)
        Me.btnColorUser_0.Name = "btnColorUser_0"
        Me.btnColorUser_0.Size = New System.Drawing.Size(18, 20)
        Me.btnColorUser_0.TabIndex = 57
        Me.btnColorUser_0.UseVisualStyleBackColor = True
        '
        'btnTransparentColor
        '
        Me.btnTransparentColor.BackColor = System.Drawing.SystemColors.Control
        Me.btnTransparentColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTransparentColor.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTransparentColor.Location = New System.Drawing.Point(2, 142)
        Me.btnTransparentColor.Name = "btnTransparentColor"
        Me.btnTransparentColor.Size = New System.Drawing.Size(158, 22)
        Me.btnTransparentColor.TabIndex = 56
        Me.btnTransparentColor.Text = "透　明"
        Me.btnTransparentColor.UseVisualStyleBackColor = False
        '
        'btnColor_47
        '
        Me.btnColor_47.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColor_47.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_47.Location = New System.Drawing.Point(142, 102)
        Me.btnColor_47.Name = "btnColor_47"
        Me.btnColor_47.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_47.TabIndex = 54
        Me.btnColor_47.UseVisualStyleBackColor = False
        '
        'btnColor_39
        '
        Me.btnColor_39.BackColor = System.Drawing.Color.Magenta
        Me.btnColor_39.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_39.Location = New System.Drawing.Point(142, 82)
        Me.btnColor_39.Name = "btnColor_39"
        Me.btnColor_39.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_39.TabIndex = 53
        Me.btnColor_39.UseVisualStyleBackColor = False
        '
        'btnColor_31
        '
        Me.btnColor_31.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_31.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_31.Location = New System.Drawing.Point(142, 62)
        Me.btnColor_31.Name = "btnColor_31"
        Me.btnColor_31.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_31.TabIndex = 52
        Me.btnColor_31.UseVisualStyleBackColor = False
        '
        'btnColor_23
        '
        Me.btnColor_23.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_23.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_23.Location = New System.Drawing.Point(142, 42)
        Me.btnColor_23.Name = "btnColor_23"
        Me.btnColor_23.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_23.TabIndex = 51
        Me.btnColor_23.UseVisualStyleBackColor = False
        '
        'btnColor_15
        '
        Me.btnColor_15.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_15.Location = New System.Drawing.Point(142, 22)
        Me.btnColor_15.Name = "btnColor_15"
        Me.btnColor_15.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_15.TabIndex = 50
        Me.btnColor_15.UseVisualStyleBackColor = False
        '
        'btnColor_7
        '
        Me.btnColor_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_7.Location = New System.Drawing.Point(142, 2)
        Me.btnColor_7.Name = "btnColor_7"
        Me.btnColor_7.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_7.TabIndex = 49
        Me.btnColor_7.UseVisualStyleBackColor = False
        '
        'btnColor_46
        '
        Me.btnColor_46.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColor_46.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_46.Location = New System.Drawing.Point(122, 102)
        Me.btnColor_46.Name = "btnColor_46"
        Me.btnColor_46.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_46.TabIndex = 47
        Me.btnColor_46.UseVisualStyleBackColor = False
        '
        'btnColor_38
        '
        Me.btnColor_38.BackColor = System.Drawing.Color.Blue
        Me.btnColor_38.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_38.Location = New System.Drawing.Point(122, 82)
        Me.btnColor_38.Name = "btnColor_38"
        Me.btnColor_38.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_38.TabIndex = 46
        Me.btnColor_38.UseVisualStyleBackColor = False
        '
        'btnColor_30
        '
        Me.btnColor_30.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_30.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_30.Location = New System.Drawing.Point(122, 62)
        Me.btnColor_30.Name = "btnColor_30"
        Me.btnColor_30.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_30.TabIndex = 45
        Me.btnColor_30.UseVisualStyleBackColor = False
        '
        'btnColor_22
        '
        Me.btnColor_22.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_22.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_22.Location = New System.Drawing.Point(122, 42)
        Me.btnColor_22.Name = "btnColor_22"
        Me.btnColor_22.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_22.TabIndex = 44
        Me.btnColor_22.UseVisualStyleBackColor = False
        '
        'btnColor_14
        '
        Me.btnColor_14.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_14.Location = New System.Drawing.Point(122, 22)
        Me.btnColor_14.Name = "btnColor_14"
        Me.btnColor_14.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_14.TabIndex = 43
        Me.btnColor_14.UseVisualStyleBackColor = False
        '
        'btnColor_6
        '
        Me.btnColor_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_6.Location = New System.Drawing.Point(122, 2)
        Me.btnColor_6.Name = "btnColor_6"
        Me.btnColor_6.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_6.TabIndex = 42
        Me.btnColor_6.UseVisualStyleBackColor = False
        '
        'btnColor_45
        '
        Me.btnColor_45.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_45.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_45.Location = New System.Drawing.Point(102, 102)
        Me.btnColor_45.Name = "btnColor_45"
        Me.btnColor_45.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_45.TabIndex = 40
        Me.btnColor_45.UseVisualStyleBackColor = False
        '
        'btnColor_37
        '
        Me.btnColor_37.BackColor = System.Drawing.Color.Cyan
        Me.btnColor_37.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_37.Location = New System.Drawing.Point(102, 82)
        Me.btnColor_37.Name = "btnColor_37"
        Me.btnColor_37.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_37.TabIndex = 39
        Me.btnColor_37.UseVisualStyleBackColor = False
        '
        'btnColor_29
        '
        Me.btnColor_29.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_29.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_29.Location = New System.Drawing.Point(102, 62)
        Me.btnColor_29.Name = "btnColor_29"
        Me.btnColor_29.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_29.TabIndex = 38
        Me.btnColor_29.UseVisualStyleBackColor = False
        '
        'btnColor_21
        '
        Me.btnColor_21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_21.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_21.Location = New System.Drawing.Point(102, 42)
        Me.btnColor_21.Name = "btnColor_21"
        Me.btnColor_21.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_21.TabIndex = 37
        Me.btnColor_21.UseVisualStyleBackColor = False
        '
        'btnColor_13
        '
        Me.btnColor_13.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColor_13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_13.Location = New System.Drawing.Point(102, 22)
        Me.btnColor_13.Name = "btnColor_13"
        Me.btnColor_13.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_13.TabIndex = 36
        Me.btnColor_13.UseVisualStyleBackColor = False
        '
        'btnColor_5
        '
        Me.btnColor_5.BackColor = System.Drawing.Color.LightCyan
        Me.btnColor_5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_5.Location = New System.Drawing.Point(102, 2)
        Me.btnColor_5.Name = "btnColor_5"
        Me.btnColor_5.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_5.TabIndex = 35
        Me.btnColor_5.UseVisualStyleBackColor = False
        '
        'btnColor_44
        '
        Me.btnColor_44.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor_44.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_44.Location = New System.Drawing.Point(82, 102)
        Me.btnColor_44.Name = "btnColor_44"
        Me.btnColor_44.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_44.TabIndex = 33
        Me.btnColor_44.UseVisualStyleBackColor = False
        '
        'btnColor_36
        '
        Me.btnColor_36.BackColor = System.Drawing.Color.Lime
        Me.btnColor_36.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_36.Location = New System.Drawing.Point(82, 82)
        Me.btnColor_36.Name = "btnColor_36"
        Me.btnColor_36.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_36.TabIndex = 32
        Me.btnColor_36.UseVisualStyleBackColor = False
        '
        'btnColor_28
        '
        Me.btnColor_28.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnColor_28.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_28.Location = New System.Drawing.Point(82, 62)
        Me.btnColor_28.Name = "btnColor_28"
        Me.btnColor_28.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_28.TabIndex = 31
        Me.btnColor_28.UseVisualStyleBackColor = False
        '
        'btnColor_20
        '
        Me.btnColor_20.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColor_20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_20.Location = New System.Drawing.Point(82, 42)
        Me.btnColor_20.Name = "btnColor_20"
        Me.btnColor_20.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_20.TabIndex = 30
        Me.btnColor_20.UseVisualStyleBackColor = False
        '
        'btnColor_12
        '
        Me.btnColor_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColor_12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_12.Location = New System.Drawing.Point(82, 22)
        Me.btnColor_12.Name = "btnColor_12"
        Me.btnColor_12.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_12.TabIndex = 29
        Me.btnColor_12.UseVisualStyleBackColor = False
        '
        'btnColor_4
        '
        Me.btnColor_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColor_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_4.Location = New System.Drawing.Point(82, 2)
        Me.btnColor_4.Name = "btnColor_4"
        Me.btnColor_4.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_4.TabIndex = 28
        Me.btnColor_4.UseVisualStyleBackColor = False
        '
        'btnColor_43
        '
        Me.btnColor_43.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor_43.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_43.Location = New System.Drawing.Point(62, 102)
        Me.btnColor_43.Name = "btnColor_43"
        Me.btnColor_43.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_43.TabIndex = 26
        Me.btnColor_43.UseVisualStyleBackColor = False
        '
        'btnColor_35
        '
        Me.btnColor_35.BackColor = System.Drawing.Color.Yellow
        Me.btnColor_35.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_35.Location = New System.Drawing.Point(62, 82)
        Me.btnColor_35.Name = "btnColor_35"
        Me.btnColor_35.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_35.TabIndex = 25
        Me.btnColor_35.UseVisualStyleBackColor = False
        '
        'btnColor_27
        '
        Me.btnColor_27.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnColor_27.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_27.Location = New System.Drawing.Point(62, 62)
        Me.btnColor_27.Name = "btnColor_27"
        Me.btnColor_27.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_27.TabIndex = 24
        Me.btnColor_27.UseVisualStyleBackColor = False
        '
        'btnColor_19
        '
        Me.btnColor_19.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColor_19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_19.Location = New System.Drawing.Point(62, 42)
        Me.btnColor_19.Name = "btnColor_19"
        Me.btnColor_19.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_19.TabIndex = 23
        Me.btnColor_19.UseVisualStyleBackColor = False
        '
        'btnColor_11
        '
        Me.btnColor_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColor_11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_11.Location = New System.Drawing.Point(62, 22)
        Me.btnColor_11.Name = "btnColor_11"
        Me.btnColor_11.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_11.TabIndex = 22
        Me.btnColor_11.UseVisualStyleBackColor = False
        '
        'btnColor_3
        '
        Me.btnColor_3.BackColor = System.Drawing.Color.LightYellow
        Me.btnColor_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_3.Location = New System.Drawing.Point(62, 2)
        Me.btnColor_3.Name = "btnColor_3"
        Me.btnColor_3.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_3.TabIndex = 21
        Me.btnColor_3.UseVisualStyleBackColor = False
        '
        'btnColor_42
        '
        Me.btnColor_42.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor_42.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_42.Location = New System.Drawing.Point(42, 102)
        Me.btnColor_42.Name = "btnColor_42"
        Me.btnColor_42.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_42.TabIndex = 19
        Me.btnColor_42.UseVisualStyleBackColor = False
        '
        'btnColor_34
        '
        Me.btnColor_34.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor_34.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_34.Location = New System.Drawing.Point(42, 82)
        Me.btnColor_34.Name = "btnColor_34"
        Me.btnColor_34.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_34.TabIndex = 18
        Me.btnColor_34.UseVisualStyleBackColor = False
        '
        'btnColor_26
        '
        Me.btnColor_26.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnColor_26.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_26.Location = New System.Drawing.Point(42, 62)
        Me.btnColor_26.Name = "btnColor_26"
        Me.btnColor_26.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_26.TabIndex = 17
        Me.btnColor_26.UseVisualStyleBackColor = False
        '
        'btnColor_18
        '
        Me.btnColor_18.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColor_18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_18.Location = New System.Drawing.Point(42, 42)
        Me.btnColor_18.Name = "btnColor_18"
        Me.btnColor_18.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_18.TabIndex = 16
        Me.btnColor_18.UseVisualStyleBackColor = False
        '
        'btnColor_10
        '
        Me.btnColor_10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColor_10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_10.Location = New System.Drawing.Point(42, 22)
        Me.btnColor_10.Name = "btnColor_10"
        Me.btnColor_10.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_10.TabIndex = 15
        Me.btnColor_10.UseVisualStyleBackColor = False
        '
        'btnColor_2
        '
        Me.btnColor_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColor_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_2.Location = New System.Drawing.Point(42, 2)
        Me.btnColor_2.Name = "btnColor_2"
        Me.btnColor_2.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_2.TabIndex = 14
        Me.btnColor_2.UseVisualStyleBackColor = False
        '
        'btnColor_41
        '
        Me.btnColor_41.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnColor_41.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_41.Location = New System.Drawing.Point(22, 102)
        Me.btnColor_41.Name = "btnColor_41"
        Me.btnColor_41.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_41.TabIndex = 12
        Me.btnColor_41.UseVisualStyleBackColor = False
        '
        'btnColor_33
        '
        Me.btnColor_33.BackColor = System.Drawing.Color.Red
        Me.btnColor_33.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_33.Location = New System.Drawing.Point(22, 82)
        Me.btnColor_33.Name = "btnColor_33"
        Me.btnColor_33.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_33.TabIndex = 11
        Me.btnColor_33.UseVisualStyleBackColor = False
        '
        'btnColor_25
        '
        Me.btnColor_25.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnColor_25.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_25.Location = New System.Drawing.Point(22, 62)
        Me.btnColor_25.Name = "btnColor_25"
        Me.btnColor_25.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_25.TabIndex = 10
        Me.btnColor_25.UseVisualStyleBackColor = False
        '
        'btnColor_17
        '
        Me.btnColor_17.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColor_17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_17.Location = New System.Drawing.Point(22, 42)
        Me.btnColor_17.Name = "btnColor_17"
        Me.btnColor_17.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_17.TabIndex = 9
        Me.btnColor_17.UseVisualStyleBackColor = False
        '
        'btnColor_9
        '
        Me.btnColor_9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColor_9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_9.Location = New System.Drawing.Point(22, 22)
        Me.btnColor_9.Name = "btnColor_9"
        Me.btnColor_9.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_9.TabIndex = 8
        Me.btnColor_9.UseVisualStyleBackColor = False
        '
        'btnColor_1
        '
        Me.btnColor_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColor_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_1.Location = New System.Drawing.Point(22, 2)
        Me.btnColor_1.Name = "btnColor_1"
        Me.btnColor_1.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_1.TabIndex = 7
        Me.btnColor_1.UseVisualStyleBackColor = False
        '
        'btnColor_40
        '
        Me.btnColor_40.BackColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.btnColor_40.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_40.Location = New System.Drawing.Point(2, 102)
        Me.btnColor_40.Name = "btnColor_40"
        Me.btnColor_40.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_40.TabIndex = 5
        Me.btnColor_40.UseVisualStyleBackColor = False
        '
        'btnColor_32
        '
        Me.btnColor_32.BackColor = System.Drawing.Color.Gray
        Me.btnColor_32.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_32.Location = New System.Drawing.Point(2, 82)
        Me.btnColor_32.Name = "btnColor_32"
        Me.btnColor_32.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_32.TabIndex = 4
        Me.btnColor_32.UseVisualStyleBackColor = False
        '
        'btnColor_24
        '
        Me.btnColor_24.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnColor_24.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_24.Location = New System.Drawing.Point(2, 62)
        Me.btnColor_24.Name = "btnColor_24"
        Me.btnColor_24.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_24.TabIndex = 3
        Me.btnColor_24.UseVisualStyleBackColor = False
        '
        'btnColor_16
        '
        Me.btnColor_16.BackColor = System.Drawing.Color.Silver
        Me.btnColor_16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_16.Location = New System.Drawing.Point(2, 42)
        Me.btnColor_16.Name = "btnColor_16"
        Me.btnColor_16.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_16.TabIndex = 2
        Me.btnColor_16.UseVisualStyleBackColor = False
        '
        'btnColor_8
        '
        Me.btnColor_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColor_8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_8.Location = New System.Drawing.Point(2, 22)
        Me.btnColor_8.Name = "btnColor_8"
        Me.btnColor_8.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_8.TabIndex = 1
        Me.btnColor_8.UseVisualStyleBackColor = False
        '
        'btnColor_0
        '
        Me.btnColor_0.BackColor = System.Drawing.Color.White
        Me.btnColor_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColor_0.Location = New System.Drawing.Point(2, 2)
        Me.btnColor_0.Name = "btnColor_0"
        Me.btnColor_0.Size = New System.Drawing.Size(18, 18)
        Me.btnColor_0.TabIndex = 0
        Me.btnColor_0.UseVisualStyleBackColor = False
        '
        'MenuColor
        '
        Me.MenuColor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopyRGB, Me.MenuPasteRGB, Me.MenuRGBFromAO})
        Me.MenuColor.Name = "MenuColor"
        Me.MenuColor.Size = New System.Drawing.Size(237, 70)
        '
        'MenuCopyRGB
        '
        Me.MenuCopyRGB.Name = "MenuCopyRGB"
        Me.MenuCopyRGB.Size = New System.Drawing.Size(236, 22)
        Me.MenuCopyRGB.Text = "RGB値をクリップボードにコピー"
        '
        'MenuPasteRGB
        '
        Me.MenuPasteRGB.Name = "MenuPasteRGB"
        Me.MenuPasteRGB.Size = New System.Drawing.Size(236, 22)
        Me.MenuPasteRGB.Text = "RGB値をクリップボードから貼り付け"
        '
        'MenuRGBFromAO
        '
        Me.MenuRGBFromAO.Name = "MenuRGBFromAO"
        Me.MenuRGBFromAO.Size = New System.Drawing.Size(236, 22)
        Me.MenuRGBFromAO.Text = "アクティブオブジェクトの色を取得"
        '
        'frmColor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(164, 235)
        Me.Controls.Add(Me.picColor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmColor"
        Me.picColor.ResumeLayout(False)
        Me.MenuColor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picColor As System.Windows.Forms.Panel
    Friend WithEvents btnColorUser_Create As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_15 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_7 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_14 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_6 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_13 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_5 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_12 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_4 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_11 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_3 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_10 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_2 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_9 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_1 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_8 As System.Windows.Forms.Button
    Friend WithEvents btnColorUser_0 As System.Windows.Forms.Button
    Friend WithEvents btnTransparentColor As System.Windows.Forms.Button
    Friend WithEvents btnColor_47 As System.Windows.Forms.Button
    Friend WithEvents btnColor_39 As System.Windows.Forms.Button
    Friend WithEvents btnColor_31 As System.Windows.Forms.Button
    Friend WithEvents btnColor_23 As System.Windows.Forms.Button
    Friend WithEvents btnColor_15 As System.Windows.Forms.Button
    Friend WithEvents btnColor_7 As System.Windows.Forms.Button
    Friend WithEvents btnColor_46 As System.Windows.Forms.Button
    Friend WithEvents btnColor_38 As System.Windows.Forms.Button
    Friend WithEvents btnColor_30 As System.Windows.Forms.Button
    Friend WithEvents btnColor_22 As System.Windows.Forms.Button
    Friend WithEvents btnColor_14 As System.Windows.Forms.Button
    Friend WithEvents btnColor_6 As System.Windows.Forms.Button
    Friend WithEvents btnColor_45 As System.Windows.Forms.Button
    Friend WithEvents btnColor_37 As System.Windows.Forms.Button
    Friend WithEvents btnColor_29 As System.Windows.Forms.Button
    Friend WithEvents btnColor_21 As System.Windows.Forms.Button
    Friend WithEvents btnColor_13 As System.Windows.Forms.Button
    Friend WithEvents btnColor_5 As System.Windows.Forms.Button
    Friend WithEvents btnColor_44 As System.Windows.Forms.Button
    Friend WithEvents btnColor_36 As System.Windows.Forms.Button
    Friend WithEvents btnColor_28 As System.Windows.Forms.Button
    Friend WithEvents btnColor_20 As System.Windows.Forms.Button
    Friend WithEvents btnColor_12 As System.Windows.Forms.Button
    Friend WithEvents btnColor_4 As System.Windows.Forms.Button
    Friend WithEvents btnColor_43 As System.Windows.Forms.Button
    Friend WithEvents btnColor_35 As System.Windows.Forms.Button
    Friend WithEvents btnColor_27 As System.Windows.Forms.Button
    Friend WithEvents btnColor_19 As System.Windows.Forms.Button
    Friend WithEvents btnColor_11 As System.Windows.Forms.Button
    Friend WithEvents btnColor_3 As System.Windows.Forms.Button
    Friend WithEvents btnColor_42 As System.Windows.Forms.Button
    Friend WithEvents btnColor_34 As System.Windows.Forms.Button
    Friend WithEvents btnColor_26 As System.Windows.Forms.Button
    Friend WithEvents btnColor_18 As System.Windows.Forms.Button
    Friend WithEvents btnColor_10 As System.Windows.Forms.Button
    Friend WithEvents btnColor_2 As System.Windows.Forms.Button
    Friend WithEvents btnColor_41 As System.Windows.Forms.Button
    Friend WithEvents btnColor_33 As System.Windows.Forms.Button
    Friend WithEvents btnColor_25 As System.Windows.Forms.Button
    Friend WithEvents btnColor_17 As System.Windows.Forms.Button
    Friend WithEvents btnColor_9 As System.Windows.Forms.Button
    Friend WithEvents btnColor_1 As System.Windows.Forms.Button
    Friend WithEvents btnColor_40 As System.Windows.Forms.Button
    Friend WithEvents btnColor_32 As System.Windows.Forms.Button
    Friend WithEvents btnColor_24 As System.Windows.Forms.Button
    Friend WithEvents btnColor_16 As System.Windows.Forms.Button
    Friend WithEvents btnColor_8 As System.Windows.Forms.Button
    Friend WithEvents btnColor_0 As System.Windows.Forms.Button
    Friend WithEvents btnColor_55 As System.Windows.Forms.Button
    Friend WithEvents btnColor_54 As System.Windows.Forms.Button
    Friend WithEvents btnColor_53 As System.Windows.Forms.Button
    Friend WithEvents btnColor_52 As System.Windows.Forms.Button
    Friend WithEvents btnColor_51 As System.Windows.Forms.Button
    Friend WithEvents btnColor_50 As System.Windows.Forms.Button
    Friend WithEvents btnColor_49 As System.Windows.Forms.Button
    Friend WithEvents btnColor_48 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MenuColor As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuCopyRGB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteRGB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRGBFromAO As System.Windows.Forms.ToolStripMenuItem
End Class
