Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart8()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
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
        Me.btnColorUser_Create.Location = New System.Drawing.Point(2, 206)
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
        Me.btnColorUser_15.Location = New System.Drawing.Point(142, 186)
        Me.btnColorUser_15.Name = "btnColorUser_15"
        Me.btnColorUser_15.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_15.TabIndex = 72
        Me.btnColorUser_15.UseVisualStyleBackColor = False
        '
        'btnColorUser_7
        '
        Me.btnColorUser_7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_7.Location = New System.Drawing.Point(142, 166)
        Me.btnColorUser_7.Name = "btnColorUser_7"
        Me.btnColorUser_7.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_7.TabIndex = 64
        Me.btnColorUser_7.UseVisualStyleBackColor = False
        '
        'btnColorUser_14
        '
        Me.btnColorUser_14.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_14.Location = New System.Drawing.Point(122, 186)
        Me.btnColorUser_14.Name = "btnColorUser_14"
        Me.btnColorUser_14.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_14.TabIndex = 71
        Me.btnColorUser_14.UseVisualStyleBackColor = False
        '
        'btnColorUser_6
        '
        Me.btnColorUser_6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_6.Location = New System.Drawing.Point(122, 166)
        Me.btnColorUser_6.Name = "btnColorUser_6"
        Me.btnColorUser_6.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_6.TabIndex = 63
        Me.btnColorUser_6.UseVisualStyleBackColor = False
        '
        'btnColorUser_13
        '
        Me.btnColorUser_13.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_13.Location = New System.Drawing.Point(102, 186)
        Me.btnColorUser_13.Name = "btnColorUser_13"
        Me.btnColorUser_13.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_13.TabIndex = 70
        Me.btnColorUser_13.UseVisualStyleBackColor = False
        '
        'btnColorUser_5
        '
        Me.btnColorUser_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnColorUser_5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_5.Location = New System.Drawing.Point(102, 166)
        Me.btnColorUser_5.Name = "btnColorUser_5"
        Me.btnColorUser_5.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_5.TabIndex = 62
        Me.btnColorUser_5.UseVisualStyleBackColor = False
        '
        'btnColorUser_12
        '
        Me.btnColorUser_12.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_12.Location = New System.Drawing.Point(82, 186)
        Me.btnColorUser_12.Name = "btnColorUser_12"
        Me.btnColorUser_12.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_12.TabIndex = 69
        Me.btnColorUser_12.UseVisualStyleBackColor = False
        '
        'btnColorUser_4
        '
        Me.btnColorUser_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_4.Location = New System.Drawing.Point(82, 166)
        Me.btnColorUser_4.Name = "btnColorUser_4"
        Me.btnColorUser_4.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_4.TabIndex = 61
        Me.btnColorUser_4.UseVisualStyleBackColor = False
        '
        'btnColorUser_11
        '
        Me.btnColorUser_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_11.Location = New System.Drawing.Point(62, 186)
        Me.btnColorUser_11.Name = "btnColorUser_11"
        Me.btnColorUser_11.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_11.TabIndex = 68
        Me.btnColorUser_11.UseVisualStyleBackColor = False
        '
        'btnColorUser_3
        '
        Me.btnColorUser_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_3.Location = New System.Drawing.Point(62, 166)
        Me.btnColorUser_3.Name = "btnColorUser_3"
        Me.btnColorUser_3.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_3.TabIndex = 60
        Me.btnColorUser_3.UseVisualStyleBackColor = False
        '
        'btnColorUser_10
        '
        Me.btnColorUser_10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_10.Location = New System.Drawing.Point(42, 186)
        Me.btnColorUser_10.Name = "btnColorUser_10"
        Me.btnColorUser_10.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_10.TabIndex = 67
        Me.btnColorUser_10.UseVisualStyleBackColor = False
        '
        'btnColorUser_2
        '
        Me.btnColorUser_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_2.Location = New System.Drawing.Point(42, 166)
        Me.btnColorUser_2.Name = "btnColorUser_2"
        Me.btnColorUser_2.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_2.TabIndex = 59
        Me.btnColorUser_2.UseVisualStyleBackColor = False
        '
        'btnColorUser_9
        '
        Me.btnColorUser_9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnColorUser_9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_9.Location = New System.Drawing.Point(22, 186)
        Me.btnColorUser_9.Name = "btnColorUser_9"
        Me.btnColorUser_9.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_9.TabIndex = 66
        Me.btnColorUser_9.UseVisualStyleBackColor = False
        '
        'btnColorUser_1
        '
        Me.btnColorUser_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnColorUser_1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_1.Location = New System.Drawing.Point(22, 166)
        Me.btnColorUser_1.Name = "btnColorUser_1"
        Me.btnColorUser_1.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_1.TabIndex = 58
        Me.btnColorUser_1.UseVisualStyleBackColor = False
        '
        'btnColorUser_8
        '
        Me.btnColorUser_8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColorUser_8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_8.Location = New System.Drawing.Point(2, 186)
        Me.btnColorUser_8.Name = "btnColorUser_8"
        Me.btnColorUser_8.Size = New System.Drawing.Size(18, 18)
        Me.btnColorUser_8.TabIndex = 65
        Me.btnColorUser_8.UseVisualStyleBackColor = False
        '
        'btnColorUser_0
        '
        Me.btnColorUser_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorUser_0.Location = New System.Drawing.Point(2, 166)
        Me.btnColorUser_0.Name = "btnColorUser_0"
        Me.btnColorUser_0.Size = New System.Drawing.Size(18, 18)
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
        Me.btnColor_42.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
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
        Me.btnColor_40.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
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
        'lblCanvas
        '
        Me.lblCanvas.AutoSize = True
        Me.lblCanvas.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCanvas.Location = New System.Drawing.Point(17, 66)
        Me.lblCanvas.Name = "lblCanvas"
        Me.lblCanvas.Size = New System.Drawing.Size(66, 12)
        Me.lblCanvas.TabIndex = 15
        Me.lblCanvas.Text = "CanvasFont"
        Me.lblCanvas.Visible = False
        '
        'PopupMenuPoint
        '
        Me.PopupMenuPoint.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PMenuPointToGuideI, Me.PMenuPointToGuideV, Me.PMenuPointToGuideH, Me.PMenuPointOnCanvas, Me.PMenuPointOnAxis, Me.ToolStripSeparator120, Me.PMenuPointGuideITo, Me.PMenuPointGuideVTo, Me.PMenuPointGuideHTo, Me.ToolStripSeparator121, Me.PMenuPointXToPrev, Me.PMenuPointXToNext, Me.PMenuPointYToPrev, Me.PMenuPointYToNext, Me.ToolStripSeparator122, Me.PMenuPointDivide, Me.PMenuPointDelete})
        Me.PopupMenuPoint.Name = "PopupMenuPoint"
        Me.PopupMenuPoint.Size = New System.Drawing.Size(286, 330)
        '
        'PMenuPointToGuideI
        '
        Me.PMenuPointToGuideI.Image = CType(resources.GetObject("PMenuPointToGuideI.Image"), System.Drawing.Image)
        Me.PMenuPointToGuideI.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuPointToGuideI.Name = "PMenuPointToGuideI"
        Me.PMenuPointToGuideI.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointToGuideI.Text = "この頂点をガイド線の交点に移動"
        '
        'PMenuPointToGuideV
        '
        Me.PMenuPointToGuideV.Image = CType(resources.GetObject("PMenuPointToGuideV.Image"), System.Drawing.Image)
        Me.PMenuPointToGuideV.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuPointToGuideV.Name = "PMenuPointToGuideV"
        Me.PMenuPointToGuideV.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointToGuideV.Text = "この頂点のX座標を垂直ガイド線に移動"
        '
        'PMenuPointToGuideH
        '
        Me.PMenuPointToGuideH.Image = CType(resources.GetObject("PMenuPointToGuideH.Image"), System.Drawing.Image)
        Me.PMenuPointToGuideH.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuPointToGuideH.Name = "PMenuPointToGuideH"
        Me.PMenuPointToGuideH.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointToGuideH.Text = "この頂点のY座標を水平ガイド線に移動"
        '
        'PMenuPointOnCanvas
        '
        Me.PMenuPointOnCanvas.Name = "PMenuPointOnCanvas"
        Me.PMenuPointOnCanvas.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointOnCanvas.Text = "この頂点の位置をキャンバス上で設定 / 取得"
        '
        'PMenuPointOnAxis
        '
        Me.PMenuPointOnAxis.Name = "PMenuPointOnAxis"
        Me.PMenuPointOnAxis.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointOnAxis.Text = "この頂点の位置を座標軸上で設定 / 取得"
        '
        'ToolStripSeparator120
        '
        Me.ToolStripSeparator120.Name = "ToolStripSeparator120"
        Me.ToolStripSeparator120.Size = New System.Drawing.Size(282, 6)
        '
        'PMenuPointGuideITo
        '
        Me.PMenuPointGuideITo.Image = CType(resources.GetObject("PMenuPointGuideITo.Image"), System.Drawing.Image)
        Me.PMenuPointGuideITo.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuPointGuideITo.Name = "PMenuPointGuideITo"
        Me.PMenuPointGuideITo.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointGuideITo.Text = "ガイド線の交点をこの頂点に合わせる"
        '
        'PMenuPointGuideVTo
        '
        Me.PMenuPointGuideVTo.Image = CType(resources.GetObject("PMenuPointGuideVTo.Image"), System.Drawing.Image)
        Me.PMenuPointGuideVTo.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuPointGuideVTo.Name = "PMenuPointGuideVTo"
        Me.PMenuPointGuideVTo.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointGuideVTo.Text = "垂直ガイド線をこの頂点に合わせる"
        '
        'PMenuPointGuideHTo
        '
        Me.PMenuPointGuideHTo.Image = CType(resources.GetObject("PMenuPointGuideHTo.Image"), System.Drawing.Image)
        Me.PMenuPointGuideHTo.ImageTransparentColor = System.Drawing.Color.Lime
        Me.PMenuPointGuideHTo.Name = "PMenuPointGuideHTo"
        Me.PMenuPointGuideHTo.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointGuideHTo.Text = "水平ガイド線をこの頂点に合わせる"
        '
        'ToolStripSeparator121
        '
        Me.ToolStripSeparator121.Name = "ToolStripSeparator121"
        Me.ToolStripSeparator121.Size = New System.Drawing.Size(282, 6)
        '
        'PMenuPointXToPrev
        '
        Me.PMenuPointXToPrev.Name = "PMenuPointXToPrev"
        Me.PMenuPointXToPrev.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointXToPrev.Text = "この頂点のX座標を1つ前の頂点に合わせる"
        '
        'PMenuPointXToNext
        '
        Me.PMenuPointXToNext.Name = "PMenuPointXToNext"
        Me.PMenuPointXToNext.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointXToNext.Text = "この頂点のX座標を1つ後の頂点に合わせる"
        '
        'PMenuPointYToPrev
        '
        Me.PMenuPointYToPrev.Name = "PMenuPointYToPrev"
        Me.PMenuPointYToPrev.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointYToPrev.Text = "この頂点のY座標を1つ前の頂点に合わせる"
        '
        'PMenuPointYToNext
        '
        Me.PMenuPointYToNext.Name = "PMenuPointYToNext"
        Me.PMenuPointYToNext.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointYToNext.Text = "この頂点のY座標を1つ後の頂点に合わせる"
        '
        'ToolStripSeparator122
        '
        Me.ToolStripSeparator122.Name = "ToolStripSeparator122"
        Me.ToolStripSeparator122.Size = New System.Drawing.Size(282, 6)
        '
        'PMenuPointDivide
        '
        Me.PMenuPointDivide.Name = "PMenuPointDivide"
        Me.PMenuPointDivide.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointDivide.Text = "この頂点を分離"
        '
        'PMenuPointDelete
        '
        Me.PMenuPointDelete.Name = "PMenuPointDelete"
        Me.PMenuPointDelete.Size = New System.Drawing.Size(285, 22)
        Me.PMenuPointDelete.Text = "この頂点を削除"
        '
        'timWaitCursor
        '
        Me.timWaitCursor.Interval = 200
        '
        'timPageView
        '
        Me.timPageView.Interval = 1000
        '
        'PopupMenuColor
        '
        Me.PopupMenuColor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuRGBCopy, Me.MenuRGBPaste, Me.MenuRGBFromAO})
        Me.PopupMenuColor.Name = "ContextMenuStrip1"
        Me.PopupMenuColor.Size = New System.Drawing.Size(237, 70)
        '
        'MenuRGBCopy
        '
        Me.MenuRGBCopy.Name = "MenuRGBCopy"
        Me.MenuRGBCopy.Size = New System.Drawing.Size(236, 22)
        Me.MenuRGBCopy.Text = "RGB値をクリップボードにコピー"
        '
        'MenuRGBPaste
        '
        Me.MenuRGBPaste.Name = "MenuRGBPaste"
        Me.MenuRGBPaste.Size = New System.Drawing.Size(236, 22)
        Me.MenuRGBPaste.Text = "RGB値をクリップボードから貼り付け"
        '
        'MenuRGBFromAO
        '
        Me.MenuRGBFromAO.Name = "MenuRGBFromAO"
        Me.MenuRGBFromAO.Size = New System.Drawing.Size(236, 22)
        Me.MenuRGBFromAO.Text = "アクティブオブジェクトの色を取得"
        '
        'frmMain
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(862, 554)
        Me.Controls.Add(Me.lblCanvas)
        Me.Controls.Add(Me.imgPat)
        Me.Controls.Add(Me.picThumbnail)
        Me.Controls.Add(Me.lbFontSize)
        Me.Controls.Add(Me.picWork)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.txtLink)
        Me.Controls.Add(Me.picHome)
        Me.Controls.Add(Me.picColor)
        Me.Controls.Add(Me.lbPage)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "メタファイルコンポーザ"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.PMenuFlipEffectParent.ResumeLayout(False)
        Me.PopupMenuZoom.ResumeLayout(False)
        Me.PopupMenuGuide.ResumeLayout(False)
        Me.PopupMenuGuideActive.ResumeLayout(False)
        Me.PopupMenuGrid.ResumeLayout(False)
        Me.PopupMenuGuideB.ResumeLayout(False)
        Me.PopupMenuThumbnail.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.PopupMenuLineStyle.ResumeLayout(False)
        Me.PopupMenuFillStyle.ResumeLayout(False)
        Me.picHome.ResumeLayout(False)
        CType(Me.picCanvas2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCanvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PopupMenuBackColor.ResumeLayout(False)
        Me.PopupMenuMouse.ResumeLayout(False)
        Me.PopupMenuPage.ResumeLayout(False)
        CType(Me.imgPat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWork, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picColor.ResumeLayout(False)
        Me.PopupMenuPoint.ResumeLayout(False)
        Me.PopupMenuColor.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
