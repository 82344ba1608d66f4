' Computes a transfer function between two selected line groups, treated as input and output time
' series, and copies the result to the clipboard as text. The same form part also holds menu
' handlers for color buttons, vertex editing, reordering and copying figure text. CopyCalcTF
' checks the selection and fills and shows the frmCalcTF dialog. It then reads the dialog fields
' and produces one of three results: segment-averaged FFT spectra, a step response, or statistics
' of the data range alone. The color handlers share LastUsedColor and the SelectedButton field,
' and SetCustomColor applies the color to that button. CopyFaceTextCR sets bCopyFaceText and reads
' sCopyFaceText after each figure's Render call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Runtime.InteropServices
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The color button targeted by RGB copy and by custom color assignment; while it is Nothing,
	''' SetCustomColor assigns no color.
	''' </summary>
	Private SelectedButton As System.Windows.Forms.Button
	
    ''' <summary>
    ''' Returns 1 when a result has been produced and 0 on cancel or on a failed check. The
    ''' statistics path returns 1 even when no statistics were shown. The spectral paths return 1
    ''' only after the clipboard has been written.
    ''' </summary>
    Private Function CopyCalcTF() As Integer
		Dim Figs(1) As MfMake
		Dim nFig As Integer
		Dim Fig As MfMake
		Dim neighbor As Boolean
		Dim DataLen As String
		Dim fx() As Single
		Dim fy() As Single
		
		CopyCalcTF = False
		
		' Counts the selected top-level line groups, and each one must lie on an axis that
		' FindAxis can find. The first two are kept in Figs.
		nFig = 0
		For Each Fig In MfCollection(MfPage)
			If Fig.Selected And Fig.NoParent Then
				If Fig.IsGroupLine() Then
					If FindAxis(Fig) Is Nothing Then
						Call GMsgBox("選択された直線オブジェクトが座標軸上にないか、座標軸の範囲とずれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
						Exit Function
					End If
					' Once two groups are stored, a third one pushes the count past 2 and jumps
					' out, which leads to the usage message below.
					If nFig > 1 Then
						nFig += 1
						GoTo DataOK
					Else
						Figs(nFig) = Fig
						nFig = nFig + 1
					End If
				End If
			End If
		Next Fig
DataOK: 
		' A single selected group is used as both input and output. neighbor records this case so
		' the statistics list shows only one series, and PowerSpectra is told which case applies.
		If nFig = 1 Then
			Figs(1) = Figs(0)
			nFig = 2
			Call frmCalcTF.PowerSpectra(True)
			neighbor = True
		ElseIf nFig = 2 Then 
			Call frmCalcTF.PowerSpectra(False)
		Else
			frmMsgBox.SetHtmlHelp("calctf")
			Call GMsgBox("このコマンドは時系列データを表す2つの直線オブジェクト間の伝達関数を計算します。", MsgBoxStyle.OkOnly, "", Nothing, 0)
			Exit Function
		End If
		
		' nFig now picks the output. If Figs(1) is the active object, it is the output and Figs(0)
		' is the input. Otherwise Figs(0) is the output and Figs(1) is the input.
		If Figs(1) Is MfActive Then
			nFig = 1
		Else
			nFig = 0
		End If
		
		Dim line As Integer
		Dim Lines As Integer
		' Both groups need the same number of child lines, and each pair of children matched by
		' index from 1 needs the same DataCount. Lines is set to zero to flag a failure.
		Lines = Figs(0).ChildrenCount
		If Figs(1).ChildrenCount <> Lines Then
			Call GMsgBox("グループ内の直線オブジェクトの個数が異なるので、伝達関数を計算できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
			Exit Function
		End If
		
		For line = 1 To Lines
			If Figs(0).Children(line).DataCount <> Figs(1).Children(line).DataCount Then
				Lines = 0
				Exit For
			End If
		Next line
		If Lines = 0 Then
			
			Call GMsgBox("直線オブジェクトの頂点数が異なるので、伝達関数を計算できません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
			Exit Function
		End If

		Dim result As New StringBuilder
		
		'=====================================================================
		'       コントロール各所へパラメータ入力
		'=====================================================================
		CenterAlign(frmCalcTF, DLG_VERTPOS.DVP_Center)
		
		With frmCalcTF
			Dim i As Integer
			' Builds a comma list of point counts, one per line. For example, lines of 1000, 800
			' and 1200 points give "1000,800,1200".
			For i = 1 To Lines
				If i = 1 Then
					DataLen = CStr(Figs(0).Children(i).DataCount)
				Else
					DataLen = DataLen & "," & CStr(Figs(0).Children(i).DataCount)
				End If
			Next 
			.txtDataLen.Text = DataLen
			If .chkDataLen.Checked Then .txtDataUse.Text = .txtDataLen.Text
			.UpdateEnsemble()
			.CalcStep = False
			.ShowMeanSD = False
			' Everything below runs only when the dialog returns OK; a cancel leaves the return
			' value at 0.
			If .ShowDialog = Windows.Forms.DialogResult.OK Then
				'       ---------------------------------------------------------------
				Dim SegLen As Integer
				Dim SegLen2 As Integer
				' txtSegLen holds a power-of-two exponent, not a length. For example, 8 gives
				' 256-point segments and a half length of 128, which is also the step between
				' segment starts.
				SegLen = CInt2(Eval(.txtSegLen.Text).Real)
				SegLen2 = CInt2(2 ^ SegLen)
				Dim fftLenHarf As Integer
				fftLenHarf = CInt2(SegLen2 / 2)
				' Accumulators indexed by bin. fftPowerOut1 sums input power, TFCoherence sums
				' output power, and the fftCross arrays sum the cross spectrum.
				' fftRealOut1/fftImagOut1 later hold the transfer function and TFRealOut holds the
				' coherence.
				Dim fftRealIn(SegLen2 - 1) As Double
				Dim fftImagIn(SegLen2 - 1) As Double
				Dim fftPowerOut1(SegLen2 - 1) As Double
				Dim fftRealOut2(SegLen2 - 1) As Double
				Dim fftImagOut2(SegLen2 - 1) As Double
				Dim TFCoherence(SegLen2 - 1) As Double
				Dim fftRealOut1(SegLen2 - 1) As Double
				Dim fftImagOut1(SegLen2 - 1) As Double
				Dim TFRealOut(SegLen2 - 1) As Double
				Dim fftCrossRealOut(SegLen2 - 1) As Double
				Dim fftCrossImagOut(SegLen2 - 1) As Double
				Dim Offset((Lines - 1)) As Integer
				Dim dataL((Lines - 1)) As Integer
				
				'処理点数
				
				Dim strBuf As String
				
				' A comma list with exactly one entry per line sets each line on its own. Any
				' other count applies the first entry to every line, so "500,600" for three lines
				' uses 500 for all three.
				strBuf = .txtDataUse.Text
				Dim correct() As String
				correct = Split(strBuf, ",")
				If UBound(correct) = Lines - 1 Then
					For i = 0 To Lines - 1
						dataL(i) = CInt2(Eval(correct(i)).Real)
						
					Next i
				Else
					For i = 0 To Lines - 1
						dataL(i) = CInt2(Eval(correct(0)).Real)
						
					Next i
				End If
				strBuf = .txtOffset.Text
				correct = Split(strBuf, ",")
				If UBound(correct) = Lines - 1 Then
					For i = 0 To Lines - 1
						Offset(i) = CInt2(Eval(correct(i)).Real)
						
					Next i
				Else
					For i = 0 To Lines - 1
						Offset(i) = CInt2(Eval(correct(0)).Real)
						
					Next i
				End If
				
				Dim EnsembleMax As Integer
				EnsembleMax = CInt2(Eval(.txtEnsemble.Text).Real)
				Dim SampFreq As Single
				' Dividing by the segment length gives the bin spacing. For example, a sampling
				' value of 1000 with 256-point segments gives 3.90625 per bin, and bin ii is
				' reported at ii times that.
				SampFreq = CSng(Eval(.txtSampling.Text).Real) / SegLen2
				Dim Detrend As Integer
				Dim WindFn As Integer
				Detrend = .cmbDetrend.SelectedIndex
				WindFn = .cmbWindow.SelectedIndex
				
				' Called once with the exponent before any fftdbl call below.
				initfftdbl(SegLen)
				
				Dim fftSampNo As Integer
				Dim NextPoint As Integer
				Dim Xlen As Integer
				Dim count As Integer
				Dim CrossA As Double
				Dim CrossB As Double
				Dim nPoint As Integer
                ' Statistics-only mode makes two passes over the same range. The first pass sums
                ' values and counts points; the second sums squared deviations from the first
                ' pass's means and tracks extremes.
                If .ShowMeanSD Then
                    For line = 1 To Lines
                        ' The point count used for each line is the smaller of its vertex count
                        ' and the user's limit.
                        nPoint = GetLineDataY(Figs(1 - nFig), fx, True, line)
                        Call GetLineDataY(Figs(nFig), fy, True, line)
                        If dataL(line - 1) < nPoint Then
                            nPoint = dataL(line - 1)
                        End If

                        ' Moves the segment start forward by half a segment until a segment would
                        ' run past nPoint. Example: offset 0, 1000 points, 256-point segments:
                        ' starts 0 to 640 fit and 768 does not, so NextPoint ends at 7. Stepping
                        ' back one half segment gives a last start of 640, so points 0 to 895 are
                        ' covered. A line where not even the first segment fits is skipped.
                        NextPoint = 0
                        Do
                            NextPoint = NextPoint + 1
                            fftSampNo = Offset(line - 1) + (NextPoint - 1) * fftLenHarf
                            If fftSampNo + SegLen2 > nPoint Then Exit Do
                        Loop
                        If NextPoint = 1 Then Continue For
                        fftSampNo = fftSampNo - fftLenHarf
                        For i = Offset(line - 1) To fftSampNo + SegLen2 - 1
                            CrossA = CrossA + fx(i)
                            CrossB = CrossB + fy(i)
                            Xlen = Xlen + 1
                        Next i
                    Next
                    Dim sum As Double = CrossA / Xlen
                    Dim sumy As Double = CrossB / Xlen
                    Dim TotalP As Double = 0
                    Dim Totalpy As Double = 0
                    ' The extremes start at the means, so the second pass can only widen them.
                    Dim minxv As Double = sum
                    Dim maxxv As Double = sum
                    Dim minyv As Double = sumy
                    Dim maxyv As Double = sumy

                    For line = 1 To Lines
                        nPoint = GetLineDataY(Figs(1 - nFig), fx, True, line)
                        Call GetLineDataY(Figs(nFig), fy, True, line)
                        If dataL(line - 1) < nPoint Then
                            nPoint = dataL(line - 1)
                        End If

                        NextPoint = 0
                        Do
                            NextPoint = NextPoint + 1
                            fftSampNo = Offset(line - 1) + (NextPoint - 1) * fftLenHarf
                            If fftSampNo + SegLen2 > nPoint Then Exit Do
                        Loop
                        If NextPoint = 1 Then Continue For
                        fftSampNo = fftSampNo - fftLenHarf
                        For i = Offset(line - 1) To fftSampNo + SegLen2 - 1
                            TotalP += (fx(i) - sum) ^ 2
                            Totalpy += (fy(i) - sumy) ^ 2
                            If fx(i) > maxxv Then maxxv = fx(i)
                            If fx(i) < minxv Then minxv = fx(i)
                            If fy(i) > maxyv Then maxyv = fy(i)
                            If fy(i) < minyv Then minyv = fy(i)
                        Next i
                    Next
                    ' At least two points are needed so that the n-1 denominators are positive.
                    If Xlen > 1 Then
                        With frmInfoText
                            .Clear()
                            .Text = ("計算範囲の時系列情報")
                            ' With a single selection, fx and fy hold the same data, so only one
                            ' set of values is listed.
                            If neighbor Then
                                .Add("処理点数 = " & CStr(Xlen))
                                .Add("最 小 値 = " & CStr(minxv))
                                .Add("最 大 値 = " & CStr(maxxv))
                                .Add("平 均 値 = " & CStr(sum))
                                .Add("合    計 = " & CStr(CrossA))
                                .Add("標準偏差（分母:n-1） = " & CStr(Math.Sqrt(TotalP / (Xlen - 1))))
                                .Add("標準偏差（分母:n）   = " & CStr(Math.Sqrt(TotalP / Xlen)))
                                .Add("分散（分母:n-1） = " & CStr(TotalP / (Xlen - 1)))
                                .Add("分散（分母:n）   = " & CStr(TotalP / Xlen))
                            Else
                                .Add("処 理 点 数  = " & CStr(Xlen))
                                .Add("入力の最小値 = " & CStr(minxv))
                                .Add("入力の最大値 = " & CStr(maxxv))
                                .Add("入力の平均値 = " & CStr(sum))
                                .Add("入力の合　計 = " & CStr(CrossA))
                                .Add("入力の標準偏差（分母:n-1） = " & CStr(Math.Sqrt(TotalP / (Xlen - 1))))
                                .Add("入力の標準偏差（分母:n） = " & CStr(Math.Sqrt(TotalP / Xlen)))
                                .Add("入力の分散（分母:n-1） = " & CStr(TotalP / (Xlen - 1)))
                                .Add("入力の分散（分母:n） = " & CStr(TotalP / Xlen))
                                .Add("出力の最小値 = " & CStr(minyv))
                                .Add("出力の最大値 = " & CStr(maxyv))
                                .Add("出力の平均値 = " & CStr(sumy))
                                .Add("出力の合　計 = " & CStr(CrossB))
                                .Add("出力の標準偏差（分母:n-1） = " & CStr(Math.Sqrt(Totalpy / (Xlen - 1))))
                                .Add("出力の標準偏差（分母:n）   = " & CStr(Math.Sqrt(Totalpy / Xlen)))
                                .Add("出力の分散（分母:n-1） = " & CStr(Totalpy / (Xlen - 1)))
                                .Add("出力の分散（分母:n）   = " & CStr(Totalpy / Xlen))
                            End If
                            Call .ShowDialog(Me)
                        End With
                    End If

                    CopyCalcTF = 1
                Else
                    ' For each line, each half-overlapped segment is copied from the input fx and
                    ' the output fy. It is then detrended (index 0) or demeaned, and windowed by
                    ' whanningdbl (index 0), by bharrisdbl (index 1) or not at all. Finally both
                    ' segments are transformed.
                    For line = 1 To Lines
                        nPoint = GetLineDataY(Figs(1 - nFig), fx, True, line)
                        Call GetLineDataY(Figs(nFig), fy, True, line)
                        If dataL(line - 1) < nPoint Then
                            nPoint = dataL(line - 1)
                        End If

                        NextPoint = 0
                        Do
                            NextPoint = NextPoint + 1
                            fftSampNo = Offset(line - 1) + (NextPoint - 1) * fftLenHarf
                            If fftSampNo + SegLen2 > nPoint Then Exit Do

                            For i = 0 To SegLen2 - 1
                                fftRealIn(i) = fx(fftSampNo + i)
                                fftImagIn(i) = 0.0#
                                fftRealOut2(i) = fy(fftSampNo + i)
                                fftImagOut2(i) = 0.0#
                            Next i

                            If Detrend = 0 Then
                                detrenddbl(fftRealIn, SegLen2)
                                detrenddbl(fftRealOut2, SegLen2)
                            Else
                                demeandbl(fftRealIn, SegLen2)
                                demeandbl(fftRealOut2, SegLen2)
                            End If

                            If WindFn = 0 Then
                                whanningdbl(fftRealIn, SegLen2)
                                whanningdbl(fftRealOut2, SegLen2)
                            ElseIf WindFn = 1 Then
                                bharrisdbl(fftRealIn, SegLen2)
                                bharrisdbl(fftRealOut2, SegLen2)
                            End If

                            fftdbl(fftRealIn, fftImagIn, FftFlagConstants.FLAG_FFT)
                            fftdbl(fftRealOut2, fftImagOut2, FftFlagConstants.FLAG_FFT)
                            ' Bin 0 is skipped and stays zero. The cross spectrum is conj(X)·Y, so
                            ' its real part is XrYr+XiYi and its imaginary part is XrYi−XiYr.
                            For i = 1 To SegLen2 - 1
                                fftPowerOut1(i) += fftRealIn(i) * fftRealIn(i) + _
                                    fftImagIn(i) * fftImagIn(i)

                                TFCoherence(i) += fftRealOut2(i) * fftRealOut2(i) + _
                                    fftImagOut2(i) * fftImagOut2(i)

                                fftCrossRealOut(i) += fftRealIn(i) * fftRealOut2(i) + _
                                    fftImagIn(i) * fftImagOut2(i)
                                fftCrossImagOut(i) += fftRealIn(i) * fftImagOut2(i) - _
                                    fftImagIn(i) * fftRealOut2(i)
                            Next i

                            ' count totals segments across all lines. Once it reaches EnsembleMax,
                            ' both loops stop, so later lines may add nothing.
                            count += 1
                            If count >= EnsembleMax Then Exit Do
                        Loop
                        If count = EnsembleMax Then Exit For
                    Next line

                    Dim ii As Integer
                    For ii = 1 To SegLen2 - 1
                        ' Coherence |Sxy|²/(Sxx·Syy) and H = Sxy/Sxx are taken from the raw sums.
                        ' The segment count cancels in both ratios (count² over count², count over
                        ' count), so these can be computed before averaging. Only after that are
                        ' the spectra divided by count for output.
                        TFRealOut(ii) = (fftCrossRealOut(ii) * fftCrossRealOut(ii) + fftCrossImagOut(ii) * fftCrossImagOut(ii)) _
                            / fftPowerOut1(ii) / TFCoherence(ii)

                        fftRealOut1(ii) = fftCrossRealOut(ii) / fftPowerOut1(ii)
                        fftImagOut1(ii) = fftCrossImagOut(ii) / fftPowerOut1(ii)

                        fftPowerOut1(ii) /= count

                        TFCoherence(ii) /= count
                        fftCrossRealOut(ii) /= count
                        fftCrossImagOut(ii) /= count
                    Next ii

                    ' Step-response path; StepParam supplies three comma-separated values, read in
                    ' order.
                    If .CalcStep Then
                        strBuf = .StepParam
                        Dim TransFunOrder As Integer
                        Dim FilterOrder As Integer
                        Dim WeightOrder As Integer
                        TransFunOrder = CInt2(Eval(GetParamComma(strBuf)).Real)
                        FilterOrder = CInt2(Eval(GetParamComma(strBuf)).Real)
                        WeightOrder = CInt2(Eval(GetParamComma(strBuf)).Real)
                        '      畳み込み直接計算
                        If TransFunOrder > 0 Then
                            Dim StepAtten As Double
                            StepAtten = 1.0#
                            ' Bins above TransFunOrder, up to the half length, are scaled by a
                            ' factor that starts at 1 and shrinks by 0.98 per bin (1, 0.98,
                            ' 0.9604…). Each is mirrored as its complex conjugate into bin
                            ' SegLen2−ii, so the inverse transform has a real result.
                            For ii = 1 To fftLenHarf
                                If ii > TransFunOrder Then
                                    fftRealOut1(ii) *= StepAtten
                                    fftImagOut1(ii) *= StepAtten
                                    StepAtten *= 0.98
                                    fftRealOut1(SegLen2 - ii) = fftRealOut1(ii)
                                    fftImagOut1(SegLen2 - ii) = _
                                        -fftImagOut1(ii)
                                End If
                            Next ii
                        End If

                        If FilterOrder > 0 Then           '  伝達関数推定を理想ローパスに修正する。
                            ' The DC bin takes the magnitude of bin 1, with the sign chosen by
                            ' FilterOrder: positive above zero, negative below zero, and otherwise
                            ' the sign of bin 1's real part.
                            fftRealOut1(0) = CAbs(fftRealOut1(1), fftImagOut1(1))
                        ElseIf FilterOrder < 0 Then         '  伝達関数推定を理想ハイパスに修正する。
                            fftRealOut1(0) = -CAbs(fftRealOut1(1), fftImagOut1(1))
                        Else
                            fftRealOut1(0) = Math.Sign(fftRealOut1(1)) * CAbs(fftRealOut1(1), fftImagOut1(1))
                        End If

                        fftImagOut1(0) = 0.0#
                        fftdbl(fftRealOut1, fftImagOut1, FftFlagConstants.FLAG_IFFT)

                        ' With WeightOrder 0, a running sum turns the inverse-transformed impulse
                        ' response into its cumulative sum, the step response.
                        If WeightOrder = 0 Then                         ' 畳み込み波形にランニングメッシュ重みをかける。
                            For ii = 1 To SegLen2 - 1
                                fftRealOut1(ii) += fftRealOut1(ii - 1)
                            Next ii
                        End If

                        ' Unchecked copy-half widens the output to bin SegLen2−1; when checked,
                        ' output stops at the half length. This path starts at bin 0, while the
                        ' spectrum path starts at bin 1.
                        If (.chkCopyHalf.Checked = False) Then
                            fftLenHarf = SegLen2 - 1
                        End If

                        For ii = 0 To fftLenHarf
                            ' Each value is scaled by 1/SegLen2 before copying.
                            result.AppendLine(CStr(CSng(fftRealOut1(ii) / SegLen2)))
                        Next ii
                    Else
                        If (.chkCopyHalf.Checked = False) Then
                            fftLenHarf = SegLen2 - 1
                        End If
                        ' Writes one tab-separated row per bin in a fixed column order, with each
                        ' column present only when its box is checked.
                        For ii = 1 To fftLenHarf
                            Dim buffer As String
                            If .chkFreq.Checked Then
                                buffer = CStr(CSng(SampFreq * ii))
                            Else
                                buffer = ""
                            End If
                            If .chkGain.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(CAbs(fftRealOut1(ii), fftImagOut1(ii))))
                            End If
                            If .chkPhase.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(Math.Atan2(fftImagOut1(ii), fftRealOut1(ii))))
                            End If
                            If .chkPhase2.Checked Then
                                ' The phase of −H, which differs from the phase above by π.
                                buffer += ControlChars.Tab & CStr(CSng(Math.Atan2(-fftImagOut1(ii), -fftRealOut1(ii))))
                            End If
                            If .chkCoh.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(TFRealOut(ii)))
                            End If
                            If .chkInPower.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(fftPowerOut1(ii)))
                            End If
                            If .chkOutPower.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(TFCoherence(ii)))
                            End If
                            If .chkRealImag.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(fftRealOut1(ii))) & _
                                    ControlChars.Tab & CStr(CSng(fftImagOut1(ii)))
                            End If
                            If .chkCrossAbs.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(CAbs(fftCrossRealOut(ii), fftCrossImagOut(ii))))
                            End If
                            If .chkCrossPhase.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(Math.Atan2(fftCrossImagOut(ii), fftCrossRealOut(ii))))
                            End If

                            If .chkCrossRI.Checked Then
                                buffer += ControlChars.Tab & CStr(CSng(fftCrossRealOut(ii))) & _
                                    ControlChars.Tab & CStr(CSng(fftCrossImagOut(ii)))
                            End If
                            ' Drops the leading tab that remains when the frequency column is
                            ' turned off.
                            If Strings.Left(buffer, 1) = ControlChars.Tab Then buffer = Mid(buffer, 2)
                            result.AppendLine(buffer)
                        Next ii
                    End If

                    ' The clipboard is written, and 1 returned, only when ClearClipboard reports
                    ' success.
                    If ClearClipboard(ClipboardConstants.Text) Then
                        System.Windows.Forms.Clipboard.SetText(result.ToString)
                        CopyCalcTF = 1
                    End If
                End If

            End If
        End With
		
	End Function

	''' <summary>
	''' Exceptions from Levene are discarded so that EndMenu always follows StartMenuNotF2; the
	''' argument picks the Levene variant.
	''' </summary>
	Private Sub MenuLevene_0_Click(sender As Object, e As EventArgs) Handles MenuLevene_0.Click
		Call StartMenuNotF2(sender, "")
		Try
			Levene(0)
        Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub

	Private Sub MenuLevene_1_Click(sender As Object, e As EventArgs) Handles MenuLevene_1.Click
		Call StartMenuNotF2(sender, "")
		Try
			Levene(1)
        Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub
	
	
	
	''' <summary>
	''' Same wrapping as the Levene handlers, but it uses StartMenuF2.
	''' </summary>
	Private Sub MenuVertexEdit_Click(sender As Object, e As EventArgs) Handles MenuVertexEdit.Click
		Call StartMenuF2(sender, "")
		Try
			Call DoGuideVertexEdit()
        Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub
	
	
	Private Sub MenuRGBCopy_Click(sender As Object, e As EventArgs) Handles MenuRGBCopy.Click
        ' Stores the back color of SelectedButton as an OLE color integer.
        Call ClipboardSetRGB(System.Drawing.ColorTranslator.ToOle(SelectedButton.BackColor))
    End Sub
	
	
	Private Sub MenuRGBPaste_Click(sender As Object, e As EventArgs) Handles MenuRGBPaste.Click
		Dim Color As Integer
		Try
			' A negative value means no usable color, and LastUsedColor is left as it was.
			Color = ClipboardGetRGB
			If Color < 0 Then Exit Sub
			LastUsedColor = Color
            Call SetCustomColor()
        Catch ex As Exception

		End Try
	End Sub
	
	
	''' <summary>
	''' Sets only the dialog title from the menu name rather than calling a StartMenu routine, but
	''' still ends with EndMenu.
	''' </summary>
	Private Sub MenuData_SetRange_Click(sender As Object, e As EventArgs) Handles MenuData_SetRange.Click
		pubDialogTitle = GetMenuName(sender)
		Try
			Call DoSetRange()
        Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub
	
	
	Private Sub MenuRGBFromAO_Click(sender As Object, e As EventArgs) Handles MenuRGBFromAO.Click
		Try
			' Takes the active object's typical color; any exception ends the handler silently.
			LastUsedColor = MfActive.GetTypicalColor()
			Call SetCustomColor()
        Catch ex As Exception
		End Try
	End Sub
	
	''' <summary>
	''' Puts LastUsedColor on SelectedButton unless, after SelectColor, btnColorSelected is a button
	''' whose name contains "btnColor_". When assigning, a different button left selected by
	''' SelectColor is reset to white along with its tooltip. The colors are then saved and
	''' SelectColor runs again so the selection lands on the updated button.
	''' </summary>
	Private Sub SetCustomColor()
		Dim bExist As Boolean
		Try
			Call SelectColor(LastUsedColor)
			If Not btnColorSelected Is Nothing Then
				If InStr(btnColorSelected.Name, "btnColor_") > 0 Then
					bExist = True
				End If
			End If
			If bExist Then
				Call GMsgBox("指定した色はすでに色ボタンに含まれています。", MsgBoxStyle.OkOnly, "", Nothing, 0)
			Else
				If Not SelectedButton Is Nothing Then
					If Not btnColorSelected Is Nothing Then
						If btnColorSelected IsNot SelectedButton Then
							btnColorSelected.BackColor = System.Drawing.Color.White
							Call ToolTipColor.SetToolTip(btnColorSelected, ColorTipText(Drawing.Color.White))
						End If
					End If
					
					SelectedButton.BackColor = ColorTranslator.FromOle(LastUsedColor)
					
					Call ToolTipColor.SetToolTip(SelectedButton, ColorTipText(LastUsedColor))
					Call SaveCustColors()
					Call SelectColor(LastUsedColor)
				End If
			End If
        Catch ex As Exception
		End Try
		
	End Sub
	
	
	''' <summary>
	''' Same wrapping: StartMenuNotF2, swallowed exceptions, then EndMenu.
	''' </summary>
	Private Sub MenuOrder_Position_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOrder_Position.Click
		Call StartMenuNotF2(sender, "")
		Try
			Call DoMenuReorder()
        Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub
	
	Private Sub MenuCopyTextCR_Click(sender As Object, e As EventArgs) Handles MenuCopyTextCR.Click
		Call StartMenuF2(sender, "")
		Try
			Call CopyFaceTextCR()
        Catch ex As Exception
		End Try
		Call EndMenu()
	End Sub
	
	Private Sub CopyFaceTextCR()
		Dim MfTexts As MfPageObj
		MfTexts = New MfPageObj
		Dim Fig As MfMake
		' Collects the selected top-level fundamental figures, clearing Operated to mark each one
		' as not yet copied.
		For Each Fig In MfCollection(MfPage)
			If Fig.Selected And Fig.NoParent Then
				
				If Fig.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
					Fig.Operated = False
					Call MfTexts.Add(Fig, Nothing, Nothing, Nothing)
				End If
			End If
		Next Fig
		
		If MfTexts.Count = 0 Then
			Call GMsgBox("このコマンドは基本図形に表示されている文字列を単純テキストとしてクリップボードにコピーします。", MsgBoxStyle.Information, "", Nothing, 0)
			Exit Sub
		End If
		Dim hdc As Integer
		' A memory DC is used only as a Render target and is released with DeleteDC after the
		' loop.
		hdc = CreateCompatibleDC(0)
		Dim bf As StringBuilder
		bf = New StringBuilder
		bCopyFaceText = True
		
        Dim bFirst As MfMake = Nothing
        Dim bNext As MfMake
        Dim minX As Single
        Dim minY As Single
        Dim hPen(,) As Single
        Dim hBrush() As Byte
        Dim BoxFace As Integer
        Dim text As New StringBuilder
        ' Repeatedly picks the uncopied figure with the smallest MinX, breaking ties by the
        ' smaller MinY. Example: figures at (10,50), (10,20) and (5,90) come out as (5,90), then
        ' (10,20), then (10,50).
        Do
            minX = 1.0E+33
            minY = minX
            bFirst = Nothing
            For Each bNext In MfTexts
                If Not bNext.Operated Then
                    If bNext.MinX < minX Then
                        minX = bNext.MinX
                        minY = bNext.MinY
                        bFirst = bNext
                    ElseIf bNext.MinX = minX Then
                        If bNext.MinY < minY Then
                            minY = bNext.MinY
                            bFirst = bNext
                        End If
                    End If
                End If
            Next
            If bFirst Is Nothing Then Exit Do

            ' Operated is set before rendering so each figure is handled once; the loop ends when
            ' none remain.
            bFirst.Operated = True
            ' sCopyFaceText is cleared before Render and read after it. Only non-empty text is
            ' added, one line per figure.
            sCopyFaceText = ""
            Call bFirst.Render(hdc, hPen, hBrush, BoxFace, False)
            If Len(sCopyFaceText) > 0 Then
                bf.AppendLine(sCopyFaceText)
            End If
        Loop

        DeleteDC(hdc)
        If bf.Length > 0 Then
            If ClearClipboard(ClipboardConstants.Text) Then
                ' <BR> markers become CRLF and <TAB> markers become tab characters.
                text.Append(
                    Replace(Replace(bf.ToString, "<BR>", vbCrLf), "<TAB>", ControlChars.Tab)
                )
                Clipboard.SetText(text.ToString)
            End If
        End If
        ' Both shared values are reset so they are not left set after this command.
        sCopyFaceText = ""
		bCopyFaceText = False
		
	End Sub
	
	Private Sub MenuColorExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Call DoColorExport()
	End Sub
	
	Private Sub MenuColorImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Call DoColorImport()
	End Sub
	
	
End Class
