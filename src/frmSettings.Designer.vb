<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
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
        Me.chkMouseCoordinate = New System.Windows.Forms.CheckBox
        Me.chkShowMarker = New System.Windows.Forms.CheckBox
        Me.chkForceVisible = New System.Windows.Forms.CheckBox
        Me.chkBindConfirm = New System.Windows.Forms.CheckBox
        Me.chkShowVector = New System.Windows.Forms.CheckBox
        Me.chkActiveHandle = New System.Windows.Forms.CheckBox
        Me.chkActiveName = New System.Windows.Forms.CheckBox
        Me.chkFirstPage = New System.Windows.Forms.CheckBox
        Me.chkNoUpdatePos = New System.Windows.Forms.CheckBox
        Me.chkNoBackGrid = New System.Windows.Forms.CheckBox
        Me.chkUndoMove = New System.Windows.Forms.CheckBox
        Me.chkUndoProp = New System.Windows.Forms.CheckBox
        Me.chkAutoThumbnail = New System.Windows.Forms.CheckBox
        Me.chkFineThumbnail = New System.Windows.Forms.CheckBox
        Me.chkPreviewPicture = New System.Windows.Forms.CheckBox
        Me.chkAlignment = New System.Windows.Forms.CheckBox
        Me.chkConvInteger = New System.Windows.Forms.CheckBox
        Me.chkStatusYellow = New System.Windows.Forms.CheckBox
        Me.chkNumpadGuide = New System.Windows.Forms.CheckBox
        Me.chkF8On = New System.Windows.Forms.CheckBox
        Me.chkTransparentIfFilled = New System.Windows.Forms.CheckBox
        Me.chkGradientFill = New System.Windows.Forms.CheckBox
        Me.chkFontCalc = New System.Windows.Forms.CheckBox
        Me.chkBitmapOverride = New System.Windows.Forms.CheckBox
        Me.chkXSheetNarrow = New System.Windows.Forms.CheckBox
        Me.chkTriangleMarker = New System.Windows.Forms.CheckBox
        Me.chkSaveBitmapGDIP = New System.Windows.Forms.CheckBox
        Me.chkCheckGraphAxis = New System.Windows.Forms.CheckBox
        Me.chkClipCell = New System.Windows.Forms.CheckBox
        Me.chkNum2FuncKey = New System.Windows.Forms.CheckBox
        Me.chkCellsHilight = New System.Windows.Forms.CheckBox
        Me.chkLinkedCellsHilight = New System.Windows.Forms.CheckBox
        Me.chkWorksheetFill = New System.Windows.Forms.CheckBox
        Me.chkFormatSingle = New System.Windows.Forms.CheckBox
        Me.chkReturnInvalid = New System.Windows.Forms.CheckBox
        Me.chkLinReg = New System.Windows.Forms.CheckBox
        Me.chkZoomGrid = New System.Windows.Forms.CheckBox
        Me.chkDelThousands = New System.Windows.Forms.CheckBox
        Me.chkVStrips = New System.Windows.Forms.CheckBox
        Me.lblSize = New System.Windows.Forms.Label
        Me.txtSize = New XText
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkMouseCoordinate
        '
        Me.chkMouseCoordinate.AutoSize = True
        Me.chkMouseCoordinate.Location = New System.Drawing.Point(12, 12)
        Me.chkMouseCoordinate.Name = "chkMouseCoordinate"
        Me.chkMouseCoordinate.Size = New System.Drawing.Size(310, 18)
        Me.chkMouseCoordinate.TabIndex = 0
        Me.chkMouseCoordinate.Text = "マウスの座標をステータスバーに表示する"
        Me.chkMouseCoordinate.UseVisualStyleBackColor = True
        '
        'chkShowMarker
        '
        Me.chkShowMarker.AutoSize = True
        Me.chkShowMarker.Location = New System.Drawing.Point(12, 34)
        Me.chkShowMarker.Name = "chkShowMarker"
        Me.chkShowMarker.Size = New System.Drawing.Size(310, 18)
        Me.chkShowMarker.TabIndex = 1
        Me.chkShowMarker.Text = "頂点のマーカーを表示する"
        Me.chkShowMarker.UseVisualStyleBackColor = True
        '
        'chkForceVisible
        '
        Me.chkForceVisible.AutoSize = True
        Me.chkForceVisible.Location = New System.Drawing.Point(12, 56)
        Me.chkForceVisible.Name = "chkForceVisible"
        Me.chkForceVisible.Size = New System.Drawing.Size(310, 18)
        Me.chkForceVisible.TabIndex = 2
        Me.chkForceVisible.Text = "非表示のオブジェクトも表示する"
        Me.chkForceVisible.UseVisualStyleBackColor = True
        '
        'chkBindConfirm
        '
        Me.chkBindConfirm.AutoSize = True
        Me.chkBindConfirm.Location = New System.Drawing.Point(12, 78)
        Me.chkBindConfirm.Name = "chkBindConfirm"
        Me.chkBindConfirm.Size = New System.Drawing.Size(310, 18)
        Me.chkBindConfirm.TabIndex = 3
        Me.chkBindConfirm.Text = "頂点を結合するときに確認する"
        Me.chkBindConfirm.UseVisualStyleBackColor = True
        '
        'chkShowVector
        '
        Me.chkShowVector.AutoSize = True
        Me.chkShowVector.Location = New System.Drawing.Point(12, 100)
        Me.chkShowVector.Name = "chkShowVector"
        Me.chkShowVector.Size = New System.Drawing.Size(310, 18)
        Me.chkShowVector.TabIndex = 4
        Me.chkShowVector.Text = "直線の方向を表示する"
        Me.chkShowVector.UseVisualStyleBackColor = True
        '
        'chkActiveHandle
        '
        Me.chkActiveHandle.AutoSize = True
        Me.chkActiveHandle.Location = New System.Drawing.Point(12, 122)
        Me.chkActiveHandle.Name = "chkActiveHandle"
        Me.chkActiveHandle.Size = New System.Drawing.Size(310, 18)
        Me.chkActiveHandle.TabIndex = 5
        Me.chkActiveHandle.Text = "アクティブオブジェクトのハンドルを白で表示する"
        Me.chkActiveHandle.UseVisualStyleBackColor = True
        '
        'chkActiveName
        '
        Me.chkActiveName.AutoSize = True
        Me.chkActiveName.Location = New System.Drawing.Point(12, 144)
        Me.chkActiveName.Name = "chkActiveName"
        Me.chkActiveName.Size = New System.Drawing.Size(310, 18)
        Me.chkActiveName.TabIndex = 6
        Me.chkActiveName.Text = "アクティブオブジェクトの名前を表示する"
        Me.chkActiveName.UseVisualStyleBackColor = True
        '
        'chkFirstPage
        '
        Me.chkFirstPage.AutoSize = True
        Me.chkFirstPage.Location = New System.Drawing.Point(12, 166)
        Me.chkFirstPage.Name = "chkFirstPage"
        Me.chkFirstPage.Size = New System.Drawing.Size(310, 18)
        Me.chkFirstPage.TabIndex = 7
        Me.chkFirstPage.Text = "ファイルを開いたときに最初のページを表示する"
        Me.chkFirstPage.UseVisualStyleBackColor = True
        '
        'chkNoUpdatePos
        '
        Me.chkNoUpdatePos.AutoSize = True
        Me.chkNoUpdatePos.Location = New System.Drawing.Point(12, 188)
        Me.chkNoUpdatePos.Name = "chkNoUpdatePos"
        Me.chkNoUpdatePos.Size = New System.Drawing.Size(310, 18)
        Me.chkNoUpdatePos.TabIndex = 8
        Me.chkNoUpdatePos.Text = "ページを移動したときに表示位置を保つ"
        Me.chkNoUpdatePos.UseVisualStyleBackColor = True
        '
        'chkNoBackGrid
        '
        Me.chkNoBackGrid.AutoSize = True
        Me.chkNoBackGrid.Location = New System.Drawing.Point(12, 210)
        Me.chkNoBackGrid.Name = "chkNoBackGrid"
        Me.chkNoBackGrid.Size = New System.Drawing.Size(310, 18)
        Me.chkNoBackGrid.TabIndex = 9
        Me.chkNoBackGrid.Text = "最背面のオブジェクトをクリックで選択しない"
        Me.chkNoBackGrid.UseVisualStyleBackColor = True
        '
        'chkUndoMove
        '
        Me.chkUndoMove.AutoSize = True
        Me.chkUndoMove.Location = New System.Drawing.Point(12, 232)
        Me.chkUndoMove.Name = "chkUndoMove"
        Me.chkUndoMove.Size = New System.Drawing.Size(310, 18)
        Me.chkUndoMove.TabIndex = 10
        Me.chkUndoMove.Text = "移動を元に戻せるようにする"
        Me.chkUndoMove.UseVisualStyleBackColor = True
        '
        'chkUndoProp
        '
        Me.chkUndoProp.AutoSize = True
        Me.chkUndoProp.Location = New System.Drawing.Point(12, 254)
        Me.chkUndoProp.Name = "chkUndoProp"
        Me.chkUndoProp.Size = New System.Drawing.Size(310, 18)
        Me.chkUndoProp.TabIndex = 11
        Me.chkUndoProp.Text = "設定の変更を元に戻せるようにする"
        Me.chkUndoProp.UseVisualStyleBackColor = True
        '
        'chkAutoThumbnail
        '
        Me.chkAutoThumbnail.AutoSize = True
        Me.chkAutoThumbnail.Location = New System.Drawing.Point(12, 276)
        Me.chkAutoThumbnail.Name = "chkAutoThumbnail"
        Me.chkAutoThumbnail.Size = New System.Drawing.Size(310, 18)
        Me.chkAutoThumbnail.TabIndex = 12
        Me.chkAutoThumbnail.Text = "サムネイルを自動で更新する"
        Me.chkAutoThumbnail.UseVisualStyleBackColor = True
        '
        'chkFineThumbnail
        '
        Me.chkFineThumbnail.AutoSize = True
        Me.chkFineThumbnail.Location = New System.Drawing.Point(12, 298)
        Me.chkFineThumbnail.Name = "chkFineThumbnail"
        Me.chkFineThumbnail.Size = New System.Drawing.Size(310, 18)
        Me.chkFineThumbnail.TabIndex = 13
        Me.chkFineThumbnail.Text = "サムネイルを滑らかに表示する"
        Me.chkFineThumbnail.UseVisualStyleBackColor = True
        '
        'chkPreviewPicture
        '
        Me.chkPreviewPicture.AutoSize = True
        Me.chkPreviewPicture.Location = New System.Drawing.Point(12, 320)
        Me.chkPreviewPicture.Name = "chkPreviewPicture"
        Me.chkPreviewPicture.Size = New System.Drawing.Size(310, 18)
        Me.chkPreviewPicture.TabIndex = 14
        Me.chkPreviewPicture.Text = "ピクチャーをプレビューする"
        Me.chkPreviewPicture.UseVisualStyleBackColor = True
        '
        'chkAlignment
        '
        Me.chkAlignment.AutoSize = True
        Me.chkAlignment.Location = New System.Drawing.Point(12, 342)
        Me.chkAlignment.Name = "chkAlignment"
        Me.chkAlignment.Size = New System.Drawing.Size(310, 18)
        Me.chkAlignment.TabIndex = 15
        Me.chkAlignment.Text = "オブジェクトの配置をグリッドにそろえる"
        Me.chkAlignment.UseVisualStyleBackColor = True
        '
        'chkConvInteger
        '
        Me.chkConvInteger.AutoSize = True
        Me.chkConvInteger.Location = New System.Drawing.Point(12, 364)
        Me.chkConvInteger.Name = "chkConvInteger"
        Me.chkConvInteger.Size = New System.Drawing.Size(310, 18)
        Me.chkConvInteger.TabIndex = 16
        Me.chkConvInteger.Text = "等倍表示のときは整数位置にそろえる"
        Me.chkConvInteger.UseVisualStyleBackColor = True
        '
        'chkStatusYellow
        '
        Me.chkStatusYellow.AutoSize = True
        Me.chkStatusYellow.Location = New System.Drawing.Point(12, 386)
        Me.chkStatusYellow.Name = "chkStatusYellow"
        Me.chkStatusYellow.Size = New System.Drawing.Size(310, 18)
        Me.chkStatusYellow.TabIndex = 17
        Me.chkStatusYellow.Text = "ステータスバーのメッセージを黄色で表示する"
        Me.chkStatusYellow.UseVisualStyleBackColor = True
        '
        'chkNumpadGuide
        '
        Me.chkNumpadGuide.AutoSize = True
        Me.chkNumpadGuide.Location = New System.Drawing.Point(12, 408)
        Me.chkNumpadGuide.Name = "chkNumpadGuide"
        Me.chkNumpadGuide.Size = New System.Drawing.Size(310, 18)
        Me.chkNumpadGuide.TabIndex = 18
        Me.chkNumpadGuide.Text = "テンキーでガイド線を移動する"
        Me.chkNumpadGuide.UseVisualStyleBackColor = True
        '
        'chkF8On
        '
        Me.chkF8On.AutoSize = True
        Me.chkF8On.Location = New System.Drawing.Point(12, 430)
        Me.chkF8On.Name = "chkF8On"
        Me.chkF8On.Size = New System.Drawing.Size(310, 18)
        Me.chkF8On.TabIndex = 19
        Me.chkF8On.Text = "読み込みモード（F8）でグリッドにそろえる"
        Me.chkF8On.UseVisualStyleBackColor = True
        '
        'chkTransparentIfFilled
        '
        Me.chkTransparentIfFilled.AutoSize = True
        Me.chkTransparentIfFilled.Location = New System.Drawing.Point(342, 12)
        Me.chkTransparentIfFilled.Name = "chkTransparentIfFilled"
        Me.chkTransparentIfFilled.Size = New System.Drawing.Size(310, 18)
        Me.chkTransparentIfFilled.TabIndex = 20
        Me.chkTransparentIfFilled.Text = "塗りつぶしたときは背景を透明にする"
        Me.chkTransparentIfFilled.UseVisualStyleBackColor = True
        '
        'chkGradientFill
        '
        Me.chkGradientFill.AutoSize = True
        Me.chkGradientFill.Location = New System.Drawing.Point(342, 34)
        Me.chkGradientFill.Name = "chkGradientFill"
        Me.chkGradientFill.Size = New System.Drawing.Size(310, 18)
        Me.chkGradientFill.TabIndex = 21
        Me.chkGradientFill.Text = "グラデーションに GradientFill を使う"
        Me.chkGradientFill.UseVisualStyleBackColor = True
        '
        'chkFontCalc
        '
        Me.chkFontCalc.AutoSize = True
        Me.chkFontCalc.Location = New System.Drawing.Point(342, 56)
        Me.chkFontCalc.Name = "chkFontCalc"
        Me.chkFontCalc.Size = New System.Drawing.Size(310, 18)
        Me.chkFontCalc.TabIndex = 22
        Me.chkFontCalc.Text = "回転した文字の幅を計算する"
        Me.chkFontCalc.UseVisualStyleBackColor = True
        '
        'chkBitmapOverride
        '
        Me.chkBitmapOverride.AutoSize = True
        Me.chkBitmapOverride.Location = New System.Drawing.Point(342, 78)
        Me.chkBitmapOverride.Name = "chkBitmapOverride"
        Me.chkBitmapOverride.Size = New System.Drawing.Size(310, 18)
        Me.chkBitmapOverride.TabIndex = 23
        Me.chkBitmapOverride.Text = "ビットマップの高さを優先する"
        Me.chkBitmapOverride.UseVisualStyleBackColor = True
        '
        'chkXSheetNarrow
        '
        Me.chkXSheetNarrow.AutoSize = True
        Me.chkXSheetNarrow.Location = New System.Drawing.Point(342, 100)
        Me.chkXSheetNarrow.Name = "chkXSheetNarrow"
        Me.chkXSheetNarrow.Size = New System.Drawing.Size(310, 18)
        Me.chkXSheetNarrow.TabIndex = 24
        Me.chkXSheetNarrow.Text = "ワークシートの列幅を狭くする"
        Me.chkXSheetNarrow.UseVisualStyleBackColor = True
        '
        'chkTriangleMarker
        '
        Me.chkTriangleMarker.AutoSize = True
        Me.chkTriangleMarker.Location = New System.Drawing.Point(342, 122)
        Me.chkTriangleMarker.Name = "chkTriangleMarker"
        Me.chkTriangleMarker.Size = New System.Drawing.Size(310, 18)
        Me.chkTriangleMarker.TabIndex = 25
        Me.chkTriangleMarker.Text = "三角形のマーカーを使う"
        Me.chkTriangleMarker.UseVisualStyleBackColor = True
        '
        'chkSaveBitmapGDIP
        '
        Me.chkSaveBitmapGDIP.AutoSize = True
        Me.chkSaveBitmapGDIP.Location = New System.Drawing.Point(342, 144)
        Me.chkSaveBitmapGDIP.Name = "chkSaveBitmapGDIP"
        Me.chkSaveBitmapGDIP.Size = New System.Drawing.Size(310, 18)
        Me.chkSaveBitmapGDIP.TabIndex = 26
        Me.chkSaveBitmapGDIP.Text = "ビットマップの保存に GDI+ を使う"
        Me.chkSaveBitmapGDIP.UseVisualStyleBackColor = True
        '
        'chkCheckGraphAxis
        '
        Me.chkCheckGraphAxis.AutoSize = True
        Me.chkCheckGraphAxis.Location = New System.Drawing.Point(342, 166)
        Me.chkCheckGraphAxis.Name = "chkCheckGraphAxis"
        Me.chkCheckGraphAxis.Size = New System.Drawing.Size(310, 18)
        Me.chkCheckGraphAxis.TabIndex = 27
        Me.chkCheckGraphAxis.Text = "保存するときにグラフの軸を確認する"
        Me.chkCheckGraphAxis.UseVisualStyleBackColor = True
        '
        'chkClipCell
        '
        Me.chkClipCell.AutoSize = True
        Me.chkClipCell.Location = New System.Drawing.Point(342, 188)
        Me.chkClipCell.Name = "chkClipCell"
        Me.chkClipCell.Size = New System.Drawing.Size(310, 18)
        Me.chkClipCell.TabIndex = 28
        Me.chkClipCell.Text = "セルをクリップボードにコピーする"
        Me.chkClipCell.UseVisualStyleBackColor = True
        '
        'chkNum2FuncKey
        '
        Me.chkNum2FuncKey.AutoSize = True
        Me.chkNum2FuncKey.Location = New System.Drawing.Point(342, 210)
        Me.chkNum2FuncKey.Name = "chkNum2FuncKey"
        Me.chkNum2FuncKey.Size = New System.Drawing.Size(310, 18)
        Me.chkNum2FuncKey.TabIndex = 29
        Me.chkNum2FuncKey.Text = "数字キーをファンクションキーとして使う"
        Me.chkNum2FuncKey.UseVisualStyleBackColor = True
        '
        'chkCellsHilight
        '
        Me.chkCellsHilight.AutoSize = True
        Me.chkCellsHilight.Location = New System.Drawing.Point(342, 232)
        Me.chkCellsHilight.Name = "chkCellsHilight"
        Me.chkCellsHilight.Size = New System.Drawing.Size(310, 18)
        Me.chkCellsHilight.TabIndex = 30
        Me.chkCellsHilight.Text = "選択したセルを強調表示する"
        Me.chkCellsHilight.UseVisualStyleBackColor = True
        '
        'chkLinkedCellsHilight
        '
        Me.chkLinkedCellsHilight.AutoSize = True
        Me.chkLinkedCellsHilight.Location = New System.Drawing.Point(342, 254)
        Me.chkLinkedCellsHilight.Name = "chkLinkedCellsHilight"
        Me.chkLinkedCellsHilight.Size = New System.Drawing.Size(310, 18)
        Me.chkLinkedCellsHilight.TabIndex = 31
        Me.chkLinkedCellsHilight.Text = "リンクしたセルを強調表示する"
        Me.chkLinkedCellsHilight.UseVisualStyleBackColor = True
        '
        'chkWorksheetFill
        '
        Me.chkWorksheetFill.AutoSize = True
        Me.chkWorksheetFill.Location = New System.Drawing.Point(342, 276)
        Me.chkWorksheetFill.Name = "chkWorksheetFill"
        Me.chkWorksheetFill.Size = New System.Drawing.Size(310, 18)
        Me.chkWorksheetFill.TabIndex = 32
        Me.chkWorksheetFill.Text = "ワークシートの塗りつぶしコマンドを使う"
        Me.chkWorksheetFill.UseVisualStyleBackColor = True
        '
        'chkFormatSingle
        '
        Me.chkFormatSingle.AutoSize = True
        Me.chkFormatSingle.Location = New System.Drawing.Point(342, 298)
        Me.chkFormatSingle.Name = "chkFormatSingle"
        Me.chkFormatSingle.Size = New System.Drawing.Size(310, 18)
        Me.chkFormatSingle.TabIndex = 33
        Me.chkFormatSingle.Text = "テーブルの書式を単精度で扱う"
        Me.chkFormatSingle.UseVisualStyleBackColor = True
        '
        'chkReturnInvalid
        '
        Me.chkReturnInvalid.AutoSize = True
        Me.chkReturnInvalid.Location = New System.Drawing.Point(342, 320)
        Me.chkReturnInvalid.Name = "chkReturnInvalid"
        Me.chkReturnInvalid.Size = New System.Drawing.Size(310, 18)
        Me.chkReturnInvalid.TabIndex = 34
        Me.chkReturnInvalid.Text = "無効な値を返す"
        Me.chkReturnInvalid.UseVisualStyleBackColor = True
        '
        'chkLinReg
        '
        Me.chkLinReg.AutoSize = True
        Me.chkLinReg.Location = New System.Drawing.Point(342, 342)
        Me.chkLinReg.Name = "chkLinReg"
        Me.chkLinReg.Size = New System.Drawing.Size(310, 18)
        Me.chkLinReg.TabIndex = 35
        Me.chkLinReg.Text = "回帰式のパラメータを分けて表示する"
        Me.chkLinReg.UseVisualStyleBackColor = True
        '
        'chkZoomGrid
        '
        Me.chkZoomGrid.AutoSize = True
        Me.chkZoomGrid.Location = New System.Drawing.Point(342, 364)
        Me.chkZoomGrid.Name = "chkZoomGrid"
        Me.chkZoomGrid.Size = New System.Drawing.Size(310, 18)
        Me.chkZoomGrid.TabIndex = 36
        Me.chkZoomGrid.Text = "表示倍率に合わせてグリッドを表示する"
        Me.chkZoomGrid.UseVisualStyleBackColor = True
        '
        'chkDelThousands
        '
        Me.chkDelThousands.AutoSize = True
        Me.chkDelThousands.Location = New System.Drawing.Point(342, 386)
        Me.chkDelThousands.Name = "chkDelThousands"
        Me.chkDelThousands.Size = New System.Drawing.Size(310, 18)
        Me.chkDelThousands.TabIndex = 37
        Me.chkDelThousands.Text = "桁区切りのカンマを削除する"
        Me.chkDelThousands.UseVisualStyleBackColor = True
        '
        'chkVStrips
        '
        Me.chkVStrips.AutoSize = True
        Me.chkVStrips.Location = New System.Drawing.Point(342, 408)
        Me.chkVStrips.Name = "chkVStrips"
        Me.chkVStrips.Size = New System.Drawing.Size(310, 18)
        Me.chkVStrips.TabIndex = 38
        Me.chkVStrips.Text = "縦の帯を表示する"
        Me.chkVStrips.UseVisualStyleBackColor = True
        '
        'lblSize
        '
        Me.lblSize.AutoSize = True
        Me.lblSize.Location = New System.Drawing.Point(12, 463)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(150, 12)
        Me.lblSize.TabIndex = 39
        Me.lblSize.Text = "名前の文字のサイズ(&S):"
        '
        'txtSize
        '
        Me.txtSize.Location = New System.Drawing.Point(170, 460)
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Size = New System.Drawing.Size(60, 20)
        Me.txtSize.TabIndex = 40
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(482, 490)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 24)
        Me.cmdOK.TabIndex = 41
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(572, 490)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 42
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(664, 526)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtSize)
        Me.Controls.Add(Me.lblSize)
        Me.Controls.Add(Me.chkVStrips)
        Me.Controls.Add(Me.chkDelThousands)
        Me.Controls.Add(Me.chkZoomGrid)
        Me.Controls.Add(Me.chkLinReg)
        Me.Controls.Add(Me.chkReturnInvalid)
        Me.Controls.Add(Me.chkFormatSingle)
        Me.Controls.Add(Me.chkWorksheetFill)
        Me.Controls.Add(Me.chkLinkedCellsHilight)
        Me.Controls.Add(Me.chkCellsHilight)
        Me.Controls.Add(Me.chkNum2FuncKey)
        Me.Controls.Add(Me.chkClipCell)
        Me.Controls.Add(Me.chkCheckGraphAxis)
        Me.Controls.Add(Me.chkSaveBitmapGDIP)
        Me.Controls.Add(Me.chkTriangleMarker)
        Me.Controls.Add(Me.chkXSheetNarrow)
        Me.Controls.Add(Me.chkBitmapOverride)
        Me.Controls.Add(Me.chkFontCalc)
        Me.Controls.Add(Me.chkGradientFill)
        Me.Controls.Add(Me.chkTransparentIfFilled)
        Me.Controls.Add(Me.chkF8On)
        Me.Controls.Add(Me.chkNumpadGuide)
        Me.Controls.Add(Me.chkStatusYellow)
        Me.Controls.Add(Me.chkConvInteger)
        Me.Controls.Add(Me.chkAlignment)
        Me.Controls.Add(Me.chkPreviewPicture)
        Me.Controls.Add(Me.chkFineThumbnail)
        Me.Controls.Add(Me.chkAutoThumbnail)
        Me.Controls.Add(Me.chkUndoProp)
        Me.Controls.Add(Me.chkUndoMove)
        Me.Controls.Add(Me.chkNoBackGrid)
        Me.Controls.Add(Me.chkNoUpdatePos)
        Me.Controls.Add(Me.chkFirstPage)
        Me.Controls.Add(Me.chkActiveName)
        Me.Controls.Add(Me.chkActiveHandle)
        Me.Controls.Add(Me.chkShowVector)
        Me.Controls.Add(Me.chkBindConfirm)
        Me.Controls.Add(Me.chkForceVisible)
        Me.Controls.Add(Me.chkShowMarker)
        Me.Controls.Add(Me.chkMouseCoordinate)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "オプション"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkMouseCoordinate As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowMarker As System.Windows.Forms.CheckBox
    Friend WithEvents chkForceVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkBindConfirm As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowVector As System.Windows.Forms.CheckBox
    Friend WithEvents chkActiveHandle As System.Windows.Forms.CheckBox
    Friend WithEvents chkActiveName As System.Windows.Forms.CheckBox
    Friend WithEvents chkFirstPage As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoUpdatePos As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoBackGrid As System.Windows.Forms.CheckBox
    Friend WithEvents chkUndoMove As System.Windows.Forms.CheckBox
    Friend WithEvents chkUndoProp As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoThumbnail As System.Windows.Forms.CheckBox
    Friend WithEvents chkFineThumbnail As System.Windows.Forms.CheckBox
    Friend WithEvents chkPreviewPicture As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlignment As System.Windows.Forms.CheckBox
    Friend WithEvents chkConvInteger As System.Windows.Forms.CheckBox
    Friend WithEvents chkStatusYellow As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumpadGuide As System.Windows.Forms.CheckBox
    Friend WithEvents chkF8On As System.Windows.Forms.CheckBox
    Friend WithEvents chkTransparentIfFilled As System.Windows.Forms.CheckBox
    Friend WithEvents chkGradientFill As System.Windows.Forms.CheckBox
    Friend WithEvents chkFontCalc As System.Windows.Forms.CheckBox
    Friend WithEvents chkBitmapOverride As System.Windows.Forms.CheckBox
    Friend WithEvents chkXSheetNarrow As System.Windows.Forms.CheckBox
    Friend WithEvents chkTriangleMarker As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveBitmapGDIP As System.Windows.Forms.CheckBox
    Friend WithEvents chkCheckGraphAxis As System.Windows.Forms.CheckBox
    Friend WithEvents chkClipCell As System.Windows.Forms.CheckBox
    Friend WithEvents chkNum2FuncKey As System.Windows.Forms.CheckBox
    Friend WithEvents chkCellsHilight As System.Windows.Forms.CheckBox
    Friend WithEvents chkLinkedCellsHilight As System.Windows.Forms.CheckBox
    Friend WithEvents chkWorksheetFill As System.Windows.Forms.CheckBox
    Friend WithEvents chkFormatSingle As System.Windows.Forms.CheckBox
    Friend WithEvents chkReturnInvalid As System.Windows.Forms.CheckBox
    Friend WithEvents chkLinReg As System.Windows.Forms.CheckBox
    Friend WithEvents chkZoomGrid As System.Windows.Forms.CheckBox
    Friend WithEvents chkDelThousands As System.Windows.Forms.CheckBox
    Friend WithEvents chkVStrips As System.Windows.Forms.CheckBox
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents txtSize As XText
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
