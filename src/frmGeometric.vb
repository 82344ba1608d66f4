' Lets the user pick a geometric pen's end cap and line join with two groups of option buttons,
' and shows a live preview of the choice. The GeometricPen property converts between the two
' button groups and a single GeometricPenConstants value, in both directions. Each button click
' and each write to that property invalidates picPreview. Its Paint handler then reads the
' property back and redraws a thick sample line with start and end markers through MfMake. Help
' opens from the help button or from F1.
Option Strict Off
Option Explicit On
Public Class frmGeometric
	Inherits System.Windows.Forms.Form

	Public Centered As Boolean

	'ジオメトリックペン定数プロパティの設定値
	Friend Property GeometricPen() As GeometricPenConstants
		Get 
			If optEndCap_Round.Checked Then
				If optJoin_Round.Checked Then
					GeometricPen = GeometricPenConstants.GPEN_ROUND
				ElseIf optJoin_Miter.Checked Then 
					GeometricPen = GeometricPenConstants.GPEN_COMPLEX
				Else 
					GeometricPen = GeometricPenConstants.GPEN_EROUND_JFLAT
				End If
			ElseIf optEndCap_Square.Checked Then 
				If optJoin_Miter.Checked Then 
					GeometricPen = GeometricPenConstants.GPEN_RECT
				ElseIf optJoin_Round.Checked Then 
					GeometricPen = GeometricPenConstants.GPEN_ERECT_JROUND
				Else 
					GeometricPen = GeometricPenConstants.GPEN_ERECT_JFLAT
				End If 
			Else 
				If optJoin_Flat.Checked Then 
					GeometricPen = GeometricPenConstants.GPEN_FLAT
				ElseIf optJoin_Round.Checked Then 
					GeometricPen = GeometricPenConstants.GPEN_EFLAT_JROUND
				Else 
					GeometricPen = GeometricPenConstants.GPEN_EFLAT_JRECT
				End If
			End If
		End Get
		Set(ByVal Value As GeometricPenConstants)
			
			' This is the inverse of the getter: writing any listed constant and reading it back
			' returns the same value. GPEN_ROUND and any unlisted value fall to Case Else, so an
			' unlisted value reads back as GPEN_ROUND.
			Select Case Value
				Case GeometricPenConstants.GPEN_RECT
					optEndCap_Square.Checked = True
                    optJoin_Miter.Checked = True
				Case GeometricPenConstants.GPEN_FLAT
					optEndCap_Flat.Checked = True
                    optJoin_Flat.Checked = True
				Case GeometricPenConstants.GPEN_COMPLEX
					optEndCap_Round.Checked = True
                    optJoin_Miter.Checked = True
				Case GeometricPenConstants.GPEN_EROUND_JFLAT
					optEndCap_Round.Checked = True
                    optJoin_Flat.Checked = True
				Case GeometricPenConstants.GPEN_ERECT_JROUND
					optEndCap_Square.Checked = True
                    optJoin_Round.Checked = True
				Case GeometricPenConstants.GPEN_ERECT_JFLAT
					optEndCap_Square.Checked = True
                    optJoin_Flat.Checked = True
				Case GeometricPenConstants.GPEN_EFLAT_JROUND
					optEndCap_Flat.Checked = True
                    optJoin_Round.Checked = True
				Case GeometricPenConstants.GPEN_EFLAT_JRECT
					optEndCap_Flat.Checked = True
                    optJoin_Miter.Checked = True
				Case Else
					optEndCap_Round.Checked = True
                    optJoin_Round.Checked = True
			End Select

            'プレビューの表示を変更
            picPreview.Invalidate()
		End Set
	End Property
	
	''' <summary>
	''' One handler serves all six buttons. It only invalidates, so the new selection is read by the
	''' next Paint.
	''' </summary>
	Private Sub optButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optEndCap_Square.Click, optEndCap_Round.Click, optEndCap_Flat.Click, optJoin_Flat.Click, optJoin_Round.Click, optJoin_Miter.Click
		
        'プレビューの表示を変更
        picPreview.Invalidate()
	End Sub
	
	Private Sub picPreview_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles picPreview.Paint
		' Any runtime error while drawing is skipped and execution continues with the next
		' statement, so the preview may come out partial instead of raising an exception.
		On Error Resume Next
		
		Dim wndWid As System.Single
		Dim wndHgt As System.Single
		Dim SmPtSz As System.Single
        Dim Fig1 As MfMake
        Dim Fig2 As MfMake
        Dim Fig3 As MfMake
		Dim gPoint(,) As Single
		Dim gType() As Byte
		Dim gNumPts As Integer
        Dim hDC As Int32

        'Point描画用グラフィックスの準備
        With picPreview.ClientSize
            wndWid = .Width
            wndHgt = .Height
        End With

		' Inset in pixels from each edge of the preview; the marker positions are also based on
		' it.
		SmPtSz = 10
		
        '線描画用
        Fig1 = New MfMake
        Fig1.FigType = FigTypeConstants.FIG_LINE
        ' The four points form a Z so that the 15-wide pen shows both end caps and two joins. For
        ' a 200x100 client area they are (10,10), (170,10), (30,90) and (190,90).
        Fig1.AddData(SmPtSz, SmPtSz)
        Fig1.AddData(wndWid - 3 * SmPtSz, SmPtSz)
        Fig1.AddData(3 * SmPtSz, wndHgt - SmPtSz)
        Fig1.AddData(wndWid - SmPtSz, wndHgt - SmPtSz)
        Fig1.LineWidth = 15
        Fig1.LineStyle = LineStyleConstants.Solid
        Fig1.LineColor = vbBlack
        Fig1.GeometricPen = GeometricPen
        Fig1.CalcPoints(False)

        '始点マーク用
        Fig2 = New MfMake
        Fig2.FigType = FigTypeConstants.FIG_FUNDAMENTAL
        Fig2.FundType = "ellipse"
        Fig2.Isotropic = True
        ' A 6x6 box from (7,7) to (13,13), centred on the first line point (10,10).
        Fig2.SetDiagonal(SmPtSz - 3, SmPtSz - 3, SmPtSz + 3, SmPtSz + 3, False)
        Fig2.LineWidth = 1
        Fig2.LineStyle = LineStyleConstants.Solid
        Fig2.FillColor = vbYellow
        Fig2.FillStyle = FillStyleConstants.FSSolid
        Fig2.CalcPoints(False)

        '終点マーク用
        Fig3 = New MfMake
        Fig3.FigType = FigTypeConstants.FIG_FUNDAMENTAL
        Fig3.FundType = "ellipse"
        Fig3.Isotropic = True
        ' A box of the same size, centred on the last line point.
        Fig3.SetDiagonal(wndWid - SmPtSz - 3, wndHgt - SmPtSz - 3, _
                        wndWid - SmPtSz + 3, wndHgt - SmPtSz + 3, False)
        Fig3.LineWidth = 1
        Fig3.LineStyle = LineStyleConstants.Solid
        Fig3.FillColor = vbRed
        Fig3.FillStyle = FillStyleConstants.FSSolid
        Fig3.CalcPoints(False)

        'グラフィック状態を初期化
        pubRenderScaling = 1.0#
        pubRenderMetafile = False

        With eventArgs.Graphics
            .Clear(System.Drawing.SystemColors.ButtonFace)

            'デバイスコンテキストを取得
            hDC = .GetHdc.ToInt32

            '描画
            Fig1.Render(hDC, gPoint, gType, gNumPts, False)
            ' The markers are rendered after the line so they are drawn over its ends.
            Fig2.Render(hDC, gPoint, gType, gNumPts, False)
            Fig3.Render(hDC, gPoint, gType, gNumPts, False)

            ' Pairs with GetHdc and must run before the handler returns.
            .ReleaseHdc()
        End With
        
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' Opens the same help topic as pressing F1.
        ShowHelp(0, "geometricpen", "")
	End Sub
	
	Private Sub frmGeometric_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F1 Then
            ShowHelp(0, "geometricpen", "")
			' Marks F1 as handled so the key is not processed further.
			eventArgs.Handled = True
		End If
	End Sub
End Class
