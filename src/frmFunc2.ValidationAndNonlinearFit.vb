' Validates the inputs of a function-plot form before drawing, and runs a nonlinear least-squares
' fit whose results are written back into the same fields. CheckFunction evaluates each text box
' in turn through the expression evaluator and stops at the first failure. It then calls
' AssertFunc, which loads the fields into an MfMake and lets it check the whole range and compute
' RangeX1..RangeY2. The fit popup restores earlier fit settings that were encoded in txtYFunc and
' shows frmLeastSq. It then encodes the new fit back into txtYFunc, txtXFunc and txtLoop, so the
' next opening can restore it.
Option Strict Off
Option Explicit On

Partial Friend Class frmFunc2
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns True only when every checked field evaluates and AssertFunc succeeds; any early Exit
	''' Function leaves the default False. bCheckLimits adds the user axis limits to the check, but
	''' only when chkUserAxis is ticked.
	''' </summary>
	Private Function CheckFunction(bCheckLimits As Boolean) As Boolean

		Dim nA As Double
		Dim nStr As String
		Dim strBuf As String
		Dim nRet As EvalErrorConstants

		On Error GoTo CheckFunctionError
		' Variables are cleared and undefined names raise errors, so a function that uses an unset
		' variable fails here. The evaluator does not display its own errors, so ShowError can
		' report them with the field name held in nStr.
		VarClear()
		SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
		SetAllowUndefined(AllowUndefinedMode.AUD_RaiseError)

		Dim a As Complex
		'---ループ文
		strBuf = Trim(txtLoop.Text)
		If Len(strBuf) > 0 Then
			Dim bLoop As Boolean
			' CheckLoop reports through bLoop whether the loop text really specifies a loop; on
			' failure both evaluator modes are restored before leaving.
			If CheckLoop(strBuf, bLoop) = False Then
				SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
				SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
				Exit Function
			End If
			If bLoop = True Then
				' cmdString.Tag holds the curve string set in cmdString_Click; the message is
				' informational only and validation continues.
				strBuf = CStr(cmdString.Tag)
				If Len(strBuf) > 0 Then
					GMsgBox("この関数オブジェクトには回り込み文字列が設定されていますが、拡張処理でループを指定したときは回り込み文字列は無視されます｡ ", MsgBoxStyle.Information, "")
				End If
			End If
		End If

		'---関数
		If txtYFunc.Visible = False Then
			'standard function
			strBuf = txtXFunc.Text
			' Replaces one tab per pass with a space, so "x<TAB>+1" becomes "x +1"; the box is
			' written back only when the text actually changed.
			Do
				Dim k = InStr(strBuf, vbTab)
				If k = 0 Then Exit Do
				strBuf = Microsoft.VisualBasic.Left(strBuf, k - 1) + " " + Mid(strBuf, k + 1)
			Loop
			If txtXFunc.Text <> strBuf Then
				txtXFunc.Text = strBuf
			End If
			nStr = "Xの最小値"
			If CheckBlank(txtMin, nStr) = True Then Exit Function
			strBuf = txtMin.Text
			' The evaluated value in nA is only a probe and is overwritten by later checks; what
			' matters is whether EvalError reports a problem.
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
			nStr = "Xの最大値"
			If CheckBlank(txtMax, nStr) = True Then Exit Function
			strBuf = txtMax.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function
			nA = a.Real
			' Compares the trimmed texts, not the values, so "1" and "1.0" pass this check
			' although they are equal.
			If txtMin.Text.Trim = txtMax.Text.Trim Then
				SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
				GMsgBox("Xの最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "")
				Exit Function
			End If

			nStr = "関数Y=F(X)"
			If CheckBlank(txtXFunc, nStr) = True Then Exit Function
			' X is bound to the range minimum so the function is evaluated once at the start
			' point; an expression that fails there is rejected.
			NumSet("X", Eval(txtMin.Text).Real)
			strBuf = txtXFunc.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
		Else
			'curved
			strBuf = txtXFunc.Text
			' Parametric case: both X=F(T) and Y=G(T) get the same tab-to-space normalisation.
			Do
				Dim k = InStr(strBuf, vbTab)
				If k = 0 Then Exit Do
				strBuf = Microsoft.VisualBasic.Left(strBuf, k - 1) + " " + Mid(strBuf, k + 1)
			Loop
			If txtXFunc.Text <> strBuf Then
				txtXFunc.Text = strBuf
			End If
			strBuf = txtYFunc.Text
			Do
				Dim k = InStr(strBuf, vbTab)
				If k = 0 Then Exit Do
				strBuf = Microsoft.VisualBasic.Left(strBuf, k - 1) + " " + Mid(strBuf, k + 1)
			Loop
			If txtYFunc.Text <> strBuf Then
				txtYFunc.Text = strBuf
			End If
			nStr = "Tの最小値"
			If CheckBlank(txtMin, nStr) = True Then Exit Function
			strBuf = txtMin.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
			nStr = "Tの最大値"
			If CheckBlank(txtMax, nStr) = True Then Exit Function
			strBuf = txtMax.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function
			nA = a.Real
			If txtMin.Text.Trim = txtMax.Text.Trim Then
				SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
				GMsgBox("Tの最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "")
				Exit Function
			End If

			nStr = "関数X=F(T)"
			If CheckBlank(txtXFunc, nStr) = True Then Exit Function
			' T is bound to the minimum, and both X=F(T) and Y=G(T) are evaluated at that same T.
			NumSet("T", Eval(txtMin.Text).Real)
			strBuf = txtXFunc.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
			nStr = "関数Y=G(T)"
			If CheckBlank(txtYFunc, nStr) = True Then Exit Function
			strBuf = txtYFunc.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
		End If

		'---描画点数
		nStr = "描画点数"
		If CheckBlank(txtPoints, nStr) = True Then Exit Function
		strBuf = txtPoints.Text
		a = Eval(strBuf)
		nRet = EvalError()
		If ShowError(nRet, nStr) > 0 Then Exit Function
		nA = a.Real
		' Only counts below 2 are rejected, so "1.5" fails while a fractional value such as "2.5"
		' passes here.
		If nA < 2 Then
			SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
			GMsgBox("描画点数は少なくとも2点必要です。", MsgBoxStyle.OkOnly, "")
			Exit Function
		End If

		If chkUserAxis.Checked = True And bCheckLimits = True Then
			'---X軸の最小値
			nStr = "X軸の最小値"
			If CheckBlank(txtLimX1, nStr) = True Then Exit Function
			strBuf = txtLimX1.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
			' With a log scale the logarithm of the limit is taken. Math.Log returns -Infinity or
			' NaN for zero or negative input instead of raising, so such limits are not caught at
			' this point; the suffix on strBuf only changes the error handler's message.
			If chkLogX.Checked = True Then
				strBuf = strBuf & " 対数目盛り"
				nA = System.Math.Log(nA)
			End If
			'---X軸の最大値
			nStr = "X軸の最大値"
			If CheckBlank(txtLimX2, nStr) = True Then Exit Function
			strBuf = txtLimX2.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
			If chkLogX.Checked = True Then
				strBuf = strBuf & " 対数目盛り"
				nA = System.Math.Log(nA)
			End If
			' Same text-based equality test as for the function range.
			If txtLimX1.Text.Trim = txtLimX2.Text.Trim Then
				SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
				GMsgBox("X軸の最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "")
				Exit Function
			End If

			'---Y軸の最小値
			nStr = "Y軸の最小値"
			If CheckBlank(txtLimY1, nStr) = True Then Exit Function
			strBuf = txtLimY1.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
			If chkLogY.Checked = True Then
				strBuf = strBuf & " 対数目盛り"
				nA = System.Math.Log(nA)
			End If
			'---Y軸の最大値
			nStr = "Y軸の最大値"
			If CheckBlank(txtLimY2, nStr) = True Then Exit Function
			strBuf = txtLimY2.Text
			a = Eval(strBuf)
			nRet = EvalError()
			If ShowError(nRet, nStr) > 0 Then Exit Function

			nA = a.Real
			If chkLogY.Checked = True Then
				strBuf = strBuf & " 対数目盛り"
				nA = System.Math.Log(nA)
			End If
			If txtLimY1.Text.Trim = txtLimY2.Text.Trim Then
				SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
				GMsgBox("Y軸の最小値と最大値が同じです。", MsgBoxStyle.OkOnly, "")
				Exit Function
			End If
		End If

		'エラーチェック
		If AssertFunc Then
			SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
			SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
			CheckFunction = True
		Else
			SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
			SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
		End If

		Exit Function

CheckFunctionError:

		SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
		SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
		' nStr is still empty if the error happens before the first field name is assigned, for
		' example inside CheckLoop, so only the error description is shown.
		If Len(nStr) > 0 Then
			GMsgBox(nStr & ": " & strBuf & "<BR 2>" & Err.Description, MsgBoxStyle.Exclamation, "")
		Else
			GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "")
		End If

	End Function

	''' <summary>
	''' Hands the raw field texts to MfMake and maps each error code it returns to a message and
	''' focus on the offending box; on success the computed plot range is stored and True is
	''' returned.
	''' </summary>
	Private Function AssertFunc() As Boolean

		Dim Z As MfMake
		Z = New MfMake

		Z.MinStr = txtMin.Text
		Z.MaxStr = txtMax.Text
		Z.PointStr = txtPoints.Text
		Z.XFuncStr = txtXFunc.Text
		Z.YFuncStr = txtYFunc.Text
		Z.LoopStr = txtLoop.Text
		Z.LogX = chkLogX.CheckState = System.Windows.Forms.CheckState.Checked
		Z.LogY = chkLogY.CheckState = System.Windows.Forms.CheckState.Checked


		' Hack to check function - to FIG_FUNC1 or FIG_FUNC2
		If txtYFunc.Visible = False Then
			Z.FigType = FigTypeConstants.FIG_FUNC1
		Else
			Z.FigType = FigTypeConstants.FIG_FUNC2
		End If

		' MinMax(True) returns an error code; any value not listed falls to Case Else and counts
		' as success.
		Select Case Z.MinMax(True)
			Case MfMake.EqErrorConstants.EQERR_MIN
				If Z.FigType = FigTypeConstants.FIG_FUNC1 Then
					GMsgBox("Xの最小値を評価できません。", MsgBoxStyle.Information, "")
				Else
					GMsgBox("Tの最小値を評価できません。", MsgBoxStyle.Information, "")
				End If
				txtMin.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_MAX
				If Z.FigType = FigTypeConstants.FIG_FUNC1 Then
					GMsgBox("Xの最大値を評価できません。", MsgBoxStyle.Information, "")
				Else
					GMsgBox("Tの最大値を評価できません。", MsgBoxStyle.Information, "")
				End If
				txtMax.Focus()
				Exit Function
			' Points and loop errors only move the focus and show no message here, and
			' EQERR_EQUATION exits silently.
			Case MfMake.EqErrorConstants.EQERR_POINTS
				txtPoints.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_XFUNC
				If Z.FigType = FigTypeConstants.FIG_FUNC1 Then
					GMsgBox("関数Y=F(X)を評価できません。", MsgBoxStyle.Information, "")
				Else
					GMsgBox("関数X=F(T)を評価できません。", MsgBoxStyle.Information, "")
				End If
				txtXFunc.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_XFUNCIMAGINARY
				If Z.FigType = FigTypeConstants.FIG_FUNC1 Then
					GMsgBox("関数Y=F(X)が虚数部を持つので描画できません。", MsgBoxStyle.Information, "")
				Else
					GMsgBox("関数X=F(T)が虚数部を持つので描画できません。", MsgBoxStyle.Information, "")
				End If
				txtXFunc.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_YFUNC
				GMsgBox("関数Y=G(T)を評価できません。", MsgBoxStyle.Information, "")
				txtYFunc.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_YFUNCIMAGINARY
				GMsgBox("関数Y=G(T)が虚数部を持つので描画できません。", MsgBoxStyle.Information, "")
				txtYFunc.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_LOOP
				txtLoop.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_NOCHANGE
				GMsgBox("関数の評価値において連続する2点が重複しています。<BR>Tを変化させたときにX=F(T)、Y=G(T)の値が変わるかどうか確認してください。", MsgBoxStyle.Information, "")
				txtXFunc.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_NOCHANGEREAL
				GMsgBox("関数の評価値が複素数になっており、連続する2点の実数部の値が変化していません。<BR>Tの範囲が合っているか、Tを変化させたときにXまたはYの実数部の値が変化するかどうかを確認してください。", MsgBoxStyle.Information, "")
				txtXFunc.Focus()
				Exit Function
			Case MfMake.EqErrorConstants.EQERR_EQUATION
				Exit Function
			Case Else
				' Writes the range found by MfMake into RangeX1, RangeX2, RangeY1 and RangeY2
				' before returning True.
				Z.GetRangeXY(RangeX1, RangeX2, RangeY1, RangeY2)
				Z = Nothing
				AssertFunc = True
		End Select

	End Function

	''' <summary>
	''' Opens the curve-string dialog with the current Tag string and spacing; only on OK are the
	''' new string and the evaluated spacing (through CInt2) kept.
	''' </summary>
	Private Sub cmdString_Click(sender As Object, e As EventArgs) Handles cmdString.Click
		With frmCurvedString
			.HelpString = "funcstring"
			.txtSpacing.Text = CStr(ExtraSpacing)
			.Init(CStr(cmdString.Tag))
			If .ShowDialog = Windows.Forms.DialogResult.OK Then
				cmdString.Tag = .txtString.Tag
				ExtraSpacing = CInt2(Eval(.txtSpacing.Text).Real)
			End If
		End With
	End Sub

	Private Sub PopupMenuNonlinearLS_Click(sender As Object, e As EventArgs) Handles PopupMenuNonlinearLS.Click

		Dim bNLS, bNLS2 As Boolean

		On Error GoTo PopupMenuNonlinearLSError

		' When GetDataFromClipboard returns True, the fit is not started.
		If GetDataFromClipboard("非線形最小二乗", 0, "nonlinearls") = True Then Exit Sub

		' Static locals keep the last dialog settings between clicks on the same form instance, so
		' the dialog reopens with the previous entries.
		Static sLastFunc As String
		Static sLastNumParam As String
		Static sLastParam(9) As String
		Static sLastResult As String
		Static sFitFunc As String
		Dim nUse, i As Integer
		Dim strBuf As String

		With frmLeastSq

			'---TabDataにデータを設定
			.SetData(c_DataCount, c_DataX(0), c_DataY(0))

			'---2つのデータセットのときは，前回の関数が
			'①NLS|Y=...~20|...|P1|...|P20~|...
			'②NLS|Y=...~20|...|P1|...|P20~|...
			'という形で定義されている
			strBuf = txtYFunc.Text
			' "NLS2|" fills the parameter boxes from index 0, while "NLS|" starts at index 1; NLS2
			' is checked first.
			If Microsoft.VisualBasic.Left(strBuf, 5) = "NLS2|" Then
				strBuf = Mid(strBuf, 6)
				bNLS2 = True
			ElseIf Microsoft.VisualBasic.Left(strBuf, 4) = "NLS|" Then
				strBuf = Mid(strBuf, 5)
				bNLS = True
			End If
			' Example: the tail "(y-ydata)^2|2|1|5" gives txtResult "(y-ydata)^2", txtNumParam
			' "2", and parameters "1" and "5". The last field is everything after the final bar.
			If bNLS Or bNLS2 Then
				'---関数の復元
				i = InStr(strBuf, "|")
				If i > 0 Then
					'---フィッティング関数
					.txtResult.Text = Microsoft.VisualBasic.Left(strBuf, i - 1)
					strBuf = Mid(strBuf, i + 1)
					i = InStr(strBuf, "|")
					If i > 0 Then
						'---パラメータ数
						.txtNumParam.Text = Microsoft.VisualBasic.Left(strBuf, i - 1)
						strBuf = Mid(strBuf, i + 1)
						If bNLS Then
							nUse = 1
						Else
							nUse = 0
						End If
						Do
							i = InStr(strBuf, "|")
							If i = 0 Then
								'---残りすべて
								.txtParamInit(nUse).Text = strBuf
								Exit Do
							Else
								.txtParamInit(nUse).Text = Microsoft.VisualBasic.Left(strBuf, i - 1)
								strBuf = Mid(strBuf, i + 1)
							End If
							nUse = nUse + 1
						Loop
					End If
					'---フィッティング対象関数
					.txtFunction.Text = txtXFunc.Text
				End If
				' Tag is "FIT" when the settings came from an earlier fit stored in the figure and
				' "" when they come from the static defaults.
				.cmdFit.Tag = "FIT"
			ElseIf Microsoft.VisualBasic.Left(strBuf, 4) = "NLS:" Then
				strBuf = Mid(strBuf, 5)
				i = InStr(strBuf, ":")
				If i > 0 Then
					'---フィッティング関数
					.txtResult.Text = Microsoft.VisualBasic.Left(strBuf, i - 1)
					strBuf = Mid(strBuf, i + 1)
					i = InStr(strBuf, ":")
					If i > 0 Then
						'---パラメータ数
						.txtNumParam.Text = Microsoft.VisualBasic.Left(strBuf, i - 1)
						strBuf = Mid(strBuf, i + 1)
						nUse = 0
						Do
							i = InStr(strBuf, ":")
							If i = 0 Then
								'---残りすべて
								.txtParamInit(nUse).Text = strBuf
								Exit Do
							Else
								.txtParamInit(nUse).Text = Microsoft.VisualBasic.Left(strBuf, i - 1)
								strBuf = Mid(strBuf, i + 1)
							End If
							nUse = nUse + 1
						Loop
					End If
					'---フィッティング対象関数
					.txtFunction.Text = txtXFunc.Text
				End If
				.cmdFit.Tag = "FIT"
			Else
				'前回NLS指定でない場合
				If Len(sLastFunc) = 0 Then
					sLastFunc = "y = P1/(1+exp(P2*(x-P3)))+P4" ' Function
					sLastNumParam = "4" 'Number of Parameters
					sLastParam(0) = "100" 'Parameter 1
					sLastParam(1) = "0.1" 'Parameter 2
					sLastParam(2) = "50"  'Parameter 3
					sLastParam(3) = "0,20" ' Parameter 4
					sLastResult = "(y-ydata)^2" ' Result
				End If
				'---設定されているときは，それを変数から設定する
				.txtFunction.Text = sLastFunc 'Function
				.txtNumParam.Text = sLastNumParam 'Number of Parameters
				For i = 0 To 9
					.txtParamInit(i).Text = sLastParam(i) 'Parameters
				Next
				.txtResult.Text = sLastResult
				.cmdFit.Tag = ""
			End If

			'---初期値の設定
			For i = 0 To 9
				.txtParamResult(i).Text = ""
			Next
			.ProgressBar1.Value = 0
			' Axis limits are evaluated and shown as Single values in the dialog.
			.txtMinX.Text = CStr(CSng(Eval(txtLimX1.Text).Real))
			.txtMaxX.Text = CStr(CSng(Eval(txtLimX2.Text).Real))
			.txtMinY.Text = CStr(CSng(Eval(txtLimY1.Text).Real))
			.txtMaxY.Text = CStr(CSng(Eval(txtLimY2.Text).Real))
			.TestXValue = c_MinX

			.Tag = ""

			' AlphaHide is switched on before the modal dialog and off after it, and the dialog's
			' data is released right away.
			AlphaHide(Handle.ToInt32, True)
			.ShowDialog(Me)
			AlphaHide(Handle.ToInt32, False)
			.ClearData()

			'---キャンセルの場合
			If .DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub

			' Lets pending window messages run before the form fields are rewritten.
			System.Windows.Forms.Application.DoEvents()

			'---関数名を保存する
			sLastFunc = .txtFunction.Text
			sLastNumParam = .txtNumParam.Text
			For i = 0 To 9
				sLastParam(i) = .txtParamInit(i).Text
			Next
			sLastResult = .txtResult.Text

			' Number of fitted parameters; it bounds both the encoded parameter list and the loop
			' text.
			nUse = CInt2(Eval(.txtNumParam.Text).Real)
			'---本計算
			sFitFunc = .txtFunction.Text
			txtXFunc.Text = sFitFunc

			' Stored with the "NLS2|" prefix, so the next opening takes the first branch above and
			' restores these values.
			strBuf = "NLS2|" & Trim(.txtResult.Text) & "|" & Trim(.txtNumParam.Text)
			For i = 0 To nUse - 1
				strBuf = strBuf & "|" & .txtParamInit(i).Text
			Next
			txtYFunc.Text = strBuf

			txtMin.Text = CStr(CSng(c_MinX))
			txtMax.Text = CStr(CSng(c_MaxX))
			' A point count of 2 or less is replaced by 200 so the fitted curve is drawn smoothly.
			If Eval(txtPoints.Text).Real <= 2 Then
				txtPoints.Text = "200"
			End If

			'---ループ文
			strBuf = "{"
			For i = 1 To nUse
				strBuf = strBuf & "P" & CStr(i) & "=" & CStr(CSng(.FitValue(i)))
				If i < nUse Then
					strBuf = strBuf & ":"
				End If
			Next
			strBuf = strBuf & "}"
			txtLoop.Text = strBuf

			Dim pr As String
			strBuf = "【非線形最小二乗(Downhill Simplex法)】" & vbNewLine
			For i = 1 To nUse
				pr = "P" & CStr(i)
				' A separator is appended to both the list and the name, so "P1" does not match
				' inside "P10".
				If InStr(frmLeastSq.ParamNotUsed & "、", pr & "、") > 0 Then
					strBuf = strBuf & pr & " = not used" & vbNewLine
				Else
					strBuf = strBuf & pr & " = " & CSng(.FitValue(i)) & vbNewLine
				End If
			Next
			strBuf = strBuf & "評価関数の値 = " & CStr(CSng(.FitValue(0))) & vbNewLine & "r2 = " & CStr(CSng(RSquare())) & vbNewLine & RSquareHelp()
		End With
		txtComment.Text = strBuf
		VarClear()

		Exit Sub

' On error the cursor is reset and the comment and loop text are cleared, so no partial fit result
' remains.
PopupMenuNonlinearLSError:

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		txtComment.Text = Nothing
		txtLoop.Text = Nothing
		VarClear()
		GMsgBox(Err.Description, MsgBoxStyle.Exclamation, "")

	End Sub

	''' <summary>
	''' Wraps GetDataFromClipboard1 between StartCheckNumeric and EndCheckNumeric and returns its
	''' result unchanged.
	''' </summary>
	Private Function GetDataFromClipboard(Msg As String, nMode As Integer, sHelp As String) As Boolean

		StartCheckNumeric()
		GetDataFromClipboard = GetDataFromClipboard1(Msg, nMode, sHelp)
		EndCheckNumeric()

	End Function
End Class
