' Fits the constants P1 to P10 of a typed formula Y=F(X) to a set of X/Y points by minimising a
' typed error expression summed over the points with a downhill simplex search, and plots the
' points and curves in a picture box. A caller passes the points through SetData; the user sets
' the function, error expression and initial values, or loads them from the FitFunctions menu
' list; cmdFit then runs DoFit, whose results are read through FitValue or the result boxes. Every
' formula step uses the shared evaluator in the same order: VarClear, then bind X, YDATA and the P
' constants to local Doubles with NumShared or fix values with NumSet, then call Eval repeatedly,
' then VarClear again. Drawing goes into bmpSample, which picSample_Paint copies to the screen.
' The function list is saved to the user's settings on closing and read back on loading.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text
Public Class frmLeastSq
	Inherits System.Windows.Forms.Form
	'Downhill Simplex法

	'X座標が cx(0)からcx(cn-1), Y座標がcy(0)からcy(cn-1)の
	'cn個のデータに対し、 Y=f(X)が最小二乗の意味で最も良く適合
	'するようにこの関数の定数を定める。
	'関数は、 Y=F(X) の形式で、定数はP1 から P10の文字で表す。

	Public Centered As Boolean
	''' <summary>
	''' X values at which CheckFunc test-evaluates the function, so that a formula that fails at
	''' these points is rejected before fitting.
	''' </summary>
	Public TestXValue As Double
	Public TestXValue2 As Double

	''' <summary>
	''' Comma-joined names of the P constants that CheckFunc found unused in the last evaluation,
	''' for example "P2、P4"; empty when all are used.
	''' </summary>
	Public ParamNotUsed As String


	''' <summary>
	''' Data points copied in by SetData; cn holds their count, and all loops run from 0 to cn-1.
	''' </summary>
	Private cx() As Double
	Private cy() As Double
	''' <summary>
	''' Extremes and means of the data, computed once in SetData and exposed to formulas as YMIN,
	''' YMAX, YMEAN, XMIN, XMAX and XMEAN by NumSetAll.
	''' </summary>
	Private cy_min As Double
	Private cy_max As Double
	Private cy_mean As Double
	Private cx_min As Double
	Private cx_max As Double
	Private cx_mean As Double

	''' <summary>
	''' Result of the last fit: element 0 holds the lowest error sum found, and elements 1 to n hold
	''' P1 to Pn at that vertex.
	''' </summary>
	Private p_fit() As Double
	Private cn As Integer
	''' <summary>
	''' Combined string evaluated per point by FuncSS, built as "Y=&lt;function&gt;:&lt;error
	''' expression&gt;" so that one Eval both sets Y and yields the error term.
	''' </summary>
	Private nls_Function As String
	''' <summary>
	''' True when the function text assigns the variable Y, in which case SafeGetY and
	''' cmdMinMaxInitial read Y back instead of using the expression value.
	''' </summary>
	Private bYUsed As Boolean
	''' <summary>
	''' Set only when DoFit finishes its iteration loop without aborting; DrawGraph uses it to
	''' choose its error message.
	''' </summary>
	Private bFitted As Boolean
	''' <summary>
	''' Raised by SetData so that the next Activated event draws the new points once onto the fresh
	''' bitmap.
	''' </summary>
	Private bShowData As Boolean
	''' <summary>
	''' Off-screen drawing surface for data points and curves; replacing it with a blank bitmap is
	''' how the graph is cleared.
	''' </summary>
	Private bmpSample As Bitmap

	''' <summary>
	''' Stays False while InitializeComponent runs, so txtNumParam_SpinTextChanged ignores events
	''' raised during construction.
	''' </summary>
	Private bLoaded As Boolean

	''' <summary>
	''' True when the function and error text match the built-in sigmoid form exactly; FuncSS then
	''' adds midpoint terms and an end-level penalty.
	''' </summary>
	Private bSigmoid2 As Boolean

	''' <summary>
	''' Menu index of the error-curve item, which UpdateFunctionList records; DoFit enables that
	''' item and the two after it.
	''' </summary>
	Private nIndexErrorCurve As Integer

	''' <summary>
	''' Entries of the form "name|function|error expression|count|init1|...|initN"; for example
	''' "name|P1+P2*X|(y-ydata)^2|2|0|1" declares two constants with starting values 0 and 1.
	''' </summary>
	Private FitFunctions As New Collection

	''' <summary>
	''' Copies nBytes raw bytes; SetData passes the first array elements ByRef so that whole Double
	''' arrays are block-copied.
	''' </summary>
	Private Declare Sub RtlMoveMemory Lib "kernel32" (ByRef lpDest As Double, ByRef lpSrc As Double, ByVal nBytes As Integer)

	''' <summary>
	''' Index 0 returns the error sum of the best vertex, and 1 to n return the fitted constants;
	''' valid only after DoFit has sized p_fit.
	''' </summary>
	Public Function FitValue(ByVal nIndex As Integer) As Double
		FitValue = p_fit(nIndex)
	End Function

	''' <summary>
	''' lpXData and lpYData must be the first elements of arrays holding at least n Doubles, since
	''' 8*n bytes are copied from each; with n below 2 the call does nothing and earlier data stays.
	''' </summary>
	Public Sub SetData(ByVal n As Integer, ByRef lpXData As Double, ByRef lpYData As Double)

		If n >= 2 Then
			cn = n
			ReDim cx(n - 1)
			ReDim cy(n - 1)
			RtlMoveMemory(cx(0), lpXData, 8 * n)
			RtlMoveMemory(cy(0), lpYData, 8 * n)

			' One pass finds min, max and mean of both axes; for X = {1, 3, 2} it gives min 1, max
			' 3 and mean 6/3 = 2.
			Dim i As Integer
			cy_min = cy(0)
			cy_max = cy(0)
			cy_mean = cy(0)
			cx_min = cx(0)
			cx_max = cx(0)
			cx_mean = cx(0)
			For i = 1 To cn - 1
				If cy(i) > cy_max Then
					cy_max = cy(i)
				End If
				If cy(i) < cy_min Then
					cy_min = cy(i)
				End If
				cy_mean = cy_mean + cy(i)
				If cx(i) > cx_max Then
					cx_max = cx(i)
				End If
				If cx(i) < cx_min Then
					cx_min = cx(i)
				End If
				cx_mean = cx_mean + cx(i)
			Next i
			cy_mean = cy_mean / cn
			cx_mean = cx_mean / cn


			' The points are not drawn here; a blank bitmap is prepared, and the Activated handler
			' draws onto it once bShowData is set.
			bShowData = True
			bmpSample = New Bitmap(picSample.ClientSize.Width, picSample.ClientSize.Height)
			Using g As Graphics = Graphics.FromImage(bmpSample)
				g.Clear(Color.White)
			End Using
		End If
	End Sub

	''' <summary>
	''' Resets the data and its statistics; when cn is already 0 nothing changes.
	''' </summary>
	Public Sub ClearData()
		If cn > 0 Then
			cn = 0
			cx = Nothing
			cy = Nothing
			cx_min = 0
			cx_max = 0
			cx_mean = 0
			cy_min = 0
			cy_max = 0
			cy_mean = 0
		End If
	End Sub


	''' <summary>
	''' Returns True when the function is unusable or the user cancels, so callers stop on True;
	''' False means the fit may proceed.
	''' </summary>
	Private Function CheckFunc() As Boolean
		Dim st, t As String
		Dim i As Integer
		Dim X_exists As Boolean
		Dim j, k As Integer

		'関数のチェック 
		'(必須)Datax値を表す変数x
		st = VB.UCase(txtFunction.Text)
		' Searches each uppercase X for one that stands alone: preceded by the start of text, an
		' operator, "(", "=" or a space, and followed by the end, an operator, ")", "=" or a
		' space. In "EXP(X)" the X inside EXP is skipped and the one in parentheses counts, while
		' "XMIN+P1" has no standalone X.
		Do
			i = InStr(i + 1, st, "X")
			If i = 0 Then
				Exit Do 'Xがなかった
			ElseIf i = 1 Then
				t = Mid(st, 2, 1)
				If Len(t) > 0 Then
					If InStr("+-*/^= ", t) > 0 Then X_exists = True : Exit Do
				Else
					X_exists = True : Exit Do
				End If
			Else
				t = Mid(st, i - 1, 1)
				If InStr("+-*/^(= ", t) > 0 Then
					t = Mid(st, i + 1, 1)
					If Len(t) > 0 Then
						If InStr("+-*/^)= ", t) > 0 Then X_exists = True : Exit Do
					Else
						X_exists = True : Exit Do
					End If
				End If
			End If
		Loop
		If Not X_exists Then
			GMsgBox("関数の中で変数Xが使われていません。", MsgBoxStyle.OkOnly) : CheckFunc = True : Exit Function
		End If

		' Both test points must evaluate without an evaluator error; X is set by value here
		' because no variable is bound yet.
		Call VarClear()
		NumSet("X", TestXValue)
		Eval(txtFunction.Text)
		If EvalError() <> 0 Then
			CheckFunc = True : Exit Function
		End If
		NumSet("X", TestXValue2)
		Eval(txtFunction.Text)
		If EvalError() <> 0 Then
			CheckFunc = True : Exit Function
		End If

		'未知数が関数の中で使われていない場合
		ParamNotUsed = ""
		' Each of P1..Pn that IsVarUsed reports as unused after the evaluations above is listed,
		' and the user may still go on, for example when the constant appears only inside an if
		' function.
		j = CInt2(Eval(txtNumParam.Text).Real)
		For i = 1 To j
			k = IsVarUsed("P" & i)
			If k = 0 Then
				If Len(ParamNotUsed) = 0 Then
					ParamNotUsed = "P" & i
				Else
					ParamNotUsed = ParamNotUsed & "、P" & i
				End If
			End If
		Next i
		If Len(ParamNotUsed) > 0 Then
			If GMsgBox("未知係数" & ParamNotUsed & "は式の中で使われていません。" _
				& "<br>" & "そのまま実行するときは<blue>[OK]</col>を選択してください。" _
				& vbCrLf & "<br 2>" & "if関数中で未知係数を使っているときはそのまま実行してください。" _
				, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
				CheckFunc = True : Exit Function
			End If
		End If

		' Whether Y was assigned is taken from this same evaluation state before the variables are
		' cleared.
		bYUsed = (IsVarUsed("Y") <> 0)
		Call VarClear()
	End Function

	''' <summary>
	''' Clears the graph by replacing the bitmap with a blank one.
	''' </summary>
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		bmpSample = New Bitmap(picSample.ClientSize.Width, picSample.ClientSize.Height)
		Using g As Graphics = Graphics.FromImage(bmpSample)
			g.Clear(Color.White)
		End Using
		picSample.Refresh()
	End Sub

	Private Sub cmdData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdData.Click
		DrawDataPoints()
		picSample.Refresh()
	End Sub

	''' <summary>
	''' Fixes the data statistics, first and last values and the point count N as evaluator
	''' variables; cx and cy must hold data, since element 0 is read directly.
	''' </summary>
	Private Sub NumSetAll()
		NumSet("YMIN", cy_min)
		NumSet("YMAX", cy_max)
		NumSet("YMEAN", cy_mean)
		NumSet("YFIRST", cy(0))
		NumSet("YLAST", cy(cn - 1))

		NumSet("XMIN", cx_min)
		NumSet("XMAX", cx_max)
		NumSet("XMEAN", cx_mean)
		NumSet("XFIRST", cx(0))
		NumSet("XLAST", cx(cn - 1))

		NumSet("N", cn)
	End Sub

	''' <summary>
	''' Runs the Nelder–Mead style simplex search. Each of the n+1 columns of p is a vertex, with
	''' P1..Pn in rows 1..n and that vertex's error sum in row 0.
	''' </summary>
	Private Sub DoFit()
		Dim i, j, m, nParamCount As Integer
		Dim subX, subY As Double
		Dim Param As String
		Dim bAbort As Boolean

		ProgressBar1.Maximum = 1000
		Dim nMaxFit As Integer = ProgressBar1.Maximum
		Dim nCountFit As Integer

		bFitted = False

		' CancelButton is cleared during the run so Escape does not close the dialog; the loop
		' polls that key itself to abort.
		If CheckFunc() Then Exit Sub

		cmdFit.Enabled = False
		CancelButton = Nothing

		nParamCount = CInt2(Eval(txtNumParam.Text).Real)

		' X and YDATA are bound to subX and subY, so FuncSS moves through the points by assigning
		' only these two variables.
		Call VarClear()
		NumShared("X", subX)
		NumShared("YDATA", subY)
		Call NumSetAll()

		ReDim p_fit(nParamCount)

		Dim p0(nParamCount), q(nParamCount) As Double
		Dim IsLimited(nParamCount) As Boolean

		' An initial value "a, b" means a start of a with a search width of b; for "0, 20" the
		' extra vertices start between -20 and 20. A checked Fix box forces the width to 0.
		For i = 1 To nParamCount
			Param = txtParamInit(i - 1).Text
			If Len(GetSecondParam(Param)) > 0 Then
				p0(i) = Eval(GetFirstParam(Param)).Real
				q(i) = Eval(GetSecondParam(Param)).Real
				IsLimited(i) = True
			Else
				p0(i) = Eval(Param).Real
			End If

			If chkFix(i - 1).Checked Then
				q(i) = 0
				IsLimited(i) = True
			End If
		Next i

		Dim sResult As String = txtResult.Text

		nls_Function = RemoveSpace(txtFunction.Text)
		If VB.UCase(VB.Left(nls_Function, 2)) <> "Y=" Then
			nls_Function = "Y=" & nls_Function
		End If

		' Only this exact function and error text switch on the sigmoid mode; the error expression
		' is then replaced by plain (y-ydata)^2 and FuncSS adds its own extra terms.
		bSigmoid2 = VB.UCase(nls_Function) = "Y=P1/(1+EXP(P2*(X-P3)))+P4" And VB.UCase(sResult) = "(Y-YDATA)^2 /R"

		If bSigmoid2 Then
			nls_Function = nls_Function & ":(y-ydata)^2"
		Else
			nls_Function = nls_Function & ":" & RemoveSpace(sResult)
		End If

		'初期値を全て算定
		Dim p(nParamCount, nParamCount + 1), f(nParamCount), y(nParamCount) As Double
		' Each Pi is bound to f(i), so whatever is placed in f(1..n) before a FuncSS call is the
		' parameter set being scored.
		For i = 1 To nParamCount
			NumShared("P" & CStr(i), f(i))
		Next i

		For i = 1 To nParamCount
			f(i) = p0(i)
		Next i
		' A single trial evaluation at the first point stops the fit early if the combined
		' function and error string cannot be evaluated.
		subX = cx(0)
		subY = cy(0)
		Eval(nls_Function)
		If EvalError() <> 0 Then
			VarClear()
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			CancelButton = cmdCancel
			cmdFit.Enabled = True : cmdFit.Focus() : Exit Sub
		End If
		For i = 1 To nParamCount
			p(i, 1) = p0(i)
		Next i

		' The other vertices scatter around the start: a width-limited constant moves by up to ±q;
		' a nonzero free one is scaled by 0.8 to 1.2 (10 gives 8 to 12); a zero one lies in -1 to
		' 1. With q = 0 every vertex shares the value, and since each later vertex is an affine
		' mix of existing ones, that constant stays fixed.
		For j = 2 To nParamCount + 1
			For i = 1 To nParamCount
				If IsLimited(i) Then
					p(i, j) = p0(i) + (2 * Rnd() - 1) * q(i)
				Else
					If p0(i) <> 0 Then
						p(i, j) = p0(i) * (0.8 + 0.4 * Rnd())
					Else
						p(i, j) = 2 * (Rnd() - 0.5)
					End If
				End If
			Next i
		Next j
		For j = 1 To nParamCount + 1
			For i = 1 To nParamCount
				f(i) = p(i, j)
			Next i
			p(0, j) = FuncSS(subX, subY, f)
		Next

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		' At most 1000 iterations, one progress step each; the loop also stops on an evaluator
		' error, on Escape, or when best and worst vertex errors are equal.
		For nCountFit = 1 To nMaxFit
			ProgressBar1.Value = nCountFit
			If EvalError() <> 0 Then bAbort = True : Exit For
			Dim jlow, jhigh As Integer
			jlow = 1 : jhigh = 1
			For j = 2 To nParamCount + 1
				If p(0, j) < p(0, jlow) Then
					jlow = j
				End If
				If p(0, j) > p(0, jhigh) Then
					jhigh = j
				End If
			Next j
			If p(0, jlow) = p(0, jhigh) Then
				Exit For
			End If
			' Second-worst vertex: the largest error among all but the worst. For errors 5, 3, 9
			' it gives jlow = 2, jhigh = 3, jnext = 1.
			Dim jnext As Integer
			jnext = jlow
			For j = 1 To nParamCount + 1
				If j <> jhigh Then
					If p(0, j) > p(0, jnext) Then
						jnext = j
					End If
				End If
			Next j

			' Centroid of all vertices except the worst, divided by n because exactly n of the n+1
			' vertices are summed.
			Dim sum As Double
			For i = 1 To nParamCount
				sum = 0
				For j = 1 To nParamCount + 1
					If j <> jhigh Then
						sum = sum + p(i, j)
					End If
				Next j
				y(i) = sum / nParamCount
			Next i

			' Reflects the worst vertex through the centroid: 2*centroid - worst.
			For i = 1 To nParamCount
				f(i) = y(i) + 1 * (y(i) - p(i, jhigh))
			Next i

			f(0) = FuncSS(subX, subY, f)
			If f(0) < p(0, jnext) Then

				' The copy starts at index 0, so the error stored in f(0) moves with the vertex.
				For m = 0 To nParamCount
					p(m, jhigh) = f(m)
				Next m

				' After a new best, the expansion point centroid + 2*(reflected - centroid) =
				' 3*centroid - 2*worst replaces the reflected vertex only if its error is lower
				' than the reflected one now held at jhigh.
				If f(0) < p(0, jlow) Then
					For i = 1 To nParamCount
						f(i) = y(i) + 2 * (f(i) - y(i))
					Next i
					f(0) = FuncSS(subX, subY, f)
					If f(0) < p(0, jhigh) Then
						For m = 0 To nParamCount
							p(m, jhigh) = f(m)
						Next m
					End If
				End If
			Else

				' When reflection fails to beat the second worst, the search tries a point 20% of
				' the way from the worst vertex toward the centroid.
				For i = 1 To nParamCount
					f(i) = p(i, jhigh) + 0.2 * (y(i) - p(i, jhigh))
				Next i
				f(0) = FuncSS(subX, subY, f)
				If f(0) < p(0, jnext) Then
					For m = 0 To nParamCount
						p(m, jhigh) = f(m)
					Next m
				Else
					' If contraction also fails, every vertex moves 20% toward the best one and is
					' rescored; the best vertex itself stays where it is.
					For j = 1 To nParamCount + 1
						For i = 1 To nParamCount
							p(i, j) = p(i, j) + 0.2 * (p(i, jlow) - p(i, j))
						Next i
						For i = 1 To nParamCount
							f(i) = p(i, j)
						Next i
						p(0, j) = FuncSS(subX, subY, f)
					Next j
				End If
			End If

			' Lets the form repaint and the progress bar update between iterations.
			Application.DoEvents()
			If GetAsyncKeyState(27) < 0 Then bAbort = True : Exit For
		Next nCountFit
		' After an abort the best vertex so far is still reported, but bFitted stays False.
		If Not bAbort Then
			bFitted = True
			ProgressBar1.Value = ProgressBar1.Maximum
		End If

		Dim ilowest As Integer
		ilowest = 1
		For j = 2 To nParamCount + 1
			If p(0, j) < p(0, ilowest) Then
				ilowest = j
			End If
		Next j
		For i = 1 To nParamCount
			f(i) = p(i, ilowest)
			p_fit(i) = p(i, ilowest)
		Next i
		p_fit(0) = p(0, ilowest)

		' Results are shown rounded to Single precision, while p_fit keeps full Double values.
		For i = 0 To nParamCount - 1
			txtParamResult(i).Text = CStr(CSng(p_fit(i + 1)))
		Next i


		bmpSample = New Bitmap(picSample.ClientSize.Width, picSample.ClientSize.Height)
		Using g As Graphics = Graphics.FromImage(bmpSample)
			g.Clear(Color.White)
		End Using
		DrawGraph(True)

		Call VarClear()

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

		' The "FIT" tag lets cmdOK close the dialog and makes UpdateFunctionList enable the result
		' menu items.
		cmdFit.Tag = "FIT"
		MenuLeastSq.Items(nIndexErrorCurve).Enabled = True
		MenuLeastSq.Items(nIndexErrorCurve + 1).Enabled = True
		MenuLeastSq.Items(nIndexErrorCurve + 2).Enabled = True

		picSample.Refresh()

		CancelButton = cmdCancel
		cmdFit.Enabled = True : cmdFit.Focus()

		If chkCopy.Checked Then
			CopyParams()
		End If
		cmdOK.Focus()
	End Sub

	''' <summary>
	''' Any exception escaping DoFit is reported with its description, and the state DoFit changed
	''' at its start (variables, cursor, CancelButton, Fit button) is restored.
	''' </summary>
	Private Sub cmdFit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFit.Click

		Try
			DoFit()

		Catch ex As Exception
			'ｴﾗｰが発生したとき
			Call VarClear()
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			GMsgBox(Err.Description, MsgBoxStyle.Exclamation)
			CancelButton = cmdCancel
			cmdFit.Enabled = True : cmdFit.Focus() : Exit Sub
		End Try


	End Sub

	''' <summary>
	''' Sums the evaluated error expression over all points, writing each point into the ByRef
	''' DataX/DataY, which are the bound X and YDATA variables. The current constants come from the
	''' P bindings, and p itself is read only for the sigmoid penalty.
	''' </summary>
	Private Function FuncSS(ByRef DataX As Double, ByRef DataY As Double, ByRef p As Double()) As Double
		'引数 DataX は、データ点のX座標値
		'      DataY-----------Y座標値

		Dim sum As Double
		Dim i As Integer

		Try
			For i = 0 To cn - 1
				DataX = cx(i)
				DataY = cy(i)
				sum = sum + Eval(nls_Function).Real
			Next i

			' Sigmoid mode adds half-weighted errors at the midpoints between neighbouring points,
			' plus a penalty for the curve's plateaus P1+P4 and P4 missing ymax and ymin. With
			' ymax 10, ymin 0, P1 10 and P4 0 the penalty is 0.
			If bSigmoid2 Then
				For i = 0 To cn - 2
					DataX = 0.5 * (cx(i) + cx(i + 1))
					DataY = 0.5 * (cy(i) + cy(i + 1))
					sum = sum + 0.5 * Eval(nls_Function).Real
				Next i

				sum = sum + 0.5 * ((p(1) + p(4) - cy_max) ^ 2 + (p(4) - cy_min) ^ 2)
			End If


			FuncSS = sum
			Exit Function

		Catch ex As Exception
		End Try

		'exceptionになったとき
		FuncSS = 1.0E+33

	End Function

	''' <summary>
	''' Plots each data point as a filled circle of 6 pixels diameter centred on its mapped
	''' position; bDoNotClear keeps the caller's evaluator variables intact.
	''' </summary>
	Private Sub DrawDataPoints(Optional ByVal bDoNotClear As Boolean = False)
		If Not bDoNotClear Then VarClear()

		Dim kx, ky As Double

		If Not CheckScale(kx, ky) Then Exit Sub

		Dim i As Integer
		Dim Rx, Ry As Single
		Dim minX, maxX, minY, maxY As Double
		Dim bx_log As Boolean = chkLogX.Checked
		Dim by_log As Boolean = chkLogY.Checked

		If Not bmpSample Is Nothing Then
			minX = CSng(Eval(txtMinX.Text).Real)
			maxX = CSng(Eval(txtMaxX.Text).Real)
			minY = CSng(Eval(txtMinY.Text).Real)
			maxY = CSng(Eval(txtMaxY.Text).Real)
			Using g As Graphics = Graphics.FromImage(bmpSample)
				g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

				For i = 0 To cn - 1
					If bx_log Then
						Rx = kx * (Math.Log10(cx(i)) - Math.Log10(minX))
					Else
						Rx = kx * (cx(i) - minX)
					End If
					If by_log Then
						Ry = ky * (Math.Log10(cy(i)) - Math.Log10(maxY))
					Else
						Ry = ky * (cy(i) - maxY)
					End If
					g.FillEllipse(Brushes.Black, CInt2(Rx) - 3, CInt2(Ry) - 3, 6, 6)
					g.DrawEllipse(Pens.Black, CInt2(Rx) - 3, CInt2(Ry) - 3, 6, 6)
				Next i
			End Using
		End If

	End Sub

	''' <summary>
	''' Reads the axis boxes and returns pixels per unit in kx and ky, or False after a message.
	''' Equal limits are tested as Single, so values equal to Single precision count as equal. ky is
	''' negative so that maxY maps to the top edge: height 100 with a Y range of 0 to 50 gives ky =
	''' -2, and y = 10 lands at -2*(10-50) = 80 pixels from the top.
	''' </summary>
	Private Function CheckScale(ByRef kx As Double, ByRef ky As Double) As Boolean
		Dim minX, maxX, minY, maxY As Double
		minX = Eval(txtMinX.Text).Real
		maxX = Eval(txtMaxX.Text).Real
		minY = Eval(txtMinY.Text).Real
		maxY = Eval(txtMaxY.Text).Real

		If CSng(minX) = CSng(maxX) Then
			GMsgBox("X座標軸が正しく設定されていません。", MsgBoxStyle.Information)
			txtMinX.Focus()
			Exit Function
		End If
		If CSng(minY) = CSng(maxY) Then
			GMsgBox("Y座標軸が正しく設定されていません。", MsgBoxStyle.Information)
			txtMinY.Focus()
			Exit Function
		End If

		If chkLogX.Checked Then
			If minX <= 0# Or maxX <= 0# Then
				GMsgBox("対数軸ではX軸の目盛りに0以下の値は設定できません。", MsgBoxStyle.Information)
				txtMinX.Focus()
				Exit Function
			End If
			kx = bmpSample.Width / (Math.Log10(maxX) - Math.Log10(minX))
		Else
			kx = bmpSample.Width / (maxX - minX)
		End If
		If chkLogY.Checked Then
			If minY <= 0# Or maxY <= 0# Then
				GMsgBox("対数軸ではY軸の目盛りに0以下の値は設定できません。", MsgBoxStyle.Information)
				txtMinY.Focus()
				Exit Function
			End If
			ky = bmpSample.Height / (Math.Log10(minY) - Math.Log10(maxY))
		Else
			ky = bmpSample.Height / (minY - maxY)
		End If
		CheckScale = True
	End Function

	''' <summary>
	''' Samples the function at steps of one hundredth of the X range and draws it in blue with the
	''' initial constants; when bDrawFitted is set, it also draws the data and a second curve with
	''' p_fit. An error on the first attempt jumps to ModifyRange, which retries once with bModify
	''' set so that sampling spans the data's X range instead of the axis range.
	''' </summary>
	Private Sub DrawGraph(ByVal bDrawFitted As Boolean, Optional ByVal bModify As Boolean = False)
		Dim subX As Double

		VarClear()
		On Error GoTo ModifyRange

		Dim kx, ky As Double

		If Not CheckScale(kx, ky) Then Exit Sub

		Dim i As Integer
		Dim satY As Double
		Dim logX As Double
		Dim bx_log As Boolean = chkLogX.Checked
		Dim by_log As Boolean = chkLogY.Checked

		Dim minX As Double = Eval(CType(Controls("txtMinX"), TextBox).Text).Real
		Dim maxX As Double = Eval(CType(Controls("txtMaxX"), TextBox).Text).Real

		Dim rMinX, rMaxX As Double
		If bModify Then
			rMinX = cx_min : rMaxX = cx_max
		Else
			rMinX = minX : rMaxX = maxX
		End If


		Dim minY As Double = Eval(CType(Controls("txtMinY"), TextBox).Text).Real
		Dim maxY As Double = Eval(CType(Controls("txtMaxY"), TextBox).Text).Real
		Dim func As String = CType(Controls("txtFunction"), TextBox).Text
		NumShared("X", subX)
		NumSetAll()

		Dim NumParam As Integer

		NumParam = CInt2(Eval(txtNumParam.Text).Real)

		' Only the part of each initial-value box before the comma is used as the constant's
		' value.
		For i = 0 To NumParam - 1
			NumSet("P" & CStr(i + 1), Eval(GetFirstParam(txtParamInit(i).Text)).Real)
		Next

		Dim PolyMake As New MfMake

		'X (Data)軸のX,Y(Screen)軸の範囲を特定し、
		Dim sampling_xmin, sampling_xmax, sampling_xstep As Double

		' On a log X axis the samples are evenly spaced in log10(X), so 1 to 1000 gives steps of
		' 0.03 in the exponent.
		If bx_log Then
			sampling_xstep = (Math.Log10(rMaxX) - Math.Log10(rMinX)) / 100#
			For logX = Math.Log10(rMinX) To Math.Log10(rMaxX) Step sampling_xstep
				subX = 10 ^ logX
				If SafeGetY(func, satY, bYUsed) Then
					PolyMake.AddData(CSng(subX), CSng(satY))
				End If
			Next logX
		Else
			sampling_xstep = (rMaxX - rMinX) / 100#
			For subX = rMinX To rMaxX Step sampling_xstep
				If SafeGetY(func, satY, bYUsed) Then
					PolyMake.AddData(CSng(subX), CSng(satY))
				End If
			Next subX
		End If
		' PolyMake(i) returns the sampled X and DataY(i) the sampled Y; the sampling_xmin/xmax
		' variables actually track the Y range of the initial curve.
		Dim PolyPoints((PolyMake.DataCount - 1)) As PointF
		sampling_xmin = PolyMake.DataY(0)
		sampling_xmax = PolyMake.DataY(0)
		For i = 0 To PolyMake.DataCount - 1
			If bx_log Then
				PolyPoints(i).X = kx * (Math.Log10(PolyMake(i)) - Math.Log10(minX))
			Else
				PolyPoints(i).X = kx * (PolyMake(i) - minX)
			End If

			If by_log Then
				PolyPoints(i).Y = ky * (Math.Log10(PolyMake.DataY(i)) - Math.Log10(maxY))
			Else
				PolyPoints(i).Y = ky * (PolyMake.DataY(i) - maxY)
			End If

			If PolyMake.DataY(i) < sampling_xmin Then
				sampling_xmin = PolyMake.DataY(i)
			End If
			If PolyMake.DataY(i) > sampling_xmax Then
				sampling_xmax = PolyMake.DataY(i)
			End If
		Next i
		Using g As Graphics = Graphics.FromImage(bmpSample)
			g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
			g.DrawLines(Pens.Blue, PolyPoints)
		End Using


		' Data points are drawn without VarClear so the X binding and the statistics stay valid
		' for the fitted curve.
		If bDrawFitted Then
			Call DrawDataPoints(True)

			For i = 1 To NumParam
				NumSet("P" & CStr(i), p_fit(i))
			Next i

			Dim msPen As Color = Color.Red
			' The fitted curve is red unless the colour option is on and an active object exists,
			' in which case that object's line colour is used.
			If chkAOColor.Checked Then
				If Not MfActive Is Nothing Then
					msPen = System.Drawing.ColorTranslator.FromOle(MfActive.LineColor)
				End If
			End If

			'最適化された関数の描画
			PolyMake.ClearData()

			If bx_log Then
				sampling_xstep = (Math.Log10(rMaxX) - Math.Log10(rMinX)) / 100#
				For logX = Math.Log10(rMinX) To Math.Log10(rMaxX) Step sampling_xstep
					subX = 10 ^ logX
					If SafeGetY(func, satY, bYUsed) Then
						PolyMake.AddData(CSng(subX), CSng(satY))
					End If
				Next logX
			Else
				sampling_xstep = (rMaxX - rMinX) / 100#
				For subX = rMinX To rMaxX Step sampling_xstep
					If SafeGetY(func, satY, bYUsed) Then
						PolyMake.AddData(CSng(subX), CSng(satY))
					End If
				Next subX
			End If
			ReDim PolyPoints((PolyMake.DataCount - 1))
			For i = 0 To PolyMake.DataCount - 1
				If bx_log Then
					PolyPoints(i).X = kx * (Math.Log10(PolyMake(i)) - Math.Log10(minX))
				Else
					PolyPoints(i).X = kx * (PolyMake(i) - minX)
				End If

				If by_log Then
					PolyPoints(i).Y = ky * (Math.Log10(PolyMake.DataY(i)) - Math.Log10(maxY))
				Else
					PolyPoints(i).Y = ky * (PolyMake.DataY(i) - maxY)
				End If
			Next i
			Using g As Graphics = Graphics.FromImage(bmpSample)
				g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
				g.DrawLines(New Pen(msPen), PolyPoints)
			End Using
		End If

		' The overlap test compares only the initial curve's Y range with the data's Y range.
		If sampling_xmin > cy_max Or sampling_xmax < cy_min Then
			GMsgBox("関数Yの初期範囲とデータYの範囲に重なりがありません。<BR>関数の初期値を変えたほうが良い近似が得られる場合があります。", MsgBoxStyle.Information)
		End If


		Call VarClear()

		Exit Sub
' Reached through On Error: in retry mode the message is shown; otherwise the drawing restarts
' once with the data's X range.
ModifyRange:
		If bModify Then
			Call VarClear()
			If bDrawFitted And bFitted Then
				GMsgBox(Err.Description & "<BR>フィッティングは完了しましたが、関数グラフの描画でエラーが発生しました。<BR>グラフのXの範囲を調節してみてください。", MsgBoxStyle.Exclamation)
			Else
				GMsgBox(Err.Description, MsgBoxStyle.Exclamation)
			End If

		Else

			'X軸のデータ範囲を自動変更
			DrawGraph(bDrawFitted, True)


		End If
	End Sub

	''' <summary>
	''' Samples the function with the initial constants across the X axis range and writes its
	''' lowest and highest Y into the Y axis boxes, clearing the graph if they change.
	''' </summary>
	Private Sub cmdMinMaxInitial_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMinMaxInitial.Click
		'関数グラフのY軸をX軸範囲における関数グラフの最小値と最大値に合わせる
		If CheckFunc() Then Exit Sub

		Dim i As Integer
		Dim minX, maxX, stepX As Double
		Dim func, index As String
		Dim subX As Double
		Dim minY, maxY, y As Single
		Call VarClear()
		minX = Eval(CType(Controls("txtMinX"), TextBox).Text).Real
		maxX = Eval(CType(Controls("txtMaxX"), TextBox).Text).Real
		stepX = (maxX - minX) / 100#
		If stepX = 0 Then
			GMsgBox("X座標軸が正しく設定されていません。", MsgBoxStyle.Information)
			txtMinX.Focus()
			Exit Sub
		End If
		func = CType(Controls("txtFunction"), TextBox).Text
		NumShared("X", subX)
		NumSetAll()

		For i = 0 To CInt2(Eval(txtNumParam.Text).Real) - 1
			index = GetFirstParam(txtParamInit(i).Text)
			NumSet("P" & CStr(i + 1), Eval(index).Real)
		Next
		' Sentinels make the first sampled value both the minimum and the maximum.
		minY = 1.0E+33 : maxY = -1.0E+33

		If bYUsed Then
			For subX = minX To maxX Step stepX
				Eval(func)
				y = CSng(NumGet("Y"))
				If y > maxY Then maxY = y
				If y < minY Then minY = y
			Next subX
		Else
			For subX = minX To maxX Step stepX
				y = CSng(Eval(func).Real)
				If y > maxY Then maxY = y
				If y < minY Then minY = y
			Next subX
		End If


		Dim bChange As Boolean

		If txtMinY.Text <> CStr(minY) Then
			bChange = True
		End If
		If txtMaxY.Text <> CStr(maxY) Then
			bChange = True
		End If

		If bChange Then
			bmpSample = New Bitmap(picSample.ClientSize.Width, picSample.ClientSize.Height)
			Using g As Graphics = Graphics.FromImage(bmpSample)
				g.Clear(Color.White)
			End Using
		End If

		txtMinY.Text = CStr(minY)
		txtMaxY.Text = CStr(maxY)

		Call VarClear()
	End Sub

	''' <summary>
	''' Before any fit the OK button only offers to run one and leaves the dialog open; after a fit
	''' it closes the dialog with OK.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error GoTo cmdOK_Click_Error
		If Len(cmdFit.Tag) = 0 Then
			If GMsgBox("フィッティングを実行します。", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
				cmdFit.PerformClick()
			End If

			Exit Sub
		Else
			DialogResult = System.Windows.Forms.DialogResult.OK
		End If
cmdOK_Click_Error:
	End Sub

	''' <summary>
	''' Sets all four axis boxes to the extremes of the data; with no data the sentinels 1E+33 and
	''' -1E+33 are written.
	''' </summary>
	Private Sub cmdMinMax_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMinMax.Click
		'データの範囲をグラフ範囲に適用する.
		Dim i As Integer
		Dim minY As Single
		Dim maxY As Single
		Dim minX As Single
		Dim maxX As Single
		minX = 1.0E+33 : maxX = -1.0E+33
		minY = 1.0E+33 : maxY = -1.0E+33
		For i = 0 To cn - 1
			If cx(i) < minX Then minX = cx(i)
			If cx(i) > maxX Then maxX = cx(i)
			If cy(i) < minY Then minY = cy(i)
			If cy(i) > maxY Then maxY = cy(i)
		Next i

		Dim bChange As Boolean

		If txtMinX.Text <> CStr(minX) Then
			bChange = True
		End If
		If txtMaxX.Text <> CStr(maxX) Then
			bChange = True
		End If
		If txtMinY.Text <> CStr(minY) Then
			bChange = True
		End If
		If txtMaxY.Text <> CStr(maxY) Then
			bChange = True
		End If

		If bChange Then
			bmpSample = New Bitmap(picSample.ClientSize.Width, picSample.ClientSize.Height)
			Using g As Graphics = Graphics.FromImage(bmpSample)
				g.Clear(Color.White)
			End Using
		End If
		txtMinX.Text = CStr(minX)
		txtMaxX.Text = CStr(maxX)
		txtMinY.Text = CStr(minY)
		txtMaxY.Text = CStr(maxY)
	End Sub

	''' <summary>
	''' Shows the curve for the initial constants without the data, after the function passes
	''' CheckFunc.
	''' </summary>
	Private Sub cmdInitial_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInitial.Click
		If CheckFunc() Then Exit Sub
		DrawGraph(False)
		picSample.Refresh()
	End Sub

	Private Sub txtFunction_BeginF2Edit(ByVal sender As XText, ByRef WindowTitle As String, ByRef Prompt As String) Handles txtFunction.BeginF2Edit
		WindowTitle = "関数 Y=F(X) の設定"
	End Sub

	Private Sub txtFunction_GotFocus(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtFunction.GotFocus

		lblHelp.Text = "近似する関数を y=f(x) の形で指定します。" & _
			"未知係数は P1, P2, P3, ... として入力してください。" & vbCr & _
			"初期値を用いた関数グラフがデータ点と著しく異なるときは、正しい近似結果は得られません。" & vbCrLf & _
			"[データ点の表示][関数初期値の表示]ボタンを実行して確認してください。"

	End Sub
	Private Sub txtParamInit_BeginF2Edit(ByVal sender As XText, ByRef WindowTitle As String, ByRef Prompt As String) Handles txtParamInit_0.BeginF2Edit, txtParamInit_1.BeginF2Edit, txtParamInit_2.BeginF2Edit, txtParamInit_3.BeginF2Edit, txtParamInit_4.BeginF2Edit, txtParamInit_5.BeginF2Edit, txtParamInit_6.BeginF2Edit, txtParamInit_7.BeginF2Edit, txtParamInit_8.BeginF2Edit, txtParamInit_9.BeginF2Edit
		Dim nIndex As Integer
		' The box index is the last character of the control name, which works because the boxes
		' are numbered 0 to 9.
		nIndex = CInt2(Val(VB.Right(sender.Name, 1)))
		Prompt = "係数 P" & CStr(nIndex + 1) & " の初期値を入力してください。"

	End Sub


	Private Sub txtParamInit_GotFocus(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtParamInit_0.GotFocus, txtParamInit_1.GotFocus, txtParamInit_2.GotFocus, txtParamInit_3.GotFocus, txtParamInit_4.GotFocus, txtParamInit_5.GotFocus, txtParamInit_6.GotFocus, txtParamInit_7.GotFocus, txtParamInit_8.GotFocus, txtParamInit_9.GotFocus

		Dim nIndex As Integer
		Dim vv As Object = eventSender
		nIndex = CInt2(VB.Right(CType(vv, Control).Name, 1))

		lblHelp.Text = "係数 P" & CStr(nIndex + 1) & " の初期値を指定します。" _
			& vbCrLf & "カンマで区切って探索開始幅を指定することもできます。" _
			& vbCrLf & "たとえば、「0, 20」を指定すると -20～20 の乱数を使って探索を開始します。" _
			& vbCrLf & "また、「50, 0」を指定すると係数の値を 50 に固定できます。"

	End Sub

	Private Sub txtParamResult_GotFocus(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtParamResult_0.GotFocus, txtParamResult_1.GotFocus, txtParamResult_2.GotFocus, txtParamResult_3.GotFocus, txtParamResult_4.GotFocus, txtParamResult_5.GotFocus, txtParamResult_6.GotFocus, txtParamResult_7.GotFocus, txtParamResult_8.GotFocus, txtParamResult_9.GotFocus
		Dim nIndex As Integer
		Dim vv As Object = eventSender
		nIndex = CInt2(VB.Right(CType(vv, Control).Name, 1))

		lblHelp.Text = "係数 P" & CStr(nIndex + 1) & " の近似結果を表示します。"

	End Sub

	Private Sub txtResult_BeginF2Edit(ByVal sender As XText, ByRef WindowTitle As String, ByRef Prompt As String) Handles txtResult.BeginF2Edit
		Prompt = "評価関数を入力してください。"
	End Sub

	Private Sub txtResult_GotFocus(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtResult.GotFocus
		lblHelp.Text = "関数の値を y、データの値を ydata として最小化する" & _
			"評価関数を指定します。" & _
			vbCrLf & "通常は (y-ydata)^2 です。" & _
			vbCrLf & "Yデータの最小値 ymin と最大値 ymax を評価関数の" & _
			"中で使うこともできます。"

	End Sub
	''' <summary>
	''' Looks up the initial-value box for P(Index+1) by name in GroupBox1; Index runs from 0 to 9.
	''' </summary>
	Default Public ReadOnly Property txtParamInit(ByVal Index As Integer) As XText
		Get

			txtParamInit = CType(GroupBox1.Controls("txtParamInit_" & CStr(Index)), XText)
		End Get
	End Property
	Public ReadOnly Property chkFix(ByVal Index As Integer) As CheckBox
		Get

			chkFix = CType(GroupBox1.Controls("chkFix_" & CStr(Index)), CheckBox)
		End Get
	End Property
	Public ReadOnly Property txtParamResult(ByVal Index As Integer) As XText
		Get

			txtParamResult = CType(GroupBox3.Controls("txtParamResult_" & CStr(Index)), XText)
		End Get
	End Property

	''' <summary>
	''' Enables the first n input and result boxes and clears every result, since results no longer
	''' match a changed parameter count.
	''' </summary>
	Private Sub txtNumParam_SpinTextChanged() Handles txtNumParam.SpinTextChanged
		Dim i, n As Integer
		If bLoaded Then
			n = CInt2(Eval(txtNumParam.Text).Real)
			For i = 0 To 9
				txtParamInit(i).Enabled = (i < n)
				txtParamResult(i).Text = Nothing
				txtParamResult(i).Enabled = (i < n)
			Next i
		End If
	End Sub


	Public Sub New()
		MyBase.New()

		'この呼び出しは、デザイナで必要。
		InitializeComponent()
		bLoaded = True
	End Sub

	Private Sub picSample_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picSample.Paint
		If Not bmpSample Is Nothing Then
			e.Graphics.DrawImage(bmpSample, 0, 0)
		End If
	End Sub

	Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		ShowHelp(0, "nonlinearls")
	End Sub


	''' <summary>
	''' Draws the data supplied by SetData once, then loads the two drawing options from bits 1 and
	''' 2 of pubAOStyle.
	''' </summary>
	Private Sub frmLeastSq_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		If bShowData Then
			bShowData = False
			If cn > 0 Then
				Call DrawDataPoints()
			End If
		End If


		chkAOStyle.Checked = (pubAOStyle And 1) > 0
		chkAOColor.Checked = (pubAOStyle And 2) > 0
	End Sub

	Private Sub frmLeastSq_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

		If e.KeyCode = Keys.F1 Then
			ShowHelp(0, "nonlinearls")
			e.Handled = True
		ElseIf e.KeyCode = Keys.F5 AndAlso e.Shift Then
			frmMain.AlphaHide()
		End If
	End Sub

	Private Sub cmdCancel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.GotFocus
		lblHelp.Text = ""
	End Sub

	Private Sub cmdOK_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.GotFocus
		lblHelp.Text = ""
	End Sub

	''' <summary>
	''' Finds the list entry whose name, compared case-insensitively, equals the clicked item's text
	''' and loads its fields: function, error expression, count and initial values. Boxes beyond the
	''' count and all result boxes are emptied.
	''' </summary>
	Private Sub DoContextMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim s As String = DirectCast(sender, ToolStripItem).Text


		Dim sItem As String

		For Each sItem In FitFunctions

			Dim nInstr As Integer = InStr(sItem, "|")
			If nInstr > 0 Then
				If VB.Left(sItem, nInstr - 1).ToLower = s.ToLower Then
					'該当する関数が見つかった

					Dim sSplit() As String = Split(sItem, "|")

					txtFunction.Text = sSplit(1)
					txtResult.Text = sSplit(2)
					Dim nParamCount As Integer = CInt2(sSplit(3))
					txtNumParam.Text = CStr(nParamCount)
					Dim i As Integer


					For i = 0 To nParamCount - 1
						txtParamInit(i).Text = sSplit(4 + i)
					Next i
					For i = nParamCount To 9
						txtParamInit(i).Text = ""
					Next i


					For i = 0 To 9
						txtParamResult(i).Text = ""
					Next i

					Exit Sub
				End If
			End If
		Next sItem
	End Sub

	Private Sub cmdSample_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSample.Click
		MenuLeastSq.Show(cmdSample, New Point(cmdSample.Width \ 2, 0))
	End Sub
	''' <summary>
	''' Joins two parts with ": ", dropping empty ones; ("a", "") gives "a" and ("a", "b") gives "a:
	''' b".
	''' </summary>
	Private Function ConcatStr(ByVal a As String, ByVal b As String) As String
		If Len(a) > 0 And Len(b) > 0 Then
			ConcatStr = a & ": " & b
		ElseIf Len(a) > 0 Then
			ConcatStr = a
		Else
			ConcatStr = b
		End If

	End Function
	''' <summary>
	''' Lists the values of ymin, ymax and ymean that the function text names; for a function using
	''' ymax-ymin this yields "ymin=...: ymax=...".
	''' </summary>
	Public Function p_YMinYMax() As String
		Dim upper As String = VB.UCase(txtFunction.Text)

		Dim stry As String
		If InStr(upper, "YMIN") > 0 Then
			stry = "ymin=" & CStr(CSng(cy_min))
		End If

		Dim strYMax As String
		If InStr(upper, "YMAX") > 0 Then
			strYMax = "ymax=" & CStr(CSng(cy_max))
		End If

		Dim strYMean As String
		If InStr(upper, "YMEAN") > 0 Then
			strYMean = "ymean=" & CStr(CSng(cy_mean))
		End If
		p_YMinYMax = ConcatStr(stry, ConcatStr(strYMax, strYMean))

	End Function
	Private Sub MenuOpenNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOpenNote.Click
		txtFunction.F2Edit()
	End Sub

	' The designer's items name the built-in entries of FitFunctions by the start of their names
	' (the list that Load fills replaces them); the entry is loaded as DoContextMenu_Click does.
	Private Sub MenuSetBuiltIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSetSigmoid.Click, MenuSetTwoLines.Click, MenuMAR.Click
		Dim s As String = DirectCast(sender, ToolStripItem).Text
		Dim sItem As String
		For Each sItem In FitFunctions
			If InStr(sItem, "|") > 0 AndAlso sItem.StartsWith(s, StringComparison.OrdinalIgnoreCase) Then
				DoContextMenu_Click(New ToolStripMenuItem(VB.Left(sItem, InStr(sItem, "|") - 1)), e)
				Exit For
			End If
		Next
	End Sub

	''' <summary>
	''' Copies one fitted constant per line to the clipboard; any exception is swallowed.
	''' </summary>
	Private Sub CopyParams()
		Dim i As Integer
		Dim sData As New StringBuilder
		Try
			For i = 0 To CInt2(Val(txtNumParam.Text)) - 1
				sData.AppendLine(txtParamResult(i).Text)
			Next i
			If ClearClipboard(ClipboardConstants.Text) Then Clipboard.SetText(sData.ToString)
		Catch ex As Exception
		End Try
	End Sub


	Private Sub MenuAddFunction_Click(sender As Object, e As EventArgs)
		Dim sPrompt As String = "現在の関数をメニューに保存します。メニューに表示する関数名を入力してください。"
		Dim sTitle As String = ""
		Dim sDefault As String = ""
		Dim sHelpcode As String = ""
		Dim t As String = GInputBox(Nothing, sPrompt, sTitle, sDefault, sHelpcode, "", False)
		' "|" is refused because it separates the fields of an entry.
		If InStr(t, "|") > 0 Then
			GMsgBox("関数名に縦棒(|)は使えません。")
			Exit Sub
		End If
		t = Trim(t)

		If Len(t) = 0 Then Exit Sub
		Dim np As Integer = CInt2(Val(txtNumParam.Text))
		t = t & "|" & txtFunction.Text & "|" & txtResult.Text & "|" & np
		Dim j As Integer

		For j = 0 To np - 1
			t = t & "|" & txtParamInit(j).Text
		Next j


		FitFunctions.Add(t)
		Call UpdateFunctionList()
	End Sub

	''' <summary>
	''' Shows the entries numbered from 1 and keeps only those whose number, wrapped in commas, is
	''' absent from the string AnalyzePage returns for the input.
	''' </summary>
	Private Sub MenuDeleteFunction_Click(sender As Object, e As EventArgs)

		Dim sItem As String
		Dim s As String = ""
		Dim i, j As Integer

		For Each sItem In FitFunctions
			i = InStr(sItem, "|")
			j += 1
			s = s & j & ". " & VB.Left(sItem, i - 1) & vbCrLf
		Next
		Dim sPrompt As String = s & vbCrLf & "削除する関数を番号で指定してください。"
		Dim sTitle As String = ""
		Dim sDefault As String = ""
		Dim sHelpcode As String = ""
		sItem = Trim(Narrow(GInputBox(Nothing, sPrompt, sTitle, sDefault, sHelpcode, "", False)))
		If Not String.IsNullOrEmpty(sItem) Then

			sItem = AnalyzePage(sItem)
			Dim NewFuncList As New Collection
			For i = 1 To FitFunctions.Count
				If InStr(sItem, "," & i & ",") = 0 Then
					NewFuncList.Add(CStr(FitFunctions(i)))
				End If
			Next

			FitFunctions = NewFuncList
			If FitFunctions.Count = 0 Then
				GMsgBox("現在、リストに関数はありません。ただし、既定の幾つかの関数は次回表示時に再度読み込まれます。")
			End If
			UpdateFunctionList()
		End If

	End Sub


	Private Sub MenuCopyParams_Click(sender As Object, e As EventArgs)
		Call CopyParams()
	End Sub

	Private Sub MenuExportFunctionList_Click(sender As Object, e As EventArgs)
		Call DoExportFunctionList()
	End Sub

	Private Sub MenuImportFunctionList_Click(sender As Object, e As EventArgs)
		Call DoImportFunctionList()
	End Sub

	''' <summary>
	''' Writes each list entry as one line of a Shift-JIS text file.
	''' </summary>
	Private Sub DoExportFunctionList()

		With SaveFileDialog1
			.AddExtension = True
			.CheckFileExists = False
			.CheckPathExists = True
			.OverwritePrompt = True
			.DefaultExt = "txt"
			.Filter = "テキスト(*.txt)|*.txt"
			.InitialDirectory = pubWorkDir
			.Title = "関数リストのエクスポート"
			If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
				Exit Sub
			End If
			Dim s As String = .FileName
			Try
				Using f As New System.IO.StreamWriter(s, False, EncodingShiftJIS)
					Dim i As Integer
					For i = 1 To FitFunctions.Count
						f.WriteLine("{0}", FitFunctions(i))
					Next i
				End Using
			Catch ex As Exception
				GMsgBox(ex.Message, MsgBoxStyle.Exclamation)
			End Try

		End With

	End Sub

	''' <summary>
	''' Reads one entry per non-blank line and skips any that matches an existing entry ignoring
	''' case. Only the first non-blank line is checked for format: it needs at least four fields,
	''' and its field count must match the declared constant count, so "a|f|e|2|0|1" passes because
	''' its last index 5 equals 3+2.
	''' </summary>
	Private Sub DoImportFunctionList()


		Dim bFormatChecked As Boolean

		If GMsgBox("関数リストをインポートするとき、現在の関数リストと完全に一致するものはスキップされます。", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
		With OpenFileDialog1
			.AddExtension = True
			.CheckFileExists = True
			.CheckPathExists = True
			.DefaultExt = "txt"
			.Filter = "テキスト(*.txt)|*.txt"
			.InitialDirectory = pubWorkDir
			.Title = "関数リストのインポート"
			If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
				Exit Sub
			End If
			Dim s As String = .FileName
			Try
				Using f As New System.IO.StreamReader(s, EncodingShiftJIS)
				Dim t As String
				Dim buff() As String
				While Not f.EndOfStream
					t = Trim(f.ReadLine())
					If Len(t) > 0 Then
						If Not bFormatChecked Then
							buff = Split(t, "|")
							If UBound(buff) >= 3 Then
								If UBound(buff) = 3 + CInt2(buff(3)) Then
									bFormatChecked = True
								End If
							End If
							If Not bFormatChecked Then
								GMsgBox("各行に関数名、関数の定義 Y=F(X), 誤差関数 (y-ydata)^2, 未知係数の個数, 未知係数の初期値が縦線(|)で区切って入力されていなければなりません。")
								Exit While
							End If
						End If
						Dim sItem As String
						For Each sItem In FitFunctions
							If sItem.ToUpper = t.ToUpper Then
								t = ""
								Exit For
							End If
						Next sItem

						If Len(t) > 0 Then FitFunctions.Add(t)
					End If
				End While

				End Using
				' The menu is rebuilt only when the format check passed, so an import stopped at
				' the first line leaves the list unchanged.
				If bFormatChecked Then
					Call UpdateFunctionList()
				End If
			Catch ex As Exception
				GMsgBox(ex.Message, MsgBoxStyle.Exclamation)
			End Try
		End With
	End Sub

	''' <summary>
	''' Evaluates the function at every data X using the constants shown in the result boxes, then
	''' copies the chosen columns as tab-separated lines. ChooseBox returns 0 to 3 for the four
	''' layouts, and any other value cancels.
	''' </summary>
	Private Sub MenuCopyFitted_Click(sender As Object, e As EventArgs)
		VarClear()
		Dim NumParam, i As Integer
		NumParam = CInt2(Val(txtNumParam.Text))
		Dim p(NumParam) As Double
		Dim subX, subY As Double
		Dim dataY(cn - 1) As Double
		Dim func As String = txtFunction.Text

		NumShared("X", subX)
		NumShared("YDATA", subY)
		NumSetAll()

		For i = 1 To NumParam
			p(i) = Eval(txtParamResult(i - 1).Text).Real
			NumShared("P" & CStr(i), p(i))
		Next
		For i = 0 To cn - 1
			subX = cx(i)
			subY = cy(i)
			dataY(i) = Eval(func).Real
		Next i

		Call VarClear()

		'使用するデータの設定ダイアログ
		Dim t As New StringBuilder()
		Dim Choice As Integer = ChooseBox("近似結果のコピー", "近似データのみ*", "Xデータと近似データ", "Yデータと近似データ", "XYデータと近似データ", "キャンセル#")
		Select Case Choice
			Case 0
				For i = 0 To cn - 1
					t.AppendLine(CStr(CSng(dataY(i))))
				Next i
			Case 1
				For i = 0 To cn - 1
					t.AppendLine(CStr(CSng(cx(i))) & vbTab & CStr(CSng(dataY(i))))
				Next i
			Case 2
				For i = 0 To cn - 1
					t.AppendLine(CStr(CSng(cy(i))) & vbTab & CStr(CSng(dataY(i))))
				Next i
			Case 3
				For i = 0 To cn - 1
					t.AppendLine(CStr(CSng(cx(i))) & vbTab & CStr(CSng(cy(i))) & vbTab & CStr(CSng(dataY(i))))
				Next i
			Case Else
				Exit Sub
		End Select
		If ClearClipboard(ClipboardConstants.Text) Then Call Clipboard.SetText(t.ToString)


	End Sub
	''' <summary>
	''' Opens the error-curve dialog modally for P1..Pn, with this form as its CallingForm only
	''' while it is shown.
	''' </summary>
	Private Sub MenuErrorCurve_Click(sender As Object, e As EventArgs)

		CenterAlign(frmErrorCurve, DLG_VERTPOS.DVP_Center)

		With frmErrorCurve.cmbParamName.Items
			.Clear()
			Dim i As Integer
			For i = 1 To CInt2(Val(txtNumParam.Text))
				.Add("P" & i)
			Next i
		End With
		frmErrorCurve.cmbParamName.SelectedIndex = 0

		frmErrorCurve.CallingForm = Me

		frmErrorCurve.ShowDialog(Me)
		frmErrorCurve.CallingForm = Nothing
	End Sub

	''' <summary>
	''' Returns False instead of raising when evaluation fails, so the drawing loops simply skip
	''' that sample.
	''' </summary>
	Private Function SafeGetY(ByVal tf As String, ByRef evalY As Double, ByVal bYUsed As Boolean) As Boolean
		Try
			evalY = Eval(tf).Real
			If bYUsed Then
				evalY = NumGet("Y")
			End If
			Return True
		Catch ex As Exception
		End Try
		Return False

	End Function


	''' <summary>
	''' On the first load three built-in entries are added and the first is applied; entries saved
	''' under the settings key are then appended unless already present. A saved entry equal to the
	''' major-axis text is replaced by sMAR.
	''' </summary>
	Private Sub frmLeastSq_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
		Dim sMAR As String = "全最小二乗回帰 (total least squares)|P1+P2*X|(y-ydata)^2/(1+P2^2)|2|0|1"

		If FitFunctions.Count = 0 Then
			With FitFunctions
				.Add("シグモイド曲線近似|P1/(1+exp(P2*(X-P3)))+P4|(y-ydata)^2|4|ymax-ymin|0.1|(xmin+xmax)/2|ymin,10")
				.Add("二直線近似|(X<P1)*(P3*X+(P2-P1*P3))+(X>=P1)*(P4*X+(P2-P1*P4))|(y-ydata)^2|4|50|25|0.5|2")
				.Add(sMAR)
				Call UpdateFunctionList()
				MenuLeastSq.Items(0).PerformClick()
			End With

		End If
		Dim sFuncList As String
		Dim i, n As Integer
		n = CInt2(Val(GetSetting("メタファイル コンポーザ", "Nonlinear", "list", "0")))
		If n > 0 Then
			For i = 1 To n
				sFuncList = GetSetting("メタファイル コンポーザ", "Nonlinear", "list" & CStr(i), "")
				If RemoveSpace(sFuncList.ToLower) = "主軸回帰(majoraxisregression)|p1+p2*x|(y-ydata)^2/(1+p2^2)|2|0|1" Then
					sFuncList = sMAR
				End If
				Dim bMatch As Boolean = False
				Dim s As String
				For Each s In FitFunctions
					If s = sFuncList Then bMatch = True : Exit For
				Next s

				If Not bMatch Then FitFunctions.Add(sFuncList)
			Next i
		End If
		Call UpdateFunctionList()


	End Sub



	''' <summary>
	''' Copies the data as one tab-separated X/Y pair per line.
	''' </summary>
	Private Sub cmdCopyData_Click(sender As Object, e As EventArgs) Handles cmdCopyData.Click
		Dim s As String
		Try
			Dim i As Integer
			For i = 0 To cn - 1
				s = s & cx(i) & vbTab & cy(i) & vbCrLf
			Next i

			If ClearClipboard(ClipboardConstants.Text) Then Clipboard.SetText(s)

		Catch ex As Exception

		End Try


	End Sub

	''' <summary>
	''' Rebuilds the whole menu: one item per entry name, then the fixed commands. Delete and export
	''' need a non-empty list, and the three result commands need a completed fit.
	''' </summary>
	Private Sub UpdateFunctionList()
		Dim Items As System.Windows.Forms.ToolStripItemCollection = MenuLeastSq.Items

		Items.Clear()
		Dim sItem As String
		Dim i As Integer
		Dim bAllow As Boolean = (CStr(cmdFit.Tag) = "FIT")

		For Each sItem In FitFunctions
			i = InStr(sItem, "|")
			If i > 0 Then
				Items.Add(VB.Left(sItem, i - 1), Nothing, AddressOf DoContextMenu_Click)
			End If
		Next
		If Items.Count > 0 Then Items.Add("-")

		With CType(Items.Add("別窓編集...", Nothing, AddressOf MenuOpenNote_Click), ToolStripMenuItem)
			.ShortcutKeyDisplayString = "F2"
		End With
		Items.Add("-")
		Items.Add("関数をリストに追加", Nothing, AddressOf MenuAddFunction_Click)
		Items.Add("関数をリストから削除", Nothing, AddressOf MenuDeleteFunction_Click).Enabled = (FitFunctions.Count > 0)
		Items.Add("関数リストをエクスポート", Nothing, AddressOf MenuExportFunctionList_Click).Enabled = (FitFunctions.Count > 0)
		Items.Add("関数リストをインポート", Nothing, AddressOf MenuImportFunctionList_Click)
		Items.Add("-")
		Items.Add("誤差曲線の表示", Nothing, AddressOf MenuErrorCurve_Click).Enabled = bAllow
		nIndexErrorCurve = Items.Count - 1
		Items.Add("近似した係数のコピー", Nothing, AddressOf MenuCopyParams_Click).Enabled = bAllow
		Items.Add("近似したデータのコピー", Nothing, AddressOf MenuCopyFitted_Click).Enabled = bAllow
	End Sub

	''' <summary>
	''' Saves the count as "list" and the entries as "list1".."listN", which Load reads back.
	''' </summary>
	Private Sub frmLeastSq_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		Dim nCount As Integer = FitFunctions.Count
		SaveSetting("メタファイル コンポーザ", "Nonlinear", "list", CStr(nCount))
		If nCount > 0 Then
			Dim i As Integer
			For i = 1 To nCount
				SaveSetting("メタファイル コンポーザ", "Nonlinear", "list" & CStr(i), CStr(FitFunctions(i)))
			Next i
		End If

	End Sub

	''' <summary>
	''' Moves only the chosen constant across 1001 even steps from minP to maxP, holding the others
	''' at their fitted values, and plots the error sum of each step. Then, in percent of the fitted
	''' sum, it finds where the curve first drops below 100 + width and where it rises again. nMode
	''' 1 also copies the plotted pairs.
	''' </summary>
	Public Sub DoErrorCurve(ByVal nMode As Integer)
		'nMode=1 'コピー
		Dim np As Integer = CInt2(Val(txtNumParam.Text))
		Dim i As Integer
		Dim p0(np) As Double

		For i = 0 To np - 1
			p0(i + 1) = Eval(txtParamResult(i).Text).Real
		Next i

		With frmErrorCurve
			Dim bPercent As Boolean = .optPercent.Checked
			Dim bAutoScale As Boolean = .chkAutoScale.Checked

			Dim minP As Double = Eval(.txtParamMin.Text).Real
			Dim maxP As Double = Eval(.txtParamMax.Text).Real
			Dim Pn As Integer = .cmbParamName.SelectedIndex + 1
			Dim minE As Double = Eval(.txtMinPercent.Text).Real
			Dim maxE As Double = Eval(.txtMaxPercent.Text).Real
			Dim k As Double = .PictureBox1.ClientSize.Width / (maxP - minP)
			Dim ph As Integer = .PictureBox1.ClientSize.Height
			Dim center As Double
			Dim threshimum As Double = Eval(.txtErrorWidth.Text).Real

			If Pn > 0 Then
				If minP <> maxP Then

					Dim subX, subY, minSS, x, x2 As Double
					Dim bOver, bOver2 As Boolean
					Dim ssList(1000) As Single
					Dim pf As Double
					Call VarClear()
					NumShared("X", subX)
					NumShared("YDATA", subY)
					NumSetAll()
					For i = 1 To np
						NumShared("P" & CStr(i), p0(i))
					Next

					center = p0(Pn)
					minSS = FuncSS(subX, subY, p0)

					Dim xx As Single = k * (center - minP)

					For i = 0 To 1000
						p0(Pn) = minP + i * (maxP - minP) / 1000
						ssList(i) = CSng(FuncSS(subX, subY, p0))
					Next i
					If bPercent Then
						For i = 0 To 1000
							ssList(i) = 100 * ssList(i) / minSS
						Next i
						minSS = 100.0

					End If
					' Autoscale spans the extremes of the curve and widens equal limits by ±1 so
					' that ky never divides by zero.
					If bAutoScale Then
						minE = minSS : maxE = minSS
						For i = 0 To 1000
							If ssList(i) > maxE Then
								maxE = ssList(i)
							End If
							If ssList(i) < minE Then
								minE = ssList(i)
							End If
						Next i

						If minE = maxE Then minE -= 1 : maxE += 1
						frmErrorCurve.txtMinPercent.Text = CStr(CSng(minE))
						frmErrorCurve.txtMaxPercent.Text = CStr(CSng(maxE))
					End If

					Dim ky As Double = ph / (minE - maxE)
					Dim p(1000) As PointF
					Dim sb As New StringBuilder()
					For i = 0 To 1000
						pf = minP + i * (maxP - minP) / 1000

						p(i).X = k * (pf - minP)
						p(i).Y = ky * (ssList(i) - maxE)
						If nMode = 1 Then
							sb.AppendLine(CStr(CSng(pf)) & vbTab & ssList(i))
						End If

					Next
					' The width test always works in percent, so absolute values are converted
					' here when percent mode is off.
					If Not bPercent Then
						For i = 0 To 1000
							ssList(i) = 100 * ssList(i) / minSS
						Next i
					End If

					For i = 0 To 1000
						If ssList(i) < 100 + threshimum And Not bOver Then
							bOver = True : x = minP + i * (maxP - minP) / 1000
						End If
						If bOver Then
							If ssList(i) >= 100 + threshimum Then
								If Not bOver2 Then
									bOver2 = True : x2 = minP + i * (maxP - minP) / 1000
									Exit For
								End If
							End If
						End If
					Next i


					Using g As Graphics = frmErrorCurve.PictureBox1.CreateGraphics()
						g.Clear(Color.White)
						g.DrawLines(Pens.Black, p)
						g.DrawLine(Pens.Red, xx, 0.0!, xx, ph)
						If bOver Then
							xx = k * (x - minP)
							g.DrawLine(Pens.Blue, xx, 0.0!, xx, ph)
						End If
						If bOver2 Then
							xx = k * (x2 - minP)
							g.DrawLine(Pens.Blue, xx, 0.0!, xx, ph)
						End If
					End Using

					' The result is the width between the two crossings relative to the fitted
					' value; with a fitted value of 5 and crossings at 4.8 and 5.3 it is 100*0.5/5
					' = 10.
					If bOver And bOver2 Then
						Dim errp As Double = 100 * Math.Abs((x2 - x) / center)
						frmErrorCurve.txtErrorParam.Text = CStr(CSng(errp))
					Else
						frmErrorCurve.txtErrorParam.Text = "横軸範囲不足"
					End If

					If nMode = 1 Then
						If ClearClipboard(ClipboardConstants.Text) Then Clipboard.SetText(sb.ToString)
					End If
				End If
			End If
		End With


	End Sub

	Private Sub frmLeastSq_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
		' Stores the two options as style + 2*colour, the layout that the Activated handler reads
		' back.
		pubAOStyle = CCheck(chkAOStyle.Checked) + 2 * CCheck(chkAOColor.Checked)
	End Sub

	''' <summary>
	''' Shows the focused control's tooltip text as help.
	''' </summary>
	Private Sub Control_GotFocus(sender As Object, e As EventArgs) Handles chkCopy.GotFocus, chkAOStyle.GotFocus, chkAOColor.GotFocus, txtMinX.GotFocus, txtMaxX.GotFocus, txtMinY.GotFocus, txtMaxY.GotFocus, cmdClear.GotFocus, cmdData.GotFocus, cmdMinMax.GotFocus, cmdInitial.GotFocus, cmdMinMaxInitial.GotFocus, cmdFit.GotFocus, cmdCopyData.GotFocus, cmdSample.GotFocus
		lblHelp.Text = ToolTip1.GetToolTip(DirectCast(sender, Control))
	End Sub
End Class
