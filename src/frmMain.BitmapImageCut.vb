' Cuts, warps and trims the pictures and polylines of figures on the current page in response to a
' menu command and a dragged range. The menu handler and DoMenuImageCut examine the selection.
' They either cut at once, through FindAndCutBitmap or EndCutBmp, or set up an interactive
' rectangle drag. EndCutBmp and EndXTransformBmp render the source picture into an offscreen GDI
' memory DC, convert page-space coordinates to pixels and build a new 24-bit bitmap that goes back
' into a figure. The shared field mmExtract carries the source figure between these methods, and
' each consumer clears it when it finishes. EndDelVertex removes or interpolates polyline vertices
' inside a rectangle, and undo is recorded before any page change.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Figure whose first four data points give the corner quadrilateral used by EndXTransformBmp;
	''' that method removes it from the page and clears this field on both its success and failure
	''' paths.
	''' </summary>
	Private mmRange As MfMake
    ''' <summary>
    ''' External routine from the imgextn library. EndXTransformBmp passes the destination DC and
    ''' block first, then the source DC with four corner points and the sm argument. A zero return
    ''' is reported there as a memory shortage.
    ''' </summary>
    Private Declare Function RectTransform2 Lib "imgextn" ( _
    ByVal hDC1 As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal w1 As Integer, ByVal h1 As Integer, _
    ByVal hDC2 As Integer, ByVal u1 As Integer, ByVal v1 As Integer, ByVal u2 As Integer, ByVal v2 As Integer, _
    ByVal u3 As Integer, ByVal v3 As Integer, ByVal u4 As Integer, ByVal v4 As Integer, ByVal sm As Integer) _
    As Integer                                      'Lib "imgextn.dll"
    
    ''' <summary>
    ''' Decides from the selection how the cut runs. With at most one selected top-level fundamental
    ''' figure, an active rect-area figure cuts through FindAndCutBitmap, an active figure with a
    ''' picture starts an interactive drag, and anything else shows help. With several, exactly one
    ''' rect-area figure and exactly one picture figure cut at once through EndCutBmp.
    ''' </summary>
    Private Sub DoMenuImageCut()
        ' *** EnableCutBitmapの最後と全く同じ ***
        '選択されている図形が
        '1)複数の場合、基本図形のビットマップで矩形領域内にことごとく納このはそのビットマップが1つであり、
        '   かつ領域指定の基本図形が1つだけならば切り取り
        '2)単一の場合、基本図形のビットマップなら切り取り
        Dim mTemp As MfMake
        ' Set whenever the selection fits none of the accepted patterns; it ends in the help
        ' message and no cut.
        Dim bContinue As Boolean        'Trueならば処理を続行せず既定の動作をする
        Dim lMf2Count As Long           '選択中の基本図形の個数
        Dim m2 As MfMake
        '基本図形の個数を数える
        For Each mTemp In MfCollection(MfPage)
            ' Only top-level figures (NoParent) are counted, so children inside groups don't
            ' affect the single or multiple decision.
            If mTemp.NoParent And mTemp.Selected Then
                If mTemp.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                    lMf2Count += 1
                End If
            End If
        Next mTemp
        '****************** 選択オブジェクトが単一の場合 *****************************
        If lMf2Count <= 1 Then
            ' With no active figure there is no source to cut from.
            If MfActive Is Nothing Then
                bContinue = True
            ElseIf MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                If MfActive.FundType = "rectarea" Then '現在図形が矩形領域指定オブジェクトなら
                    'アクティブでない他の基本図形オブジェクトのなかから
                    'ビットマップを含むものをみつけてコマンドをかける
                    If FindAndCutBitmap(MfActive) = False Then
                        bContinue = True
                    Else
                        Exit Sub
                    End If
                ElseIf VB.Len(MfActive.PictureName) = 0 Then
                    bContinue = True
                End If
            Else
                bContinue = True
            End If
            '****************** 選択オブジェクトが複数の場合 *****************************
        Else
            ' mmExtract must start as Nothing so that the scan can tell a first picture figure
            ' from a second one.
            mmExtract = Nothing
            For Each mTemp In MfCollection(MfPage)
                If mTemp.NoParent And mTemp.Selected Then
                    If mTemp.FundType = "rectarea" Then '矩形領域指定オブジェクトなら
                        ' A second rect-area figure makes the range ambiguous, so the scan stops
                        ' and help is shown.
                        If m2 Is Nothing Then
                            m2 = mTemp
                        Else
                            bContinue = True
                            Exit For
                        End If
                    Else
                        ' Figures without a picture are ignored here. A second picture figure
                        ' makes the source ambiguous and aborts.
                        If VB.Len(mTemp.PictureName) > 0 Then
                            If mmExtract Is Nothing Then
                                mmExtract = mTemp
                            Else
                                bContinue = True
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next mTemp
            '----------------------------------------------------------------
            If m2 Is Nothing Then
                bContinue = True
            End If
            If mmExtract Is Nothing Then
                bContinue = True
            End If
            ' The partial scan result is cleared so that no stale source is left for later
            ' commands.
            If bContinue Then
                mmExtract = Nothing
            Else
                For Each mTemp In MfCollection(MfPage) '領域指定オブジェクトでもビットマップでない
                    ' オブジェクトだけが選択されている可能性がある
                    If mTemp.Selected Then
                        ' Everything except the area and the source is deselected, so only these
                        ' two figures remain selected while the cut runs.
                        If mTemp Is m2 Or mTemp Is mmExtract Then
                            '残す
                        Else
                            mTemp.Selected = False
                        End If
                    End If
                Next mTemp
                '-----------------------------------
                EndCutBmp(m2.MinX, m2.MinY, m2.MaxX, m2.MaxY, _
                        m2)
                Exit Sub
            End If
        End If
        'bContinue=Trueの処理
        If bContinue Then
            ' Sets the help topic on the message form before GMsgBox shows it with the Help button
            ' style.
            frmMsgBox.SetHtmlHelp("bitmapcut")
            GMsgBox("このコマンドは切り取り元になるビットマップを読み込んだ基本図形オブジェクトを選択してから実行してください。<BR 2>基本図形の領域指定を使って切り取り範囲を指定するときは、領域を指定するオブジェクトも一緒に選択してから実行してください。", MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp, "ビットマップの切り取り")
            Exit Sub
        End If
        '切り取りを実行する
        StatusBarHelp("左ボタンでドラッグして切り取り範囲を指定")
        ' Interactive path: the tool becomes a fundamental rectangle in cut-bitmap mode, and
        ' mmExtract records the active figure as the source before StartSetRange begins range
        ' selection. EndCutBmp reads mmExtract as its source.
        CurrentFigType = FigTypeConstants.FIG_FUNDAMENTAL '矩形
        FundExtra = FundExtraConstants.FUND_EX_CUTBITMAP
        mmExtract = MfActive
        StartSetRange()
        Clip2Home()
    End Sub

	''' <summary>
	''' Cuts the page rectangle (ux1,uy1)-(ux2,uy2) out of mmExtract's picture. The picture is
	''' rendered at its own pixel size, with its rotation applied, into a memory DC. The rectangle
	''' is clamped to the figure and converted to pixels, then copied into a new bitmap that a copy
	''' of the source figure carries. mArea, when given, is the rect-area figure and adds extra
	''' deletion options.
	''' </summary>
	Private Sub EndCutBmp(ByVal ux1 As Single, ByVal uy1 As Single, ByVal ux2 As Single, ByVal uy2 As Single, _
							Optional ByVal mArea As MfMake = Nothing)
		Dim IsoY As Single
        Dim UBmpW, UBmpH, uppx, uppy, uSlideY, uSizeX, uSizeY As Single
        Dim iPicDirection, Bmp0, Bmp0Attr, hOldC As Integer
        Dim Bmp1, Bmp1Attr, BmpCut As Integer
        Dim ix1, iy1, px1, py1, px2, py2, iw, ih As Single
        Dim vPr As MfPicture
        Dim Bmp1Bmp As Bitmap
        Dim bDeleteSource, bDeleteArea, bCancel, bResize As Boolean

        Dim NewBmpMake As MfMake
        '*************************************
        ' mmExtractは切りとるべきビットマップ
        ' mArea は指定された範囲である。
		'切り取る
		
        If mmExtract Is Nothing Then Exit Sub
        ' Without a picture name there is nothing to render.
        If VB.Len(mmExtract.PictureName) = 0 Then Exit Sub
		'
        Using gWork As Graphics = picWork.CreateGraphics
            Dim hWork As IntPtr = gWork.GetHdc
            ' The memory DC is made compatible with picWork's DC, whose handle is released at
            ' once. Bmp0 must be freed with DeleteDC on every exit below.
            Bmp0 = CreateCompatibleDC(hWork.ToInt32)
            gWork.ReleaseHdc()
        End Using
		
		With mmExtract
			'オブジェクトの領域を調整する
            If .Isotropic Then
                Dim mIsoTrace As New MfMake
                .CopyObject(mIsoTrace)
                mIsoTrace.SizeToPicture()
                With mIsoTrace
                    ' Clamping keeps the cut inside the box. For a box spanning x 10..50 and a
                    ' drag from 5 to 30, the result is ux1=10 and ux2=30.
                    If ux1 < .MinX Then ux1 = .MinX
                    If ux2 > .MaxX Then ux2 = .MaxX
                    If uy1 < .MinY Then uy1 = .MinY
                    If uy2 > .MaxY Then uy2 = .MaxY
                End With
            Else
                If ux1 < .MinX Then ux1 = .MinX
                If ux2 > .MaxX Then ux2 = .MaxX
                If uy1 < .MinY Then uy1 = .MinY
                If uy2 > .MaxY Then uy2 = .MaxY
            End If

			'画像クラスの画像から呼んでくる
            vPr = MfPicCollection.Item(.PictureName)
            '画像自体のサイズを取得する
            UBmpW = vPr.GetWidth
            UBmpH = vPr.GetHeight
            '描画オブジェクトの描画位置座標を取得する
			ix1 = .MinX
			' The figure's origin and page-space size drive the page-to-pixel scaling below.
			iy1 = .MinY
			uSizeX = .SizeX
			uSizeY = .SizeY
			
            '描画オブジェクトのサイズを得る
            'ビットマップ全体の描画向きを90度ずつr度回転させるかを示す変数を取得する
			iPicDirection = .PicDirection \ 16
            If (iPicDirection = 1) Or (iPicDirection = 3) Then
                'ユーザーから見た時点の幅を、貼り付け前の画像の幅とする
                FSwap(UBmpW, UBmpH)
            End If
			
            ' Bmp1 receives the full rendered picture. The DC's previous object is kept in
            ' Bmp0Attr so it can be put back before the DC is deleted.
            Bmp1 = StdPictureCreator.CreateBitmap24(CInt2(Int(UBmpW)), CInt2(Int(UBmpH)))
            Bmp0Attr = SelectObject(Bmp0, Bmp1)
			
            With vPr 'オリジナルの画像に
                Dim PictureRenderDummy As Integer
                ' Renders the whole picture at scale 1 with the figure's PicDirection, so pixel
                ' positions in Bmp1 match what the user sees in the figure.
                .PictureRender(Bmp0, CSng(0), CSng(0), UBmpW, UBmpH, 1!, True, _
                        0, mmExtract.PicDirection, 0, 0, False, 0, 0, PictureRenderDummy, False)
				'切り取り範囲を指定する
                uppx = UBmpW / uSizeX
                px1 = uppx * (ux1 - ix1)
                px2 = uppx * (ux2 - ix1)
                '切り取られる部分の領域を知るために計算している（合同変換や貼り付け変換だと遅いか）
                If mmExtract.Isotropic Then '縦横の比を保つならば
                    ' An aspect-preserving picture is drawn uSizeX*UBmpH/UBmpW tall, and IsoY is
                    ' the blank space above it: GVAlign 0 centres it, 1 aligns it to the top, 2 to
                    ' the bottom. For a 200x150 figure and a 400x200 picture the drawn height is
                    ' 100, so IsoY is 25, 0 or 50. Any other value leaves IsoY at 0.
                    Select Case mmExtract.GVAlign '貼り付け時垂直位置(空白部分作成時)
                        Case 0
                            IsoY = 0.5 * (uSizeY - uSizeX * UBmpH / UBmpW)
                        Case 1
                            IsoY = 0
                        Case 2
                            IsoY = uSizeY - uSizeX * UBmpH / UBmpW
                    End Select
                    '座標をもとめる
                    uSlideY = uppx * (uy1 - iy1 - IsoY)
                    py1 = uSlideY
                    uSlideY = uppx * (uy2 - iy1 - IsoY)
                    py2 = uSlideY
                Else
                    '座標をもとめる
                    uppy = UBmpH / uSizeY
                    uSlideY = uppy * (uy1 - iy1)
                    py1 = uSlideY
                    uSlideY = uppy * (uy2 - iy1)
                    py2 = uSlideY
                End If
            End With

            iw = Abs(px2 - px1)
            ih = Abs(py2 - py1)
            ' A zero-width or zero-height cut frees the DC and the rendered bitmap and exits
            ' without changing anything.
            If iw = 0 Or ih = 0 Then
                SelectObject(Bmp0, Bmp0Attr)
                DeleteObject(Bmp1)
                DeleteDC(Bmp0)
                StatusBarHelp("")
                Exit Sub
            End If
            'オリジナルの画像からデータを選択して複写する
            hOldC = CreateCompatibleDC(Bmp0)
            BmpCut = StdPictureCreator.CreateBitmap24(CInt2(Int(iw)), CInt2(Int(ih)))
            Bmp1Attr = SelectObject(hOldC, BmpCut)
            Me.Cursor = Cursors.Hand
            ' If both corners are in increasing order, a plain BitBlt copies the block. Otherwise
            ' StretchBlt takes the source from its lower-coordinate corner and writes it with a
            ' negative destination extent anchored at the last pixel, which mirrors the copy along
            ' each reversed axis.
            If (px2 >= px1) Then
                If (py2 >= py1) Then
                    BitBlt(hOldC, 0, 0, CInt2(Int(iw)), CInt2(Int(ih)), _
                            Bmp0, CInt2(Int(px1)), CInt2(Int(py1)), &HCC0020)
                Else
                    StretchBlt(hOldC, 0, CInt2(Int(ih)) - 1, CInt2(Int(iw)), -CInt2(Int(ih)), _
                            Bmp0, CInt2(Int(px1)), CInt2(Int(py2)), CInt2(Int(iw)), _
                            CInt2(Int(ih)), &HCC0020)
                End If
            Else
                If (py2 >= py1) Then
                    StretchBlt(hOldC, CInt2(Int(iw)) - 1, 0, -CInt2(Int(iw)), CInt2(Int(ih)), _
                            Bmp0, CInt2(Int(px2)), CInt2(Int(py1)), CInt2(Int(iw)), _
                            CInt2(Int(ih)), &HCC0020)
                Else
                    StretchBlt(hOldC, CInt2(Int(iw)) - 1, CInt2(Int(ih)) - 1, -CInt2(Int(iw)), -CInt2(Int(ih)), _
                            Bmp0, CInt2(Int(px2)), CInt2(Int(py2)), CInt2(Int(iw)), _
                            CInt2(Int(ih)), &HCC0020)
                End If
            End If
            ' The rendered picture is freed only after the copy, and each DC gets its original
            ' object back before deletion. BmpCut survives and becomes the new picture.
            SelectObject(Bmp0, Bmp0Attr)
            DeleteObject(Bmp1)
            DeleteDC(Bmp0)
            SelectObject(hOldC, Bmp1Attr)
            DeleteDC(hOldC)
            Bmp1Bmp = StdPictureCreator.CreateBitmapPicture(BmpCut)
            '出来る限り画像を離さないようにする
            NewBmpMake = New MfMake
            mmExtract.CopyObject(NewBmpMake)
            With NewBmpMake
                .FundType = "rect"
                .LineStyle = LineStyleConstants.Invisible
                ' Rotation is reset because it is already baked into the rendered pixels.
                .PicDirection = 0
                .PictureName = vPr.ReplaceWith(Bmp1Bmp, .PictureName)
                .Selected = True
                ' Old vertex data is cleared and the diagonal set to the clamped cut corners, so
                ' the new picture sits over the region it came from.
                .ClearData()
                .SetDiagonal(ux1, uy1, ux2, uy2, False)
                .CalcPoints(False)
                Me.Cursor = Cursors.Default
                StatusBarHelp("")
                Dim iChoice As Integer
                ' Without an area, choice 0 deletes the source, 1 also deletes it and stretches
                ' the new figure to the source's box, and 2 keeps it. Any other result, including
                ' the cancel entry, cancels.
                If mArea Is Nothing Then
                    iChoice = ChooseBox("ビットマップの切り取り", "元のビットマップを削除(&B)*", _
                        "新しいビットマップを元のサイズに戻す(&O)|元のビットマップを削除して、新しいビットマップをリサイズします。", _
                        "元のビットマップを残す(&N)", "キャンセル#")
                    Select Case iChoice
                        Case 0
                            bDeleteSource = True
                        Case 1
                            bDeleteSource = True
                            bResize = True
                        Case 2
                        Case Else
                            bCancel = True
                    End Select
                Else
                    ' With an area, the source and the area can be deleted separately: 0 deletes
                    ' both, 1 the source, 2 the area, 3 neither. Other results cancel.
                    Select Case ChooseBox("ビットマップの切り取り", "元のビットマップと領域指定オブジェクトを削除(&A)*", _
                                "元のビットマップを削除(&B)", "領域指定オブジェクトを削除(&R)", _
                                "すべて残す(&N)", "キャンセル#")
                        Case 0
                            bDeleteSource = True
                            bDeleteArea = True
                        Case 1
                            bDeleteSource = True
                        Case 2
                            bDeleteArea = True
                        Case 3
                            bDeleteSource = False
                            bDeleteArea = False
                        Case Else
                            bCancel = True
                    End Select
                End If
                ' The source becomes active again before the cancel check, so a cancel leaves it
                ' active while NewBmpMake is never added to the page.
                MfActive = mmExtract
                If bCancel Then
                    mmExtract = Nothing
                    Exit Sub
                End If
                Dim mUndo As MfMake = Nothing
                ' Undo is recorded before any figure is added, removed or deselected.
                SetUndo(mUndo)
                MfActive.Selected = False '元々の図形は選択しない
                AddMfItem(NewBmpMake) '新しい図形を作成する
                MfActive = NewBmpMake  '新しい図形を選択する
                If bResize Then
                    ' The resize option moves points 0 and 2 of the new figure to the source's
                    ' minimum and maximum corners. It must run before mmExtract is removed and
                    ' cleared below.
                    NewBmpMake.MovePoint(0, mmExtract.MinX, mmExtract.MinY, False)
                    NewBmpMake.MovePoint(2, mmExtract.MaxX, mmExtract.MaxY, False)
                End If
                mmExtract.Selected = False
                If bDeleteSource Then
                    RemoveMfItem(mmExtract)
                End If
                ' mmExtract is cleared on every completed path, so the next command starts with no
                ' source.
                mmExtract = Nothing
                If mArea IsNot Nothing Then
                    mArea.Selected = False
                    If bDeleteArea Then
                        RemoveMfItem(mArea)
                    End If
                End If
                Redraw()
            End With
        End With
	End Sub
	
	
	'-------線の頂点を削除する------
    Private Sub EndDelVertex(ByVal ux1 As Single, ByVal uy1 As Single, ByVal ux2 As Single, ByVal uy2 As Single)
        ' Statics remember the last choice of each dialog across calls and are handed to
        ' ChooseBox2 as its starting choice.
        Static iLastChoiceMonotone As Integer
        Static iLastChoiceGeneral As Integer
        Dim m2, mTemp As MfMake
        Dim i, j, k As Integer
        Dim iChoice As Integer
        Dim bDelete, bHeikou, bTatenoKa, bOutside As Boolean
        Dim uIpX1, uIpY1, uIpX2, uIpY2 As Single
		Me.Cursor = Cursors.Default
		StatusBarHelp("")
		If mmExtract Is Nothing Then
			Exit Sub
        End If
        ' mGrp holds the polylines to edit: the source itself when it is a line or curve, or its
        ' children when it is a group of lines or curves. Any other figure leaves mGrp empty, and
        ' the method exits.
        Dim mGrp As New MfPageObj
        With mmExtract
            If .FigType = FigTypeConstants.FIG_LINE Or _
                    .FigType = FigTypeConstants.FIG_CURVE Then
                mGrp.Add(mmExtract)
            ElseIf .IsGroupLineOrCurve Then
                For Each m2 In mmExtract.Children
                    mGrp.Add(m2)
                Next
            End If
		End With
        If mGrp.Count = 0 Then Exit Sub
        'が単調連続である、単調連続減少である
        bHeikou = True : bTatenoKa = True
        ' bTatenoKa survives only if x never increases, and bHeikou only if x never decreases,
        ' checked over every line in the group. For x values 1,2,2,5, bHeikou stays True and
        ' bTatenoKa becomes False. Only x-monotone data are offered the interpolation choices.
        For Each m2 In mGrp
            With m2
                For i = 0 To .DataCount - 2
                    If .DataX(i + 1) > .DataX(i) Then bTatenoKa = False
                    If .DataX(i + 1) < .DataX(i) Then bHeikou = False
                Next i
            End With
        Next
        '単調連続ならば操作を聞く
        frmChoose.SetHtmlHelp("vertexdelrange")
        If bHeikou Or bTatenoKa Then
            ' Monotone choices: 0 deletes inside vertices, 1 interpolates keeping their x, 2
            ' interpolates evenly by index, 3 deletes outside vertices. Any result outside 0..3
            ' cancels.
            iChoice = ChooseBox2(iLastChoiceMonotone, "頂点の削除", "頂点を削除(&D)", "直線補間1(&Y)|削除した頂点のX座標を維持して補間", "直線補間2(&I)|削除した頂点を等間隔に補間", "選択範囲外の頂点を削除(&E)", "キャンセル#")
            If iChoice < 0 Then Exit Sub
            If iChoice > 3 Then Exit Sub
        Else
            iChoice = ChooseBox2(iLastChoiceGeneral, "頂点の削除", "頂点を削除(&D)", "選択範囲外の頂点を削除(&E)", "キャンセル#")
            If iChoice < 0 Then Exit Sub
            If iChoice > 1 Then Exit Sub
            ' The general dialog has two entries, so its second one is remapped to 3 to share the
            ' delete-outside handling.
            If iChoice = 1 Then iChoice = 3
        End If
        Dim sMessage As String
        sMessage = "の頂点を削除すると頂点の数が2個未満になるので削除できません。"
        For Each m2 In mGrp
            With m2
                k = 0
                For i = 0 To .DataCount - 1
                    ' A point is inside when (ux1-x)*(ux2-x)<=0, and the same holds for y. The
                    ' test works whichever corner is larger and includes the edges: with ux1=10,
                    ' ux2=2 and x=5 the product is -15, so the point is inside. k counts inside
                    ' vertices.
                    If (ux1 - .DataX(i)) * (ux2 - .DataX(i)) <= 0 Then
                        If (uy1 - .DataY(i)) * (uy2 - .DataY(i)) <= 0 Then
                            k += 1
                        End If
                    End If
                Next i
                ' Choices 0 to 2 remove inside vertices, so at least two must lie outside. Choice
                ' 3 keeps only inside vertices, so at least two must lie inside. Every line is
                ' checked before anything changes, and the first failure aborts the whole edit.
                If iChoice <= 2 Then
                    If .DataCount - k < 2 Then
                        GMsgBox("指定した範囲" & sMessage)
                        bOutside = True
                        Exit For
                    End If
                Else
                    If k < 2 Then
                        GMsgBox("指定した範囲外" & sMessage)
                        bOutside = True
                        Exit For
                    End If
                End If
                ' Interpolation needs kept points on both sides of each removed run, so the
                ' StartX/StartY and TermX/TermY points must lie outside the rectangle.
                If iChoice = 1 Or iChoice = 2 Then
                    If (ux1 - .StartX) * (ux2 - .StartX) <= 0 _
                        And (uy1 - .StartY) * (uy2 - .StartY) <= 0 Then bOutside = True
                    If (ux1 - .TermX) * (ux2 - .TermX) <= 0 _
                        And (uy1 - .TermY) * (uy2 - .TermY) <= 0 Then bOutside = True
                    If bOutside Then
                        GMsgBox("直線補間するときは始点と終点を残しておく必要があります。")
                        Exit For
                    End If
                End If
            End With
        Next
        'ユーザーの選択によりループスルー
        If bOutside Then Exit Sub
        Dim mUndo As MfMake = Nothing
        ' Undo is recorded once, before any line is rebuilt.
        SetUndo(mUndo)
        For Each m2 In mGrp
            With m2
                ' Each line's points are copied to mTemp and then cleared, and the loops below
                ' rebuild the line from mTemp in order.
                mTemp = New MfMake
                .CopyObject(mTemp)
                .ClearData()
                Select Case iChoice
                    Case 0
                        For j = 0 To mTemp.DataCount - 1
                            bDelete = True
                            ' bDelete is True when the vertex lies outside the rectangle. Choices
                            ' 0 to 2 keep exactly those vertices.
                            If (ux1 - mTemp.DataX(j)) * (ux2 - mTemp.DataX(j)) <= 0 Then
                                If (uy1 - mTemp.DataY(j)) * (uy2 - mTemp.DataY(j)) <= 0 Then
                                    bDelete = False
                                End If
                            End If
                            If bDelete Then .AddData(mTemp.DataX(j), mTemp.DataY(j))
                        Next j
                    Case 1
                        ' k is the index of the last kept vertex, -1 before the first one. When
                        ' the next kept vertex j appears, each removed vertex between them keeps
                        ' its x and takes y from the line through the two kept points. Kept points
                        ' (0,0) and (4,8) give y=2 at x=1.
                        k = -1
                        For j = 0 To mTemp.DataCount - 1
                            bDelete = True
                            If (ux1 - mTemp.DataX(j)) * (ux2 - mTemp.DataX(j)) <= 0 Then
                                If (uy1 - mTemp.DataY(j)) * (uy2 - mTemp.DataY(j)) <= 0 Then
                                    bDelete = False
                                End If
                            End If
                            If bDelete Then
                                If k >= 0 Then
                                    uIpX1 = mTemp.DataX(j)
                                    uIpY1 = mTemp.DataY(j)
                                    For i = k + 1 To j - 1
                                        .AddData(mTemp.DataX(i), _
                                                uIpY2 + (uIpY1 - uIpY2) * (mTemp.DataX(i) - uIpX2) / (uIpX1 - uIpX2))
                                    Next i
                                End If
                                k = j
                                uIpX2 = mTemp.DataX(j)
                                uIpY2 = mTemp.DataY(j)
                                .AddData(uIpX2, uIpY2)
                            End If
                        Next j
                    Case 2
                        ' The removed vertices are spread evenly along the segment by index. Kept
                        ' vertices at indices 2 (0,0) and 5 (6,3) give (2,1) and (4,2) for indices
                        ' 3 and 4.
                        k = -1
                        For j = 0 To mTemp.DataCount - 1
                            bDelete = True
                            If (ux1 - mTemp.DataX(j)) * (ux2 - mTemp.DataX(j)) <= 0 Then
                                If (uy1 - mTemp.DataY(j)) * (uy2 - mTemp.DataY(j)) <= 0 Then
                                    bDelete = False
                                End If
                            End If
                            If bDelete Then
                                If k >= 0 Then
                                    uIpX1 = mTemp.DataX(j)
                                    uIpY1 = mTemp.DataY(j)
                                    For i = k + 1 To j - 1
                                        .AddData( _
                                            uIpX2 + (uIpX1 - uIpX2) * (i - k) / (j - k), _
                                            uIpY2 + (uIpY1 - uIpY2) * (i - k) / (j - k))
                                    Next i
                                End If
                                k = j
                                uIpX2 = mTemp.DataX(j)
                                uIpY2 = mTemp.DataY(j)
                                .AddData(uIpX2, uIpY2)
                            End If
                        Next j
                    ' Only inside vertices are kept; the outside ones are dropped.
                    Case 3
                        For j = 0 To mTemp.DataCount - 1
                            bDelete = True
                            If (ux1 - mTemp.DataX(j)) * (ux2 - mTemp.DataX(j)) <= 0 Then
                                If (uy1 - mTemp.DataY(j)) * (uy2 - mTemp.DataY(j)) <= 0 Then
                                    bDelete = False
                                End If
                            End If
                            If Not bDelete Then .AddData(mTemp.DataX(j), mTemp.DataY(j))
                        Next j
                End Select
                ' Derived data are recalculated from the rebuilt vertex list.
                .CalcPoints()
            End With
        Next
		' The edited figure becomes active again and the document is marked as changed.
		SetMfActive(mmExtract)
		bEditFlag = True
		Redraw()
	End Sub
	
	'-------ビットマップを俯瞰変換する-----------
	Private Sub EndXTransformBmp()
		' Renders mmExtract's picture and converts mmRange's four corners to pixel coordinates. It
		' passes both to RectTransform2, which writes into a new bitmap of the same size, and that
		' bitmap replaces the source figure's picture.
		Dim i, iResult, iPicDirection, Bmp0, hOld, hOldC, hDCWork, Bmp1, hDCNew As Integer
        Dim UBmpW, UBmpH, uX(0 To 3), uY(0 To 3) As Single
        Dim px2, py2, ix1, iy1, uppx, uppy, IsoY As Single
        Dim vPr As MfPicture
        Dim Bmp1Bmp As Bitmap

		If mmExtract Is Nothing Then Exit Sub
		If Len(mmExtract.PictureName) = 0 Then Exit Sub
		' All of the source, its picture and the four-point range are required.
		If mmRange Is Nothing Then Exit Sub
		Try
            With mmRange
                ' The corners are read in page units and converted to pixels below, the same way
                ' EndCutBmp converts its rectangle.
                For i = 0 To 3
                    uX(i) = .DataX(i)
                    uY(i) = .DataY(i)
                Next
            End With
            '画像クラスの画像から呼んでくる
            vPr = MfPicCollection.Item(mmExtract.PictureName)
            '画像自体のサイズを取得する
            UBmpW = vPr.GetWidth
            UBmpH = vPr.GetHeight
            '描画オブジェクトの描画位置座標を取得する
            With mmExtract
                ix1 = .MinX
                iy1 = .MinY
                ' Here uppx and uppy hold the figure's page-space size; the per-pixel scales are
                ' kept in px2 and py2.
                uppx = .SizeX
                uppy = .SizeY
                '描画オブジェクトのサイズを得る
                'ビットマップ全体の描画向きを90度ずつr度回転させるかを示す変数を取得する
                iPicDirection = .PicDirection \ 16
                If (iPicDirection = 1) Or (iPicDirection = 3) Then
                    FSwap(UBmpW, UBmpH)
                End If

                '表示のためのビットマップを作る
                Using gWork As Graphics = picWork.CreateGraphics
                    Bmp0 = CreateCompatibleDC(gWork.GetHdc.ToInt32)
                    gWork.ReleaseHdc()
                End Using

                ' hOldC holds the full-size rendered bitmap. If it is zero, the work is skipped
                ' and the shared cleanup after the Try runs.
                hOldC = StdPictureCreator.CreateBitmap24(CInt2(Int(UBmpW)), CInt2(Int(UBmpH)))
            End With

            '以下では俯瞰変換前の図形における変換後辺の色をみる
            If hOldC Then
                hOld = SelectObject(Bmp0, hOldC)
                With vPr 'オリジナルの画像の
                    Dim PictureRenderDummy As Integer
                    .PictureRender(Bmp0, CSng(0), CSng(0), UBmpW, UBmpH, 1!, True, _
                            0, mmExtract.PicDirection, 0, 0, False, 0, 0, PictureRenderDummy, False)
                    '正規化
                    '座標をすべて中に引き寄せる
                    px2 = UBmpW / uppx
                    For i = 0 To 3
                        uX(i) = px2 * (uX(i) - ix1)
                    Next

                    With mmExtract
                        If .Isotropic Then 'サイズを保つならば
                            ' The blank offset is worked out exactly as in EndCutBmp, because the
                            ' four corners must be measured from the top of the drawn picture.
                            Select Case .GVAlign '貼り付け時垂直位置
                                Case 0
                                    IsoY = 0.5 * (uppy - uppx * UBmpH / UBmpW)
                                Case 1
                                    IsoY = 0
                                Case 2
                                    IsoY = uppy - uppx * UBmpH / UBmpW
                            End Select
                            '座標をもとめる
                            py2 = px2
                            For i = 0 To 3
                                uY(i) = py2 * (uY(i) - iy1 - IsoY)
                            Next

                        Else
                            '座標をもとめる
                            py2 = UBmpH / uppy
                            For i = 0 To 3
                                uY(i) = py2 * (uY(i) - iy1)
                            Next

                        End If
                    End With

                    'ビットマップの切り取り
                    hDCWork = CreateCompatibleDC(Bmp0)
                    ' The output bitmap has the same pixel size as the rendered source.
                    Bmp1 = StdPictureCreator.CreateBitmap24(CInt2(Int(UBmpW)), CInt2(Int(UBmpH)))
                    hDCNew = SelectObject(hDCWork, Bmp1)
                    Me.Cursor = Cursors.WaitCursor
                    ' The destination is the whole UBmpW x UBmpH block of Bmp1 in hDCWork, and the
                    ' source is Bmp0 with the four corners truncated to whole pixels.
                    iResult = RectTransform2(hDCWork, 0, 0, CInt2(Int(UBmpW)), CInt2(Int(UBmpH)), Bmp0, CInt2(Int(uX(0))), CInt2(Int(uY(0))), CInt2(Int(uX(1))), CInt2(Int(uY(1))), CInt2(Int(uX(2))), CInt2(Int(uY(2))), CInt2(Int(uX(3))), CInt2(Int(uY(3))), 0)
                    'ビットマップのカット終了
                    SelectObject(Bmp0, hOld)
                    DeleteObject(hOldC)
                    DeleteDC(Bmp0)
                    hOldC = 0 : Bmp0 = 0
                    SelectObject(hDCWork, hDCNew)
                    DeleteDC(hDCWork)
                    hDCWork = 0
                End With
                Bmp1Bmp = StdPictureCreator.CreateBitmapPicture(Bmp1)
                ' The source becomes active, and the range figure is removed from the page before
                ' undo is recorded.
                If mmExtract IsNot Nothing Then MfActive = mmExtract
                mmExtract = Nothing
                If mmRange IsNot Nothing Then RemoveMfItem(mmRange)
                mmRange = Nothing
                Dim mUndo As MfMake = Nothing
                ' Undo is recorded before the picture is swapped.
                SetUndo(mUndo)
                With MfActive
                    ' Rotation is already baked into the warped pixels, so it is reset.
                    .PicDirection = 0
                    .PictureName = vPr.ReplaceWith(Bmp1Bmp, .PictureName)
                End With
                StatusBarHelp("")
                Me.Cursor = Cursors.Default
                Redraw()
                ' Success returns here. Reaching the code below means the bitmap wasn't created or
                ' an exception was caught.
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        ' Frees whatever handles are still non-zero, then resets state the same way as the success
        ' path.
        If Bmp0 Then
            DeleteDC(Bmp0)
        End If
        If hOldC Then
            DeleteObject(hOldC)
        End If
        If hDCWork Then
            DeleteDC(hDCWork)
        End If
        If mmExtract IsNot Nothing Then MfActive = mmExtract
        mmExtract = Nothing
        If mmRange IsNot Nothing Then RemoveMfItem(mmRange)
        mmRange = Nothing
        StatusBarHelp("")
        Me.Cursor = Cursors.Default
        Redraw()
        ' iResult stays 0 when RectTransform2 didn't run or returned 0, which is reported as lack
        ' of memory; otherwise Err.Description is shown.
        If iResult = 0 Then
            GMsgBox("ビットマップ操作のためのメモリが足りません。", MsgBoxStyle.Exclamation)
        Else
            GMsgBox(Err.Description, MsgBoxStyle.Exclamation)
        End If
	End Sub
	
	'--------アクティブ以外の図形から基本図形で該当するビットマップファイルを探して
	' 切り取る--------
    Private Function FindAndCutBitmap(ByVal mArea As MfMake) As Boolean
        ' Looks for an unselected top-level fundamental figure with a picture whose box fully
        ' contains mArea's box. Exactly one match runs EndCutBmp with mArea's box and returns
        ' True. No match, or more than one, leaves mmExtract as Nothing and returns False.
        Dim mmTemp As MfMake
        Dim bFound As Boolean
        mmExtract = Nothing
        With mArea
            For Each mmTemp In MfCollection(MfPage)
                If mmTemp.NoParent And Not mmTemp.Selected Then
                    If mmTemp.FigType = FigTypeConstants.FIG_FUNDAMENTAL And _
                        VB.Len(mmTemp.PictureName) > 0 Then
                        ' Containment includes equal edges, so a picture figure spanning 0..100
                        ' contains an area spanning 0..40.
                        If mmTemp.MinX <= .MinX And .MaxX <= mmTemp.MaxX Then
                            If mmTemp.MinY <= .MinY And .MaxY <= mmTemp.MaxY Then
                                If mmExtract Is Nothing Then
                                    mmExtract = mmTemp
                                Else
                                    ' bFound signals a second candidate, an ambiguity, not
                                    ' success.
                                    bFound = True
                                End If
                            End If
                        End If
                    End If
                End If
            Next mmTemp
        End With
        If bFound Then
            mmExtract = Nothing
        ElseIf mmExtract IsNot Nothing Then
            EndCutBmp(mArea.MinX, mArea.MinY, mArea.MaxX, mArea.MaxY, mArea)
            FindAndCutBitmap = True
        End If
    End Function

    ''' <summary>
    ''' Entry point for the cut menu. If any selected fundamental figure is a rect-area,
    ''' DoMenuImageCut runs directly. Otherwise the user picks between it and DoMenuImageRect.
    ''' StartMenuF2 is called first, and EndMenu is reached only on the non-cancel paths.
    ''' </summary>
    Private Sub MenuCutBitmap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuCutBitmap.Click
        Dim mTemp As MfMake
        StartMenuF2(sender)
        '領域指定オブジェクトが選ばれているかどうかを調べる
        Dim bRectSelected As Boolean
        For Each mTemp In MfCollection(MfPage)
            If mTemp.Selected And mTemp.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                If mTemp.FundType = "rectarea" Then
                    bRectSelected = True
                    Exit For
                End If
            End If
        Next
        Dim i As Integer
        If bRectSelected Then
            DoMenuImageCut()
        Else
            i = ChooseBox("ビットマップの切り取り", "切り取り(&C)", "自由に切り取って元のサイズに長方形化(&F)", "キャンセル#")
            Select Case i
                Case 0
                    DoMenuImageCut()
                Case 1
                    DoMenuImageRect()
                Case Else
                    Exit Sub
            End Select
        End If
        EndMenu()
    End Sub

End Class
