' Edits arrow settings and handles an invisible template line. SetArrow fills the arrow dialog
' from the current attributes or from the remembered pArrow values, then shows it above the
' toolbar button. If the user accepts, it applies the choice to every selected line, curve,
' function figure and "draw" group, redraws, and stores the new values as defaults.
' CheckTemplateLineStyle asks for a line color when the template line style is Invisible.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Last accepted arrow line width, reused when the current attributes carry no arrow; 0 means
	''' unset and becomes 1.
	''' </summary>
	Dim pArrowLineWidth As Single
	
	
	Private Sub SetArrow()
		Dim MfT As MfMake
		Dim w, L, t As Single
		MfT = MfAttr()
		frmArrow.LineWidth = MfT.LineWidth
		frmArrow.GeometricPen = MfT.GeometricPen
		frmArrow.ArrowStyle = MfT.ArrowStyle
		If MfT.ArrowStyle <> MfMake.ArrowStyleConstants.ARROW_NONE Then
			L = MfT.ArrowLength
			w = MfT.ArrowAngle
			t = MfT.ArrowLineWidth
			' Only a negative length falls back to 15, so a stored length of 0 stays 0.
			If L < 0 Then L = 15
			If w = 0 Then w = 25
			If t <= 0 Then t = 1
		Else 
			' With no arrow style, the remembered values seed the dialog; any zero value gets the
			' default 15, 25 or 1.
			If pArrowLength = 0 Then pArrowLength = 15
			If pArrowAngle = 0 Then pArrowAngle = 25
			If pArrowLineWidth = 0 Then pArrowLineWidth = 1
			L = pArrowLength
			w = pArrowAngle
			t = pArrowLineWidth
			frmArrow.chkVersion.Checked = True
		End If
		frmArrow.Length = L
		frmArrow.Angle = w
		frmArrow.ArrowLineWidth = t
		frmArrow.Rotation = MfT.ArrowRotation
		MfT = Nothing
		Dim Rct, Rct0 As System.Drawing.Rectangle
		Rct = ToolStrip2.Bounds
		Rct0 = btnArrow.Bounds
		Dim pnt As System.Drawing.Point
		pnt = Me.PointToScreen(New System.Drawing.Point(0, 0))
		frmArrow.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		' Places the dialog so its bottom meets the top of ToolStrip2, left-aligned with btnArrow.
		' For example, a client origin of (100,200), a strip at (0,30), a button left of 40 and a
		' height of 150 give (140,80).
		frmArrow.Location = New System.Drawing.Point(pnt.X + (Rct.Left) + Rct0.Left, pnt.Y + (Rct.Top) - frmArrow.Height)
		Dim MF0 As MfMake
		If frmArrow.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
			' Bit 2 enables undo. One snapshot is taken before any change, and only if an eligible
			' figure is selected; Exit For prevents a second one.
			If (pubUndoLevel And 2) > 0 Then
				For Each MF0 In MfCollection(MfPage)
					With MF0
						If .GroupSelected() Then
							Dim Flag As Boolean = False
							If (.FigType = FigTypeConstants.FIG_LINE Or .FigType = FigTypeConstants.FIG_CURVE Or .FigType = FigTypeConstants.FIG_FUNC1) Or .FigType = FigTypeConstants.FIG_FUNC2 Then
								Flag = True
							ElseIf .FigType = FigTypeConstants.FIG_GROUP Then
								If .FundType = "draw" Then
									Flag = True
								End If
							End If
							If Flag Then
								SetUndo((Nothing))
								Exit For
							End If
						End If
					End With
				Next 
			End If
			' PF collects only the affected draw groups, which are passed to UpdateDrawPlots.
			Dim PF As New MfPageObj
			For Each MF0 In MfCollection(MfPage)
				Dim Flag As Boolean = False
				With MF0
					If .GroupSelected() Then
						If (.FigType = FigTypeConstants.FIG_LINE Or .FigType = FigTypeConstants.FIG_CURVE Or .FigType = FigTypeConstants.FIG_FUNC1) Or .FigType = FigTypeConstants.FIG_FUNC2 Then
							Flag = True
						ElseIf .FigType = FigTypeConstants.FIG_GROUP Then
							If .FundType = "draw" Then
								Flag = True
								PF.Add(MF0, Nothing, Nothing, Nothing)
							End If
						End If
						If Flag Then
							Dim S As MfMake.ArrowStyleConstants = .ArrowStyle
							.ArrowStyle = frmArrow.ArrowStyle
							If .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_NONE Then
								.ArrowLength = 0
								.ArrowAngle = 0
								.ArrowLineWidth = 0
								.ArrowRotation = 0
							Else 
								' When the previous style value is 0, non-group figures also get a
								' solid fill in their line color.
								If S = 0 Then
									.ArrowLength = frmArrow.Length
									.ArrowAngle = frmArrow.Angle
									.ArrowLineWidth = frmArrow.ArrowLineWidth
									.ArrowRotation = frmArrow.Rotation
									If .FigType <> FigTypeConstants.FIG_GROUP Then
										.FillStyle = FillStyleConstants.FSSolid
										.FillColor = .LineColor
									End If
								Else 
									.ArrowLength = frmArrow.Length
									.ArrowAngle = frmArrow.Angle
									.ArrowLineWidth = frmArrow.ArrowLineWidth
									.ArrowRotation = frmArrow.Rotation
								End If
							End If
							' Recomputes the figure's points from the new arrow values.
							.CalcPoints(False)
						End If
					End If
				End With
			Next 
			UpdateDrawPlots(PF)
			bEditFlag = True
			Redraw(False)
			pArrowLength = frmArrow.Length
			pArrowAngle = frmArrow.Angle
			pArrowLineWidth = frmArrow.ArrowLineWidth
		End If
	End Sub
	
	Private Sub CheckTemplateLineStyle()
		If MfTemplate.LineStyle = LineStyleConstants.Invisible Then
			With frmInput.ColButton1
				.Visible = True
				.Color = vbBlack
				Dim Buf, M1, M2, M3, M4, Ret As String
				M1 = "線の色が透明に設定されています。線の色を指定してください。<BR 2><Blue>[キャンセル]</Col>を選択すると、そのまま透明の直線オブジェクトを作ります。"
				M2 = ""
				M3 = "0,0,0"
				M4 = ""
				Ret = ""
				Buf = GInputBox((Nothing), M1, M2, M3, M4, Ret, False)
				Buf = Narrow(Buf)
				' An empty answer leaves the template invisible. Otherwise the color is applied,
				' and Solid makes the line show.
				If Len(Buf) > 0 Then
					MfTemplate.LineColor = ToColor(Buf)
					MfTemplate.LineStyle = LineStyleConstants.Solid
				End If
			End With
		End If
	End Sub
End Class
