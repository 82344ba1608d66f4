' Fits a user-typed complex transfer function H(X) with unknown coefficients P1..Pn to measured
' frequency, gain and phase data by a downhill simplex search, and plots the data and the curves
' on log-frequency gain and phase pictures. SetData or SetData2 copies the measurements into the
' form's arrays; cmdFit_Click checks the expression with CheckFunc, builds and runs the simplex,
' and scores each vertex through FuncSS; DrawGraph then draws into cached bitmaps that the Paint
' handlers copy to the screen. The fitted values go to p_fit and to the result text boxes, which
' cmdStep_Click, DoErrorCurve and MenuCopyParams read back. cmdStep_Click turns the data into a
' step or impulse response by inverse FFT. Expression presets live in FitFunctions and persist
' through SaveSetting, while a separate "||"-delimited recall string lets the user step through
' earlier fit settings.
Imports System.Text

Public Class frmTFFit
    Public Centered As Boolean
    ''' <summary>
    ''' Filled by CheckFunc with the names of declared coefficients that the expression never uses,
    ''' joined by "、"; it is empty when every coefficient is used.
    ''' </summary>
    Public ParamNotUsed As String
    ''' <summary>
    ''' Lowest criterion sum from the last fit run; it is written after the simplex loop even when
    ''' Escape cancelled the run.
    ''' </summary>
    Public MinSS As Double
    ''' <summary>
    ''' Copies the first n entries of each array into the form's own arrays, so the caller may reuse
    ''' its buffers afterwards; each array must hold at least n values. It also clears both plots
    ''' and turns coherence weighting off, so FuncSS takes its unweighted loop.
    ''' </summary>
    Public Sub SetData(ByVal n As Integer, ByRef vFreq() As Double, ByRef vGain() As Double, ByRef vPhase() As Double)
        Dim i As Integer
        cn = n
        ReDim cfreq(n - 1)
        ReDim cgain(n - 1)
        ReDim cphase(n - 1)
        For i = 0 To n - 1
            cfreq(i) = vFreq(i)
            cgain(i) = vGain(i)
            cphase(i) = vPhase(i)
        Next i
        bShowData = True
        picGainCls()
        picPhaseCls()
        bUseCoh = False
    End Sub
    ''' <summary>
    ''' Same copy as SetData plus the coherence array; bUseCoh = True makes FuncSS bind CDATA to
    ''' ccoh(i) for each point and makes cmdFit_Click check the criterion for "*cdata".
    ''' </summary>
    Public Sub SetData2(ByVal n As Integer, ByRef vFreq() As Double, ByRef vGain() As Double, ByRef vPhase() As Double,
                        ByRef vCoh() As Double)
        Dim i As Integer
        cn = n
        ReDim cfreq(n - 1)
        ReDim cgain(n - 1)
        ReDim cphase(n - 1)
        ReDim ccoh(n - 1)
        For i = 0 To n - 1
            cfreq(i) = vFreq(i)
            cgain(i) = vGain(i)
            cphase(i) = vPhase(i)
            ccoh(i) = vCoh(i)
        Next i
        bShowData = True
        picGainCls()
        picPhaseCls()
        bUseCoh = True
    End Sub
    Private cn As Integer               'ノイズフロア以上のデータ数
    Private cfreq() As Double           '周波数データ
    Private cgain() As Double           'ゲイン特性(絶対値に直したもの)
    Private cphase() As Double          '位相特性
    Private ccoh() As Double            'コヒーレンス
    ''' <summary>
    ''' Index 0 holds the criterion sum of the best vertex and indices 1..num_param hold P1..Pn,
    ''' matching the simplex matrix rows.
    ''' </summary>
    Private p_fit() As Double           'フィッティング結果(再計算し大域変数に収容)
    Private nls_Function As String      'フィッティング関数
    ''' <summary>
    ''' Set by CheckFunc; when True, DrawGraph and cmdStep_Click read the curve value from variable
    ''' Y after evaluation instead of using the expression's return value.
    ''' </summary>
    Private bYUsed As Boolean           '関数Y=H(X)の中でy変数が使われているかどうか
    Private bFitted As Boolean          'フィッティングが完了しているかどうか
    ''' <summary>
    ''' FuncSS sums only over points 0..nNumFit-1; cmdFit_Click clamps it to cn, and DrawGraph draws
    ''' a dotted red marker at the last fitted frequency when it is smaller than cn.
    ''' </summary>
    Private nNumFit As Integer          '有効なデータ数
    Private bShowData As Boolean
    Private bmpGain As Bitmap, bmpPhase As Bitmap   '表示用ビットマップ
    ''' <summary>
    ''' World rectangle in natural-log units: Top is log(ymax) and Height is log(ymin)-log(ymax),
    ''' which is negative, so (y-Top)*H/Height puts large gains at the top. Example ymin=0.01,
    ''' ymax=100: Top=4.605, Height=-9.21, and gain 1 (log 0) maps to row H/2.
    ''' </summary>
    Private picGainScale As RectangleF   'ゲインの座標系
    ''' <summary>
    ''' Phase runs from π at the top to -π at the bottom, so the whole Atan2 range fills the picture
    ''' height with positive phase upward.
    ''' </summary>
    Private picPhaseScale As RectangleF  '位相の座標系
    Private bLoaded As Boolean              'フォームのロードが完了しているかどうか
    Private bUseCoh As Boolean              'コヒーレンスを使うかどうか
    ''' <summary>
    ''' Replaces the gain bitmap with a white one sized to the current client area; every plot
    ''' routine draws into bmpGain and Paint copies it, so calling this discards all earlier curves.
    ''' </summary>
    Private Sub picGainCls()
        bmpGain = New Bitmap(picGain.ClientSize.Width, picGain.ClientSize.Height)
        Using g As Graphics = Graphics.FromImage(bmpGain)
            g.Clear(Color.White)
        End Using
        picGain.Refresh()
    End Sub
    Private Sub picPhaseCls()
        bmpPhase = New Bitmap(picPhase.ClientSize.Width, picPhase.ClientSize.Height)
        Using g As Graphics = Graphics.FromImage(bmpPhase)
            g.Clear(Color.White)
        End Using
        picPhase.Refresh()
    End Sub
    ''' <summary>
    ''' Returns at once when no data is loaded; otherwise it zeroes cn so that loops bounded by cn
    ''' do nothing.
    ''' </summary>
    Public Sub ClearData()
        If cn = 0 Then Exit Sub
        cn = 0
        cfreq = Nothing
        cgain = Nothing
        cphase = Nothing
    End Sub
    Private Sub picGain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picGain.Paint
        ' Nothing is drawn until a bitmap exists; the bitmap is copied unscaled from the top-left
        ' corner.
        If bmpGain Is Nothing Then Exit Sub
        e.Graphics.DrawImageUnscaled(bmpGain, 0, 0)
    End Sub
    Private Sub picPhase_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPhase.Paint
        If bmpPhase Is Nothing Then Exit Sub
        e.Graphics.DrawImageUnscaled(bmpPhase, 0, 0)
    End Sub
    ''' <summary>
    ''' Returns True to mean "stop" (invalid expression or user cancel) and False to mean "go on".
    ''' It checks that X appears as a standalone variable, test-evaluates the expression with X at
    ''' the first frequency, warns about unused coefficients and records whether Y is used; it needs
    ''' at least one data point for cfreq(0).
    ''' </summary>
    Private Function CheckFunc() As Boolean
        Dim s As String, B As Boolean
        Dim p As Integer, c As String
        Dim n As Integer
        s = UCase(txtFunction.Text)  '変数をすべて大文字にする
        Do
            ' Each X found counts as the variable only when the character before it is an
            ' operator, "(", "=" or space (or X is first) and the one after is an operator, ")",
            ' "=" or space (or X is last). Example "P1/(1+X/P2)": the X after "+" and before "/"
            ' qualifies, while the X inside "EXP" is rejected because "E" precedes it.
            p = InStr(p + 1, s, "X")
            If p = 0 Then Exit Do
            If p = 1 Then
                c = Mid(s, 2, 1)
                If Len(c) > 0 Then
                    If InStr("+-*/^= ", c) > 0 Then
                        B = True
                        Exit Do
                    End If
                Else
                    B = True
                    Exit Do
                End If
            Else
                c = Mid(s, p - 1, 1)
                If InStr("+-*/^(= ", c) > 0 Then
                    c = Mid(s, p + 1, 1)
                    If Len(c) > 0 Then
                        If InStr("+-*/^)= ", c) > 0 Then
                            B = True
                            Exit Do
                        End If
                    Else
                        B = True
                        Exit Do
                    End If
                End If
            End If
        Loop
        If B = False Then   '関数の中でXが使われていない場合
            GMsgBox("関数の中で変数Xが使われていません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            CheckFunc = True
            Exit Function
        End If
        VarClear()
        ' The test evaluation is what lets IsVarUsed below see which names the expression refers
        ' to.
        NumSet("X", cfreq(0))   'XにはTF特性の第一点の周波数を入れて評価してみる
        Eval(txtFunction.Text)
        If EvalError() Then CheckFunc = True : Exit Function
        ParamNotUsed = ""
        ' The coefficient count is itself an expression, so text such as "2+1" gives 3; only
        ' P1..Pn within that count are checked.
        n = CInt2(Eval(txtNumParam.Text).Real)
        '== 関数中で使われていない(P1,P2,P3 などの)未定係数がある場合、警告を表示する
        For p = 1 To n
            If IsVarUsed("P" & p) = 0 Then
                If Len(ParamNotUsed) = 0 Then
                    ParamNotUsed = "P" & p
                Else
                    ParamNotUsed &= "、P" & p
                End If
            End If
        Next p
        If Len(ParamNotUsed) > 0 Then
            ' OK continues with the unused coefficients, while Cancel makes the caller abort.
            If GMsgBox("未知係数" & ParamNotUsed & "は式の中で使われていません。<br>" &
                       "そのまま実行するときは<blue>[OK]</col>を選択してください。",
                       MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Cancel Then
                CheckFunc = True
                Exit Function
            End If
        End If
        bYUsed = IsVarUsed("Y") <> 0
        ' Bindings from the test evaluation are dropped so that they do not leak into the fit or
        ' the drawing code.
        VarClear()
    End Function
    Private Sub chkPhaseFlip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPhaseFlip.Click
        ' Only clears both plots; the flipped phase shows once data or curves are drawn again.
        picGainCls()
        picPhaseCls()
    End Sub
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        picGainCls()
        picPhaseCls()
    End Sub
    ''' <summary>
    ''' Copies the data as complex values (gain·cos phase, gain·sin phase), one "re&lt;TAB&gt;im"
    ''' row per line, either mirrored into a full FFT-length conjugate-symmetric block or as a plain
    ''' list with an optional leading zero row. The Static values keep the user's answers across
    ''' clicks until the data length changes the default FFT size.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        'TF特性をIFFTしてステップ応答を求める場合，複素ゲインの実部と虚部が必要なので，
        'それらをArrayに求めて格納し，最後にクリップボードに格納する
        On Error Resume Next
        Static nConjLength As Integer       '折り返しコピーのデータ長
        Static nConjDefault As Integer      'データ長を問い合わせたときのFFT長
        Static nInsertDefault As Integer    '0の挿入を問い合わせたときのFFT長
        Static nInsertOffset As Integer     'データを書き込む開始位置
        Static bInsertAsked As Boolean      '0の挿入の問い合わせをしたかどうか
        Const ctxt As String = "FFTの長さを入力してください。<BR>FFTの1点目には 0 が挿入されます。"
        Dim i As Integer, j As Integer
        ' Smallest power of two strictly above cn+1; cn=100 gives log2(101)=6.66, +1 = 7.66, Int
        ' 7, so 128.
        Dim nFFTSize As Integer = CInt2(2 ^ Int(Math.Log(cn + 1) / Math.Log(2) + 1))
        Dim n As Integer
        Dim ReX() As Single, ImX() As Single
        Dim S As StringBuilder
        Dim v As String
        If chkConj.Checked Then
            ' A remembered length is dropped when the default FFT size has changed, so new data of
            ' another length asks again.
            If nConjLength > 0 Then
                If nConjDefault <> nFFTSize Then nConjLength = 0
            End If
            If nConjLength = 0 Then
                nConjDefault = nFFTSize
                v = GInputBox(Nothing, ctxt, "", CStr(nFFTSize), "", "", False)
                ' An entered length that evaluates to 0 cancels the copy.
                nConjLength = CInt2(Eval(v).Real)
                If nConjLength = 0 Then Exit Sub
            End If
            '折り返しデータをコピー
            n = nConjLength
            ReDim ReX(n - 1)
            ReDim ImX(n - 1)
            ' Bin i takes data point i-1 and bin n-i its conjugate, so the block is
            ' conjugate-symmetric and bin 0 stays 0. Example n=8: point 0 fills bins 1 and 7,
            ' point 2 fills bins 3 and 5; points past n/2 are not used, and bins with no data stay
            ' 0.
            For i = 1 To CInt2(n / 2)
                j = i - 1
                If j < cn Then
                    ReX(i) = cgain(j) * Math.Cos(cphase(j))
                    ImX(i) = cgain(j) * Math.Sin(cphase(j))
                    ReX(n - i) = ReX(i)
                    ImX(n - i) = -ImX(i)
                End If
            Next i
        Else
            If bInsertAsked Then
                If nInsertDefault <> nFFTSize Then bInsertAsked = False
            End If
            ' The answer is kept only while frmMsgBox.Checked() returned True after the dialog;
            ' otherwise the question is asked on the next click as well.
            If Not bInsertAsked Then
                nInsertDefault = nFFTSize
                frmMsgBox.SetFeedback()
                Select Case GMsgBox("1点目(直流成分)として 0 を挿入しますか。",
                                    MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                    Case MsgBoxResult.Yes
                        ' Rows before nInsertOffset stay zero: one row for Yes, none for No.
                        nInsertOffset = 1
                    Case MsgBoxResult.No
                        nInsertOffset = 0
                    Case Else
                        Exit Sub
                End Select
                bInsertAsked = frmMsgBox.Checked()
            End If
            ' Example cn=5 with Yes: n=6, and row 0 is "0<TAB>0" followed by the five data rows.
            n = nInsertOffset + cn
            ReDim ReX(n - 1)
            ReDim ImX(n - 1)
            For i = 0 To cn - 1
                ReX(nInsertOffset + i) = cgain(i) * Math.Cos(cphase(i))
                ImX(nInsertOffset + i) = cgain(i) * Math.Sin(cphase(i))
            Next i
        End If
        S = New StringBuilder
        For i = 0 To n - 1
            ' ReX and ImX are Single, so the copied values carry single precision.
            S.AppendLine(ReX(i) & vbTab & ImX(i))
        Next i
        If ClearClipboard(ClipboardConstants.Text) Then
            Clipboard.SetText(S.ToString())
        End If
    End Sub
    Private Sub cmdData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdData.Click
        'データ点を描画する
        DrawDataPoints()
    End Sub
    Private Sub SetPictureScale()
        ' All four limits are evaluated as expressions and then taken as natural logs, so they
        ' must be positive to give finite scales; both pictures share the same X range.
        Dim xmin As Double = Eval(txtMinX.Text).Real
        Dim xmax As Double = Eval(txtMaxX.Text).Real
        Dim ymin As Double = Eval(txtMinY.Text).Real
        Dim ymax As Double = Eval(txtMaxY.Text).Real
        picGainScale = RectangleF.FromLTRB(Math.Log(xmin), Math.Log(ymax), Math.Log(xmax), Math.Log(ymin))
        picPhaseScale = RectangleF.FromLTRB(Math.Log(xmin), Math.PI, Math.Log(xmax), -Math.PI)
    End Sub
    ''' <summary>
    ''' Draws the measured gain (log-log) and phase in black. The phase is rewrapped through Atan2
    ''' of its sine and cosine into (-π, π]; flipping negates both, which shifts it by π. Example:
    ''' 0.5 rad flipped becomes 0.5-π = -2.64.
    ''' </summary>
    Private Sub DrawDataPoints()
        'データ点を描画する
        Dim i As Integer
        Dim gPointF() As PointF
        Dim sign2 As Double '位相反転用
        If bmpGain Is Nothing Then picGainCls()
        If bmpPhase Is Nothing Then picPhaseCls()
        SetPictureScale()
        If chkPhaseFlip.Checked Then sign2 = -1 Else sign2 = 1
        ReDim gPointF(cn - 1)
        For i = 0 To cn - 1
            ' X is refilled before the phase pass because GainPlot rewrites the array's contents
            ' in place into pixel coordinates.
            gPointF(i).X = Math.Log(cfreq(i))
            gPointF(i).Y = Math.Log(cgain(i))
        Next i
        Call GainPlot(Pens.Black, gPointF)
        For i = 0 To cn - 1
            gPointF(i).X = Math.Log(cfreq(i))
            gPointF(i).Y = Math.Atan2(sign2 * Math.Sin(cphase(i)), sign2 * Math.Cos(cphase(i)))
        Next i
        Call PhasePlot(Pens.Black, gPointF)
    End Sub
    ''' <summary>
    ''' Maps world (log) coordinates to pixels inside the array it receives; arrays are reference
    ''' types, so the caller's points are overwritten as well.
    ''' </summary>
    Private Sub GainPlot(ByVal gPen As Pen, ByVal gPointF() As PointF)
        Dim i As Integer
        For i = 0 To gPointF.GetUpperBound(0)
            gPointF(i).X = (gPointF(i).X - picGainScale.Left) * picGain.ClientSize.Width / picGainScale.Width
            gPointF(i).Y = (gPointF(i).Y - picGainScale.Top) * picGain.ClientSize.Height / picGainScale.Height
        Next
        If bmpGain Is Nothing Then picGainCls()
        Using g As Graphics = Graphics.FromImage(bmpGain)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.DrawLines(gPen, gPointF)
        End Using
        picGain.Refresh()
    End Sub
    Private Sub GainPlot(ByVal gPen As Pen, ByVal colX As Collection, ByVal colY As Collection)
        Dim i As Integer
        Dim num As Integer
        Dim gPointF() As PointF
        num = colX.Count
        ReDim gPointF(num - 1)
        For i = 0 To num - 1
            ' Collection items are 1-based, hence 1+i; colY must hold at least as many items as
            ' colX.
            gPointF(i).X = (CDbl(colX(1 + i)) - picGainScale.Left) * picGain.ClientSize.Width / picGainScale.Width
            gPointF(i).Y = (CDbl(colY(1 + i)) - picGainScale.Top) * picGain.ClientSize.Height / picGainScale.Height
        Next
        If bmpGain Is Nothing Then picGainCls()
        Using g As Graphics = Graphics.FromImage(bmpGain)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.DrawLines(gPen, gPointF)
        End Using
        picGain.Refresh()
    End Sub
    ''' <summary>
    ''' With bStep, X2 and Y2 are offsets from X1 and Y1 rather than end points. DrawGraph passes
    ''' (Top, Height) so the line runs from Top to Top+Height, the full picture height at one
    ''' frequency. No Refresh is called here; the line shows on the next repaint.
    ''' </summary>
    Private Sub GainLine(ByVal gPen As Pen, ByVal X1 As Single, ByVal Y1 As Single,
                         ByVal X2 As Single, ByVal Y2 As Single, Optional ByVal bStep As Boolean = False)
        If bStep Then
            X2 = (X1 + X2 - picGainScale.Left) * picGain.ClientSize.Width / picGainScale.Width
            Y2 = (Y1 + Y2 - picGainScale.Top) * picGain.ClientSize.Height / picGainScale.Height
        Else
            X2 = (X2 - picGainScale.Left) * picGain.ClientSize.Width / picGainScale.Width
            Y2 = (Y2 - picGainScale.Top) * picGain.ClientSize.Height / picGainScale.Height
        End If
        X1 = (X1 - picGainScale.Left) * picGain.ClientSize.Width / picGainScale.Width
        Y1 = (Y1 - picGainScale.Top) * picGain.ClientSize.Height / picGainScale.Height
        If bmpGain Is Nothing Then picGainCls()
        Using g As Graphics = Graphics.FromImage(bmpGain)
            g.DrawLine(gPen, X1, Y1, X2, Y2)
        End Using
    End Sub
    ''' <summary>
    ''' Phase counterpart of GainLine, with the same offset rule when bStep is set.
    ''' </summary>
    Private Sub PhaseLine(ByVal gPen As Pen, ByVal X1 As Single, ByVal Y1 As Single,
                          ByVal X2 As Single, ByVal Y2 As Single, Optional ByVal bStep As Boolean = False)
        If bStep Then
            X2 = (X1 + X2 - picPhaseScale.Left) * picPhase.ClientSize.Width / picPhaseScale.Width
            Y2 = (Y1 + Y2 - picPhaseScale.Top) * picPhase.ClientSize.Height / picPhaseScale.Height
        Else
            X2 = (X2 - picPhaseScale.Left) * picPhase.ClientSize.Width / picPhaseScale.Width
            Y2 = (Y2 - picPhaseScale.Top) * picPhase.ClientSize.Height / picPhaseScale.Height
        End If
        X1 = (X1 - picPhaseScale.Left) * picPhase.ClientSize.Width / picPhaseScale.Width
        Y1 = (Y1 - picPhaseScale.Top) * picPhase.ClientSize.Height / picPhaseScale.Height
        If bmpPhase Is Nothing Then picPhaseCls()
        Using g As Graphics = Graphics.FromImage(bmpPhase)
            g.DrawLine(gPen, X1, Y1, X2, Y2)
        End Using
    End Sub
    ''' <summary>
    ''' Phase counterpart of GainPlot; it also overwrites the caller's array with pixel coordinates.
    ''' </summary>
    Private Sub PhasePlot(ByVal gPen As Pen, ByVal gPointF() As PointF)
        Dim i As Integer
        For i = 0 To gPointF.GetUpperBound(0)
            gPointF(i).X = (gPointF(i).X - picPhaseScale.Left) * picPhase.ClientSize.Width / picPhaseScale.Width
            gPointF(i).Y = (gPointF(i).Y - picPhaseScale.Top) * picPhase.ClientSize.Height / picPhaseScale.Height
        Next
        If bmpPhase Is Nothing Then picPhaseCls()
        Using g As Graphics = Graphics.FromImage(bmpPhase)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.DrawLines(gPen, gPointF)
        End Using
        picPhase.Refresh()
    End Sub
    Private Sub PhasePlot(ByVal gPen As Pen, ByVal colX As Collection, ByVal colY As Collection)
        Dim i As Integer
        Dim num As Integer
        Dim gPointF() As PointF
        num = colX.Count
        ReDim gPointF(num - 1)
        For i = 0 To num - 1
            gPointF(i).X = (CDbl(colX(1 + i)) - picPhaseScale.Left) * picPhase.ClientSize.Width / picPhaseScale.Width
            gPointF(i).Y = (CDbl(colY(1 + i)) - picPhaseScale.Top) * picPhase.ClientSize.Height / picPhaseScale.Height
        Next
        If bmpPhase Is Nothing Then picPhaseCls()
        Using g As Graphics = Graphics.FromImage(bmpPhase)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            g.DrawLines(gPen, gPointF)
        End Using
        picPhase.Refresh()
    End Sub
    '=====================
    Default Public ReadOnly Property txtParamInit(ByVal nIndex As Integer) As XText
        Get
            ' Looks the control up by name in GroupBox1, so nIndex is 0-based and matches the
            ' suffix of txtParamInit_0..txtParamInit_9; a missing name gives Nothing.
            Return CType(GroupBox1.Controls("txtParamInit_" & nIndex), XText)
        End Get
    End Property
    Public ReadOnly Property chkFix(ByVal nIndex As Integer) As CheckBox
        Get
            ' Same name lookup for the per-coefficient "fix" check boxes, which cmdFit_Click uses
            ' to hold a coefficient constant.
            Return CType(GroupBox1.Controls("chkFix_" & nIndex), CheckBox)
        End Get
    End Property
    Public ReadOnly Property txtParamResult(ByVal nIndex As Integer) As XText
        Get
            ' Result boxes live in GroupBox2; their text, not p_fit, is what the step response,
            ' the error curve and the parameter copy read.
            Return CType(GroupBox2.Controls("txtParamResult_" & nIndex), XText)
        End Get
    End Property
    ''' <summary>
    ''' Runs a full fit: it stores a recall record, reconciles the "*cdata" weighting with the data,
    ''' checks the expression, builds a simplex of num_param+1 vertices around the start values, and
    ''' iterates reflection, expansion, contraction and shrink up to 1000 times. It then writes the
    ''' best vertex to p_fit and the result boxes and redraws.
    ''' </summary>
    Private Sub cmdFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFit.Click
        Static bCDataAsked As Boolean       '*cdataについて問い合わせをしたかどうか
        Dim Cancel As Boolean           'キャンセルされたかどうか
        Dim X_fit2 As Double, Y_fit2 As Complex
        Dim i_ss_min As Integer         'SSが最小となる頂点
        Try
            Dim vEval As String, sRecall As String
            Dim i_param As Integer, i_vertex As Integer, i_p As Integer
            Dim num_param As Integer            '係数の数
            num_param = CInt2(Eval(txtNumParam.Text).Real)
            nNumFit = CInt2(Eval(txtNumFit.Text).Real)
            ' Fitting more points than are loaded would index past the arrays, so the count is
            ' clamped.
            If nNumFit > cn Then nNumFit = cn

            'Recallバッファを設定
            sRecall = txtFunction.Text & "|" & txtNumParam.Text & "|" & txtNumFit.Text & "|" &
                     txtResult.Text & "|" & chkCData.CheckState
            Dim sum_pj As Double
            Dim sWork As String
            Dim np0() As Double, ps() As Double    'パラメータの初期値と初期頂点の幅
            Dim bUseRange() As Boolean              '初期頂点の幅が指定されているかどうか
            Dim Fit_Function As String
            Dim p_m(,) As Double
            Dim np() As Double, p_avr() As Double
            Dim i_time As Integer, i_ss_max As Integer, i_ss_max2 As Integer
            For i_param = 0 To num_param - 1
                sRecall &= "|" & txtParamInit(i_param).Text
            Next
            sRecall &= "||"
            If Len(sTFFitRecall) = 0 Then
                sTFFitRecall = sRecall
                ' The first stored record enables the backward button; a later new record enables
                ' the forward one.
                cmdRecall1.Enabled = True
            ElseIf InStr(sTFFitRecall, sRecall) = 0 Then
                sTFFitRecall &= sRecall
                cmdRecall2.Enabled = True
            End If

            '*cdataチェック---------------------
            vEval = Replace(UCase(txtResult.Text), " ", "")
            If bUseCoh Then
                'コヒーレンスで重みをつける場合で「*cdata」がないとき，追加を促すがOKならそのまま
                If InStr(vEval, "*CDATA") = 0 Then  'CDATAが無い場合
                    If chkCData.Checked Then
                        ' The weighting term is appended only to the evaluated criterion; the
                        ' criterion text box is left as the user typed it.
                        vEval &= "*cdata"
                    ElseIf Not bCDataAsked Then
                        frmMsgBox.SetFeedback()
                        Dim retAdd As MsgBoxResult = GMsgBox("コヒーレンスで重み付けるには、「*cdata」をチェックしてください。",
                                                             MsgBoxStyle.OkCancel, "", Nothing, 0)
                        bCDataAsked = frmMsgBox.Checked()
                        If retAdd = MsgBoxResult.Cancel Then Exit Sub
                    End If
                End If
            Else
                'コヒーレンスで重み付けしない場合で「*cdata」があるとき，削除を促し，キャンセルなら中止
                If InStr(vEval, "*CDATA") > 0 AndAlso Not bCDataAsked Then
                    frmMsgBox.SetFeedback()
                    Dim retDel As MsgBoxResult = GMsgBox("評価関数から「*cdata」を削除してください。",
                                                         MsgBoxStyle.OkCancel, "", Nothing, 0)
                    bCDataAsked = frmMsgBox.Checked()
                    If retDel = MsgBoxResult.Cancel Then Exit Sub
                End If
                ' Without coherence data the weighting box is forced off, so the recall record of
                ' the next run records it unchecked.
                chkCData.Checked = False
            End If

            ' Cleared here so that DrawGraph's "fit completed" error text applies only when this
            ' run reaches the end of the loop uncancelled.
            bFitted = False
            DeleteTabs(txtFunction)
            ProgressBar1.Maximum = 1000
            ProgressBar1.Value = 0

            '==TF関数のチェック
            If CheckFunc() Then Exit Sub
            cmdFit.Enabled = False
            ' With no CancelButton, Escape does not close the form during the loop; it is polled
            ' instead with GetAsyncKeyState(27), the Escape virtual-key code.
            CancelButton = Nothing

            ' Arrays are sized num_param+1 and used from index 1 to match the P1..Pn numbering.
            ReDim p_fit(num_param)              '出力用大域変数
            ReDim np0(num_param)
            ReDim ps(num_param)
            ReDim bUseRange(num_param)
            For i_param = 1 To num_param
                DeleteTabs(txtParamInit(i_param - 1))
                sWork = txtParamInit(i_param - 1).Text
                ' "start,width" text gives a start value plus the half-width of the random spread
                ' for the other vertices. A fixed coefficient gets width 0, so every vertex holds
                ' the same value; the centroid, reflection, expansion, contraction and shrink all
                ' then return that value, so it never moves.
                If Len(GetSecondParam(sWork)) > 0 Then
                    np0(i_param) = Eval(GetFirstParam(sWork)).Real
                    ps(i_param) = Eval(GetSecondParam(sWork)).Real
                    bUseRange(i_param) = True
                Else
                    np0(i_param) = Eval(sWork).Real
                End If
                If chkFix(i_param - 1).Checked Then ps(i_param) = 0 : bUseRange(i_param) = True
            Next
            '関数文字列成形(スペースを取り除く)
            Fit_Function = txtFunction.Text & ":" & vEval
            nls_Function = ""
            For i_param = 1 To Len(Fit_Function)
                If Asc(Mid(Fit_Function, i_param, 1)) > 32 Then
                    nls_Function &= Mid(Fit_Function, i_param, 1)
                End If
            Next
            If UCase(Strings.Left(nls_Function, 2)) <> "Y=" Then nls_Function = "Y=" & nls_Function

            '本体「ダウンヒルシンプレックス法」==========================================
            ReDim p_m(num_param, num_param + 1) '頂点の数はnum_param+1で0番は使わない。行0は計算用SS
            ReDim np(num_param)
            ReDim p_avr(num_param)

            'パラメータの数だけ関数呼び出し用に設定
            For i_param = 1 To num_param
                NumSet("P" & i_param, np0(i_param))
            Next

            '大域変数X,YDATAに値を設定
            NumShared("X", X_fit2)
            CmpShared("YDATA", Y_fit2)
            X_fit2 = cfreq(0)
            Y_fit2.Real = cgain(0) * Math.Cos(cphase(0))
            Y_fit2.Imag = cgain(0) * Math.Sin(cphase(0))
            Eval(nls_Function)
            ' Exit Try skips the fit but still reaches the cleanup after End Try, which restores
            ' the button and the cursor.
            If EvalError() Then Exit Try

            '標準単体の設定　頂点1に初期値を設定
            For i_param = 1 To num_param
                p_m(i_param, 1) = np0(i_param)
            Next

            '一番初めの頂点以外をランダムに設定する
            For i_vertex = 2 To num_param + 1
                For i_param = 1 To num_param
                    If bUseRange(i_param) Then
                        p_m(i_param, i_vertex) = np0(i_param) + (2 * Rnd() - 1) * ps(i_param)
                    ElseIf np0(i_param) <> 0 Then
                        p_m(i_param, i_vertex) = np0(i_param) * (0.8 + 0.4 * Rnd())
                    Else
                        p_m(i_param, i_vertex) = 2 * (Rnd() - 0.5)
                    End If
                Next
            Next

            For i_vertex = 1 To num_param + 1
                For i_p = 1 To num_param
                    np(i_p) = p_m(i_p, i_vertex)
                Next
                ' FuncSS reads p from index 1, so np(0) is ignored here and later holds the trial
                ' point's sum.
                p_m(0, i_vertex) = FuncSS(np, num_param)
            Next

            Me.Cursor = Cursors.WaitCursor
            For i_time = 1 To 1000
                ' The progress bar maximum is 1000, so the iteration number is used directly as
                ' the bar value.
                ProgressBar1.Value = i_time
                If EvalError() Then Cancel = True : Exit For
                'SSが最小、最大、2番目に大きい頂点を求める
                i_ss_max = 1 : i_ss_min = 1 : i_ss_max2 = 1
                For i_vertex = 2 To num_param + 1
                    If p_m(0, i_vertex) < p_m(0, i_ss_min) Then
                        i_ss_min = i_vertex
                    ElseIf p_m(0, i_vertex) >= p_m(0, i_ss_max) Then
                        i_ss_max2 = i_ss_max
                        i_ss_max = i_vertex
                    ElseIf p_m(0, i_vertex) > p_m(0, i_ss_max2) Then
                        i_ss_max2 = i_vertex
                    End If
                Next
                '最悪の頂点と最小の頂点のSSが等しい時は終了
                If p_m(0, i_ss_min) = p_m(0, i_ss_max) Then Exit For
                '最悪の頂点を除いた重心を算出する=============================================
                For i_param = 1 To num_param
                    sum_pj = 0
                    For i_vertex = 1 To num_param + 1
                        If i_vertex <> i_ss_max Then sum_pj += p_m(i_param, i_vertex)
                    Next
                    ' The centroid averages the num_param vertices that remain once the worst is
                    ' left out.
                    p_avr(i_param) = sum_pj / num_param    '重心
                Next
                '裏返し操作_反射　反転率=1 ================================================
                For i_param = 1 To num_param
                    ' Reflection through the centroid: np = 2·avr - worst. One-coefficient
                    ' example: avr=1, worst=3 gives np=-1.
                    np(i_param) = p_avr(i_param) + 1 * (p_avr(i_param) - p_m(i_param, i_ss_max))
                Next
                np(0) = FuncSS(np, num_param)
                ' A reflected point better than the second-worst replaces the worst vertex at
                ' once.
                If np(0) < p_m(0, i_ss_max2) Then
                    For i_p = 0 To num_param
                        p_m(i_p, i_ss_max) = np(i_p)
                    Next
                    '膨張は，最小のSSより小さいときのみ　膨張率=2
                    If np(0) < p_m(0, i_ss_min) Then
                        For i_param = 1 To num_param
                            ' Expansion doubles the step from the centroid: avr=1 and reflected -1
                            ' give -3. It is kept only if it beats the reflected point now stored
                            ' in the worst column.
                            np(i_param) = p_avr(i_param) + 2 * (np(i_param) - p_avr(i_param))
                        Next
                        np(0) = FuncSS(np, num_param)
                        If np(0) < p_m(0, i_ss_max) Then
                            'パラメータ更新
                            For i_p = 0 To num_param
                                p_m(i_p, i_ss_max) = np(i_p)
                            Next
                        End If
                    End If
                Else
                    '縮小率＝0.2
                    For i_param = 1 To num_param
                        ' Contraction moves the worst vertex 20% toward the centroid: worst=3 and
                        ' avr=1 give 2.6.
                        np(i_param) = p_m(i_param, i_ss_max) + 0.2 * (p_avr(i_param) - p_m(i_param, i_ss_max))
                    Next
                    np(0) = FuncSS(np, num_param)
                    If np(0) < p_m(0, i_ss_max2) Then
                        'パラメータ更新
                        For i_p = 0 To num_param
                            p_m(i_p, i_ss_max) = np(i_p)
                        Next
                    Else
                        '収縮　縮小率=0.2
                        For i_vertex = 1 To num_param + 1
                            For i_param = 1 To num_param
                                ' Shrink moves every vertex 20% toward the best one and rescores
                                ' it; the best vertex stays where it is but is scored again.
                                p_m(i_param, i_vertex) += 0.2 * (p_m(i_param, i_ss_min) - p_m(i_param, i_vertex))
                            Next
                            'SSを計算する
                            For i_p = 1 To num_param
                                np(i_p) = p_m(i_p, i_vertex)
                            Next
                            p_m(0, i_vertex) = FuncSS(np, num_param)
                        Next
                    End If
                End If
                ' DoEvents keeps the window responsive, so that the Escape key state can be polled
                ' between iterations.
                Application.DoEvents()
                If GetAsyncKeyState(27) < 0 Then Cancel = True : Exit For
            Next
            If Not Cancel Then  'キャンセルされなかった場合
                ' Set both when the loop runs all 1000 passes and when it stops early on equal
                ' sums; Escape or an evaluation error leaves it False.
                bFitted = True      'フラグ更新
                ProgressBar1.Value = ProgressBar1.Maximum
            End If

            For i_param = 1 To num_param
                ' i_ss_min is the best vertex as ranked at the start of the final pass.
                np(i_param) = p_m(i_param, i_ss_min)
                p_fit(i_param) = p_m(i_param, i_ss_min)
            Next
            p_fit(0) = p_m(0, i_ss_min)
            MinSS = p_m(0, i_ss_min)

            '結果を表示する
            For i_param = 0 To num_param - 1
                ' Results are shown at Single precision, and later features read back this rounded
                ' text.
                txtParamResult(i_param).Text = CStr(CSng(p_fit(i_param + 1)))
            Next
            picGainCls()
            picPhaseCls()
            ' Both plots are cleared and then redrawn with the initial curve in blue and the
            ' fitted curve in red over the data.
            DrawGraph(True, True)
            ' The "FIT" tag lets cmdOK close the dialog and Button1 enable the error-curve and
            ' copy menu items.
            cmdFit.Tag = "FIT"
        Catch ex As Exception
            GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
        VarClear()
        Me.Cursor = Cursors.Default
        CancelButton = cmdCancel
        cmdFit.Enabled = True       'フィットボタンを有効に
        cmdFit.Focus()
    End Sub
    ''' <summary>
    ''' Sums, over the first nNumFit points, the real part of nls_Function evaluated with P1..Pn
    ''' from p (1-based), X at the point's frequency, YDATA at its complex measurement and, when
    ''' coherence is loaded, CDATA at its coherence. Example: gain 2 and phase π/2 give YDATA =
    ''' 0+2j. Any exception returns 1.0E+308, so that vertex ranks worst.
    ''' </summary>
    Private Function FuncSS(ByVal p() As Double, ByVal num_p As Integer) As Double
        Dim i As Integer
        Dim SS_sub1 As Double
        Dim X_fit As Double, cdata As Double
        Dim Y_fit As Complex
        Try
            ' Clearing first removes bindings left by the previous call before the coefficients
            ' are set again.
            VarClear()
            '変数をセットする
            For i = 1 To num_p
                NumSet("P" & i, p(i))
            Next i
            '大域変数X,CDATA,YDATAに値を設定
            NumShared("X", X_fit)
            NumShared("CDATA", cdata)
            CmpShared("YDATA", Y_fit)
            If bUseCoh Then
                For i = 0 To nNumFit - 1
                    X_fit = cfreq(i)
                    cdata = ccoh(i)
                    Y_fit.Real = cgain(i) * Math.Cos(cphase(i))
                    Y_fit.Imag = cgain(i) * Math.Sin(cphase(i))
                    SS_sub1 += Eval(nls_Function).Real
                Next i
            Else
                For i = 0 To nNumFit - 1
                    X_fit = cfreq(i)
                    Y_fit.Real = cgain(i) * Math.Cos(cphase(i))
                    Y_fit.Imag = cgain(i) * Math.Sin(cphase(i))
                    SS_sub1 += Eval(nls_Function).Real
                Next i
            End If
        Catch ex As Exception
            SS_sub1 = 1.0E+308
        End Try
        VarClear()
        FuncSS = SS_sub1
    End Function
    ''' <summary>
    ''' Evaluates the model on a geometric frequency grid and draws gain and phase: in blue with the
    ''' start values when bDrawInit or chkFuncInit asks for it, and in red with p_fit plus the data
    ''' and a cutoff marker when bDrawFitted is set.
    ''' </summary>
    Private Sub DrawGraph(ByVal bDrawFitted As Boolean, ByVal bDrawInit As Boolean)
        VarClear()
        Dim xmin As Double, xmax As Double, x As Double
        Try
            '=== スケールの設定
            SetPictureScale()
            xmin = Eval(txtMinX.Text).Real
            xmax = Eval(txtMaxX.Text).Real
            '=== 関数TFを取得
            Dim func As String = txtFunction.Text
            ' Only the local x is changed inside the sweep loops below.
            NumShared("X", x)
            '=== 変数 P1,P2,P3,...の設定
            Dim num_param As Integer         '係数の数
            Dim i As Integer
            num_param = CInt2(Eval(txtNumParam.Text).Real)
            For i = 0 To num_param - 1
                ' Only the part before any comma is used, so an initial "value,width" entry plots
                ' at its value.
                NumSet("P" & i + 1, Eval(GetFirstParam(txtParamInit(i).Text)).Real)
            Next
            '=== 位相の定数はプロットの時に使用する
            Dim sign2 As Double '位相反転用
            If chkPhaseFlip.Checked Then sign2 = -1 Else sign2 = 1
            '=== 関数初期値を青で描画
            If (chkFuncInit.Checked Or bDrawInit) Then
                Dim y As Complex
                Dim colX As New Collection, colGain As New Collection, colPhase As New Collection
                x = xmin
                Do
                    ' When the expression assigns Y, its value is read back from Y; otherwise the
                    ' expression's own result is the curve point.
                    If bYUsed Then Eval(func) : y = CmpGet("Y") Else y = Eval(func)
                    colX.Add(Math.Log(x))
                    colGain.Add(Math.Log(CAbs(y)))
                    colPhase.Add(Math.Atan2(sign2 * y.Imag, sign2 * y.Real))
                    ' Multiplying by 1.01 spaces the samples evenly on the log axis; xmin=1 and
                    ' xmax=10 give about ln10/ln1.01 ≈ 232 points.
                    x *= 1.01
                Loop While x < xmax
                GainPlot(Pens.Blue, colX, colGain)
                PhasePlot(Pens.Blue, colX, colPhase)
            End If
            '=== フィッティング結果を描画
            If bDrawFitted Then
                ' The dotted line marks the frequency of the last point included in the fit and is
                ' drawn only when some loaded points were left out.
                If nNumFit < cn Then
                    Using p As Pen = New Pen(Color.Red)
                        p.DashStyle = Drawing2D.DashStyle.Dot
                        Call GainLine(p, Math.Log(cfreq(nNumFit - 1)), picGainScale.Top,
                                      0, picGainScale.Height, True)
                        Call PhaseLine(p, Math.Log(cfreq(nNumFit - 1)), picPhaseScale.Top,
                                       0, picPhaseScale.Height, True)
                    End Using
                End If
                ' DrawDataPoints also refreshes both pictures, which brings the dotted marker
                ' lines on screen.
                DrawDataPoints() 'データ点を黒色で描画
                For i = 1 To num_param
                    NumSet("P" & i, p_fit(i))
                Next i

                Dim y As Complex
                Dim colX As New Collection, colGain As New Collection, colPhase As New Collection
                x = xmin
                Do
                    If bYUsed Then Eval(func) : y = CmpGet("Y") Else y = Eval(func)
                    colX.Add(Math.Log(x))
                    colGain.Add(Math.Log(CAbs(y)))
                    colPhase.Add(Math.Atan2(sign2 * y.Imag, sign2 * y.Real))
                    x *= 1.01
                Loop While x < xmax
                GainPlot(Pens.Red, colX, colGain)
                PhasePlot(Pens.Red, colX, colPhase)

            End If
            VarClear()
        Catch ex As Exception
            VarClear()
            ' The longer message is shown only when drawing a completed fit fails, and it points
            ' the user at the X range.
            If bDrawFitted And bFitted Then
                GMsgBox(ex.Message & "<BR>フィッティングは完了しましたが、関数グラフの描画でエラーが発生しました。<BR>グラフのXの範囲を調節してみてください。",
                         MsgBoxStyle.Exclamation, "", Nothing, 0)
            Else
                GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds a conjugate-symmetric spectrum from the measured data (bin i = point i-1), optionally
    ''' tapers it or replaces it with the fitted model above a cutoff bin, sets the DC bin,
    ''' inverse-transforms it, and copies the impulse or accumulated step response to the clipboard,
    ''' scaled by 1/nFft.
    ''' </summary>
    Private Sub cmdStep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStep.Click
        Static sStepArgs As String          '最後に使ったステップ応答の引数
        Dim v As String
        Dim nNp As Integer  'ステップ応答FFT長 = 2のnNp乗 になる
        Dim nFft As Integer 'FFT長 = 2のnNp乗
        Dim nStartFilter As Integer     '高域遮断
        Dim nSign As Integer    '強制的に正の応答にしたいときは 1 を負にしたいとき は -1 を指定
        Dim nUseFit As Integer  '高域遮断箇所以上にフィッティングデータを使うなら 1 を指定
        Dim nImpRes As Integer  'インパルス応答を返す場合は 1 を指定
        Dim reScale As Double   '高域遮断したときの応答に対するスケール
        Dim i As Integer, j As Integer
        Dim ReX() As Double, ImX() As Double
        Dim Func As String
        Dim vBuf As String
        Dim dGainSum As Double, nCount As Integer
        Dim cValue As Complex
        Dim k As Integer
        Try
            If cn < 2 Then Exit Sub
            ' Bins are placed at multiples of the first frequency, so the data must start at the
            ' fundamental: the second frequency must be twice the first within 0.1%, for example
            ' 10 and 20.
            If Math.Abs((2 * cfreq(0) - cfreq(1)) / cfreq(1)) > 0.001 Then
                GMsgBox("ステップ応答を計算するには、基本周波数からデータが並んでいる必要があります。",
                        MsgBoxStyle.Information, "", Nothing, 0)
                Exit Sub
            End If
            Const ctxt As String = "ステップ応答計算を計算してクリップボードにコピーします。<br 2>" &
                              "引数 np [,hcpt] [,posneg] [,usefit] [,impres]<BR 2>" &
                              "np: FFT長 = 2<sup>np</sup><br>" &
                              "hcpt: 高域遮断フィルタをかけ始める点数<br>" &
                              "posneg: 強制的に正(1)または負(-1)のステップ応答を計算<br>" &
                              "usefit: 高域遮断箇所以上にフィッティングデータを使う(1)<br>" &
                              "impres=1: インパルス応答を返す<br>" &
                              "impres=2: 負を含めたインパルス応答を返す"
            ' The default is "10"; the last accepted argument text is offered again on the next
            ' click.
            v = Narrow(GInputBox(Nothing, ctxt, "", sStepArgs, "10", "", False))
            If Len(v) = 0 Then Exit Sub
            sStepArgs = v
            ' GetParamComma is called repeatedly on the same v to take the comma-separated fields
            ' in order; a cutoff of 0 is treated as no cutoff.
            nNp = CInt2(Eval(GetParamComma(v)).Real)
            ' nNp=10 gives nFft=1024, with bins 1..512 taken from the data.
            nFft = CInt2(2 ^ nNp)
            nStartFilter = CInt2(Eval(GetParamComma(v)).Real)
            If nStartFilter = 0 Then nStartFilter = nFft
            nSign = CInt2(Eval(GetParamComma(v)).Real)
            nUseFit = CInt2(Eval(GetParamComma(v)).Real)
            nImpRes = CInt2(Eval(GetParamComma(v)).Real)
            ReDim ReX(nFft - 1)
            ReDim ImX(nFft - 1)
            'フィッティングデータをコピー
            reScale = 1
            Func = txtFunction.Text
            For j = 0 To CInt2(Eval(txtNumParam.Text).Real) - 1
                vBuf = txtParamResult(j).Text
                ' Coefficients come from the result boxes, so the model uses the displayed,
                ' rounded fit.
                NumSet("P" & j + 1, Eval(vBuf).Real)
            Next
            If nStartFilter < nFft And nUseFit <> 0 Then
                NumSet("X", cfreq(0) * nStartFilter)
                cValue = Eval(Func)
                If bYUsed Then cValue = CmpGet("Y")
                ' The average uses up to 21 measured gains centred on the cutoff bin, skipping
                ' indices outside the data.
                For k = nStartFilter - 10 To nStartFilter + 10
                    If k >= 0 AndAlso k < cn Then dGainSum += cgain(k) : nCount += 1
                Next k
                ' Scales the model to the data at the cutoff: the mean measured gain over indices
                ' cutoff-10..cutoff+10 that lie inside the data, divided by |H| at the frequency
                ' cfreq(0)·cutoff. Example: mean 0.5 and |H| = 0.4 give 1.25.
                reScale = Math.Abs(dGainSum / nCount) / CAbs(cValue.Real, cValue.Imag)
            End If
            For i = 1 To CInt2(nFft / 2)
                j = i - 1
                If j < cn Then
                    ReX(i) = cgain(j) * Math.Cos(cphase(j))
                    ImX(i) = cgain(j) * Math.Sin(cphase(j))
                    ReX(nFft - i) = ReX(i)
                    ImX(nFft - i) = -ImX(i)
                End If
                ' Above the cutoff the bin is either the scaled model at cfreq(0)·i or the
                ' measured value times a factor that starts at 1 and falls by 2% per bin (1, 0.98,
                ' 0.9604, ...); the mirror bin is then set to the conjugate again.
                If i > nStartFilter Then
                    If nUseFit <> 0 Then
                        NumSet("X", cfreq(0) * i)
                        If bYUsed Then Eval(Func) : cValue = CmpGet("Y") Else cValue = Eval(Func)
                        ReX(i) = reScale * cValue.Real
                        ImX(i) = reScale * cValue.Imag
                    Else
                        ReX(i) = ReX(i) * reScale
                        ImX(i) = ImX(i) * reScale
                        reScale = reScale * 0.98
                    End If
                    ReX(nFft - i) = ReX(i)
                    ImX(nFft - i) = -ImX(i)
                End If
            Next i
            If nSign > 0 Then
                ' The DC bin takes the magnitude of bin 1, with the sign forced by posneg, or
                ' taken from the sign of Re(bin 1) when posneg is 0. Example: bin 1 = -3+4j gives
                ' |.| = 5 and, with posneg 0, DC = -5.
                ReX(0) = Math.Sqrt(ReX(1) * ReX(1) + ImX(1) * ImX(1))
            ElseIf nSign < 0 Then
                ReX(0) = -Math.Sqrt(ReX(1) * ReX(1) + ImX(1) * ImX(1))
            Else
                ReX(0) = Math.Sign(ReX(1)) * Math.Sqrt(ReX(1) * ReX(1) + ImX(1) * ImX(1))
            End If
            ' The modified spectrum is plotted in green only when a cutoff was applied, and before
            ' the transform overwrites the arrays.
            If nStartFilter < nFft Then DrawHCut(ReX, ImX, CInt2(nFft / 2))
            fft_ifft.initfftdbl(nNp)
            ' The time signal is read back from ReX after this call.
            fft_ifft.fftdbl(ReX, ImX, fft_ifft.FftFlagConstants.FLAG_IFFT)
            If nImpRes = 0 Then
                ' A running sum over samples 0..nFft/2 turns the impulse response into a step
                ' response; impres 1 or 2 skips it.
                For i = 1 To CInt2(nFft / 2)
                    ReX(i) = ReX(i - 1) + ReX(i)
                Next
            End If
            Dim S As New StringBuilder
            ' impres 2 first lists the upper half as negative-time samples, giving nFft lines in
            ' all (511 + 513 for nFft=1024); otherwise nFft/2+1 lines are copied.
            If nImpRes = 2 Then
                For i = CInt2(nFft / 2) + 1 To nFft - 1
                    S.AppendLine(CStr(CSng(ReX(i) / nFft)))
                Next i
            End If
            For i = 0 To CInt2(nFft / 2)
                S.AppendLine(CStr(CSng(ReX(i) / nFft)))
            Next i
            If ClearClipboard(ClipboardConstants.Text) Then
                Clipboard.SetText(S.ToString())
            End If
        Catch ex As Exception
            GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Plots bins 1..n-1 of the spectrum at frequencies cfreq(0)·i, so the arrays must hold at
    ''' least n entries and n must be at least 2.
    ''' </summary>
    Private Sub DrawHCut(ByVal xr() As Double, ByVal xi() As Double, ByVal n As Integer)
        Dim i As Integer
        Dim gPointF() As PointF
        Dim sign2 As Double '位相反転用
        SetPictureScale()
        If chkPhaseFlip.Checked Then sign2 = -1 Else sign2 = 1
        ReDim gPointF(n - 2)
        For i = 1 To n - 1
            gPointF(i - 1).X = Math.Log(cfreq(0) * i)
            gPointF(i - 1).Y = Math.Log(CAbs(xr(i), xi(i)))
        Next i
        Call GainPlot(Pens.Green, gPointF)
        For i = 1 To n - 1
            gPointF(i - 1).X = Math.Log(cfreq(0) * i)
            gPointF(i - 1).Y = Math.Atan2(sign2 * xi(i), sign2 * xr(i))
        Next i
        Call PhasePlot(Pens.Green, gPointF)
    End Sub

    ''' <summary>
    ''' The index is 1-based like p_fit; index 0 returns the best criterion sum rather than a
    ''' coefficient.
    ''' </summary>
    Public Function FitValue(ByVal nIndex As Integer) As Double
        'フィッティング結果を返す
        'nIndex: パラメータ番号(1,2,3,...)
        Return p_fit(nIndex)
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' An empty tag means no fit has completed yet: the user is offered a fit, and the
            ' dialog stays open either way.
            If Len(cmdFit.Tag) = 0 Then
                If GMsgBox("フィッティングを実行します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Ok Then
                    cmdFit.PerformClick()
                End If
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Each entry is "function|criterion|count|init1|...|initN"; the function part is also the text
    ''' shown in the combo box.
    ''' </summary>
    Private FitFunctions As New Collection
    Private Sub UpdateFunctionList()
        Dim i As Integer, v As String
        With txtFunction.Items
            .Clear()
            For Each v In FitFunctions
                i = InStr(v, "|")
                ' Entries without "|" are not listed.
                If i > 0 Then .Add(Strings.Left(v, i - 1))
            Next
        End With
    End Sub

    Private Sub txtFunction_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFunction.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F2 Then
            ControlF2Edit(txtFunction, "関数 Y=H(X) の設定", "")
        End If
    End Sub

    ''' <summary>
    ''' Loads the preset whose function part matches the selected text: the criterion goes to
    ''' txtResult, the count to txtNumParam, and the start values to the initial-value boxes.
    ''' </summary>
    Private Sub txtFunction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFunction.SelectedIndexChanged
        Dim i As Integer, v As String, vFunc As String
        If Not bLoaded Then Exit Sub
        vFunc = txtFunction.Text
        For Each v In FitFunctions
            i = InStr(v, "|")
            If Strings.Left(v, i - 1) = vFunc Then
                Dim vals() As String = Split(v, "|")
                txtResult.Text = vals(1)
                txtNumParam.Text = vals(2)
                For i = 0 To CInt2(Val(vals(2))) - 1
                    Me.txtParamInit(i).Text = vals(3 + i)
                Next
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Exactly ten coefficient slots exist (indices 0..9); changing the count enables the first
    ''' nNumParam of them and clears every result and fix mark.
    ''' </summary>
    Private Sub txtNumParam_SpinTextChanged() Handles txtNumParam.SpinTextChanged
        Dim i As Integer, nNumParam As Integer
        If Not bLoaded Then Exit Sub
        nNumParam = CInt2(txtNumParam.Value)
        For i = 0 To 9
            Me.txtParamInit(i).Enabled = (i < nNumParam)
            Me.txtParamResult(i).Text = ""  '結果をクリアしておく
            Me.txtParamResult(i).Enabled = (i < nNumParam)
            chkFix(i).Checked = False       '固定をクリアしておく
        Next
    End Sub

    Private Sub cmdInitial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInitial.Click
        If CheckFunc() Then Exit Sub
        ' Draws only the blue initial curve over the existing picture, without clearing it first.
        DrawGraph(False, True)
    End Sub

    Private Sub frmTFFit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 AndAlso e.Shift Then
            frmMain.AlphaHide()
        End If
    End Sub

    Private Sub txtParamInit_BeginF2Edit(ByVal sender As XText, ByRef WindowTitle As String, ByRef Prompt As String) Handles txtParamInit_0.BeginF2Edit, txtParamInit_1.BeginF2Edit, txtParamInit_2.BeginF2Edit, txtParamInit_3.BeginF2Edit, txtParamInit_4.BeginF2Edit, txtParamInit_5.BeginF2Edit, txtParamInit_6.BeginF2Edit, txtParamInit_7.BeginF2Edit, txtParamInit_8.BeginF2Edit, txtParamInit_9.BeginF2Edit
        Dim i As Integer
        ' The control name ends in a single digit 0..9, which is shown to the user as the 1-based
        ' coefficient number.
        i = CInt2(Val(Strings.Right(sender.Name, 1)))
        Prompt = "係数 P" & i + 1 & " の初期値を入力してください。"
    End Sub

    Private Sub txtResult_BeginF2Edit(ByVal sender As XText, ByRef WindowTitle As String, ByRef Prompt As String) Handles txtResult.BeginF2Edit
        Prompt = "評価関数を入力してください。"
    End Sub

    ''' <summary>
    ''' Saves the current settings as a preset in FitFunctions format; an entry identical to an
    ''' existing one is not added again.
    ''' </summary>
    Private Sub MenuSaveFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSaveFunc.Click
        Dim newFunc As String, i As Integer
        Dim nNum As Integer
        Dim HasFunc As Boolean
        nNum = CInt2(Val(txtNumParam.Text))
        newFunc = txtFunction.Text & "|" & txtResult.Text & "|" & nNum
        For i = 0 To nNum - 1
            newFunc &= "|" & txtParamInit(i).Text
        Next
        Dim v As String
        For Each v In FitFunctions
            If v = newFunc Then
                HasFunc = True
                Exit For
            End If
        Next
        If Not HasFunc Then
            FitFunctions.Add(newFunc)
            UpdateFunctionList()
            SaveFunctions()
        End If
    End Sub

    Private Sub MenuDeleteFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDeleteFunc.Click
        If FitFunctions.Count = 0 Then
            GMsgBox("現在、リストに関数はありません。ただし、既定の幾つかの関数は次回表示時に" &
                    "再度読み込まれます。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        Dim v As String, i As Integer, l As String = "", c As Integer
        Dim j As Integer, k As Integer, NewFuncs As Collection
        For Each v In FitFunctions
            i = InStr(v, "|")
            c += 1
            l = l & c & ". " & Strings.Left(v, i - 1) & vbCrLf
        Next
        l = l & vbCrLf & "削除する関数を番号で指定してください。"
        ' The number typed matches the 1-based order of the listed entries; any other value,
        ' including 0 from empty input, keeps every entry, and the list is still saved.
        j = CInt2(Val(Narrow(GInputBox(Nothing, l, "", "", "", "", False))))
        NewFuncs = New Collection
        For k = 1 To FitFunctions.Count
            If k <> j Then NewFuncs.Add(CStr(FitFunctions(k)))
        Next
        FitFunctions = NewFuncs
        UpdateFunctionList()
        SaveFunctions()
    End Sub

    Private Sub MenuErrorCurve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuErrorCurve.Click
        ' Fills the parameter choice with P1..Pn and points CallingForm at this form only while
        ' the modal dialog is open.
        CenterAlign(CType(frmErrorCurve, Form), DLG_VERTPOS.DVP_Center)
        With frmErrorCurve
            With .cmbParamName
                With .Items
                    .Clear()
                    For i As Integer = 1 To CInt2(Val(txtNumParam.Text))
                        .Add("P" & i)
                    Next
                End With
                .SelectedIndex = 0
            End With
            .CallingForm = Me
            .ShowDialog(Me)
            .CallingForm = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Adds four built-in presets when the list is empty and selects the first one (bLoaded is set
    ''' before that, so the selection handler fills the fields). It then merges the saved entries
    ''' list1..listN, skipping exact duplicates.
    ''' </summary>
    Private Sub frmTFFit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If FitFunctions.Count = 0 Then
            With FitFunctions
                .Add("P1/(1+X/P2*1j)*exp(-2j*pi*X*P3)|abs(log(ydata/y))^2/x|3|1|0.1|0.5")
                .Add("P1/(1+2*P3*X/P2*1j+(X/P2*1j)^2)*exp(-2j*pi*X*P4)|abs(log(ydata/y))^2/x|4|1|0.1|1.2|0.5")
                .Add("P1*(1+X/P2*1j)*exp(-2j*pi*X*P3)|abs(log(ydata/y))^2/x|3|1|0.1|0.5")
                .Add("P1*(1+X/P2*1j)/(1+X/P3*1j)^2*exp(-2j*pi*X*P4)|abs(log(ydata/y))^2/x|4|1|0.1|1|0.5")
                UpdateFunctionList()
                bLoaded = True
                '初期値の内容を更新する
                txtFunction.SelectedIndex = 0
            End With
        End If
        Dim num As Integer = CInt2(Val(GetSetting("メタファイル コンポーザ", "FitTF", "list", "0")))
        If num <> 0 Then
            Dim i As Integer, v As String
            For i = 1 To num
                v = GetSetting("メタファイル コンポーザ", "FitTF", "list" & i, "")
                Dim HasV As Boolean = False
                For Each v1 As String In FitFunctions
                    If v1 = v Then HasV = True : Exit For
                Next
                If Not HasV Then FitFunctions.Add(v)
            Next
            UpdateFunctionList()
        End If
    End Sub
    Private Sub SaveFunctions()
        Dim num As Integer, i As Integer
        num = FitFunctions.Count
        ' Writes the count and then one key per entry; Load reads only as many keys as the count
        ' says.
        SaveSetting("メタファイル コンポーザ", "FitTF", "list", CStr(num))
        If num > 0 Then
            For i = 1 To num
                SaveSetting("メタファイル コンポーザ", "FitTF", "list" & i, CStr(FitFunctions(i)))
            Next
        End If
    End Sub

    Private Sub frmTFFit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveFunctions()
    End Sub

    ''' <summary>
    ''' Sweeps one coefficient over 1001 values between the dialog's min and max, with the others
    ''' held at the displayed results, and plots the criterion sum against it. A red line marks the
    ''' fitted value and blue lines mark where the sum crosses 100% + error width; mode 1 also
    ''' copies the value/sum pairs.
    ''' </summary>
    Public Sub DoErrorCurve(ByVal nMode As Integer)
        'パラメータの変化率に対するSSの変化率を計算する
        'Param:  計算対象パラメータ
        'Percent:    TRUE ならば SS をパーセントで表示
        'AutoScale:  TRUE ならば 縦軸の範囲を自動的に設定
        'mode:   0  グラフの描画のみ
        '        1   データをクリップボードにコピーする

        Dim n As Integer = CInt2(Val(txtNumParam.Text))
        ' Indexed from 1, as FuncSS expects; p(0) is unused.
        Dim p(n) As Double
        Dim i As Integer
        Dim x, ssm, p_mm As Double
        For i = 0 To n - 1
            p(i + 1) = Eval(txtParamResult(i).Text).Real
        Next i

        With frmErrorCurve
            Dim bPercent As Boolean = .optPercent.Checked
            Dim bAutoScale As Boolean = .chkAutoScale.Checked
            Dim dMin As Double = Eval(.txtParamMin.Text).Real
            Dim dMax As Double = Eval(.txtParamMax.Text).Real
            Dim dDenom As Double = (dMax - dMin) / 1000
            Dim nParam As Integer = .cmbParamName.SelectedIndex + 1
            Dim nMin As Double = Eval(.txtMinPercent.Text).Real
            Dim nMax As Double = Eval(.txtMaxPercent.Text).Real
            Dim dScaleX As Double = .PictureBox1.ClientSize.Width / (dMax - dMin)
            Dim nHeight As Integer = .PictureBox1.ClientSize.Height  'ピクチャボックスの高さ
            Dim nErrorWidth As Double = Eval(.txtErrorWidth.Text).Real
            If nParam > 0 AndAlso dMax <> dMin Then
                p_mm = p(nParam)
                ' Reference sum at the displayed results; the percentage display and the
                ' error-band test are relative to it.
                ssm = FuncSS(p, n)     '最小二乗法のフィッティングのSS
                Dim drawList() As Single, drawX As Single
                Dim scale As Double
                drawX = dScaleX * (p_mm - dMin)

                ReDim drawList(1000)
                i = 0
                Do
                    'パラメータが最小二乗法から外れたときに関数呼び出し
                    p(nParam) = dMin + i * (dMax - dMin) / 1000
                    drawList(i) = FuncSS(p, n)
                    i += 1
                Loop Until i > 1000
                If bPercent Then
                    For i = 0 To 1000
                        drawList(i) = 100 * drawList(i) / ssm
                    Next
                    ssm = 100
                End If
                If bAutoScale Then
                    ' Auto-scale bounds cover the reference and all samples, are widened by ±1
                    ' when flat, and are written back to the dialog.
                    nMin = ssm : nMax = ssm
                    For i = 0 To 1000
                        If drawList(i) > nMax Then nMax = drawList(i)
                        If drawList(i) < nMin Then nMin = drawList(i)
                    Next
                    If nMin = nMax Then nMin -= 1 : nMax += 1
                    frmErrorCurve.txtMinPercent.Text = CStr(CSng(nMin))
                    frmErrorCurve.txtMaxPercent.Text = CStr(CSng(nMax))
                End If
                ' scale is negative, so Y = scale·(v - nMax) puts nMax at row 0 and nMin at row
                ' nHeight.
                scale = nHeight / (nMin - nMax)
                Dim drawListF() As PointF = New PointF(1000) {}
                Dim stbuf As New StringBuilder
                For i = 0 To 1000
                    x = dMin + i * (dMax - dMin) / 1000
                    drawListF(i).X = dScaleX * (x - dMin)
                    drawListF(i).Y = scale * (drawList(i) - nMax)
                    If nMode = 1 Then stbuf.AppendLine(CType(x, Single) & vbTab & drawList(i))
                Next

                ' Absolute sums are converted to percent only after drawing, so the band test
                ' below always works in percent.
                If Not bPercent Then
                    For i = 0 To 1000
                        drawList(i) = 100 * drawList(i) / ssm
                    Next
                End If

                '-- 誤差パーセントを表示
                Dim errp1 As Boolean, errp2 As Boolean, errx1 As Double, errx2 As Double
                ' errx1 is the first sample below 100 + width and errx2 the first sample after
                ' that which is back at or above it. Example: width 10, p_mm=2, errx1=1.9 and
                ' errx2=2.1 give 100·0.2/2 = 10 (%).
                For i = 0 To 1000
                    If drawList(i) < 100 + nErrorWidth Then
                        If Not errp1 Then
                            errp1 = True
                            errx1 = dMin + i * (dMax - dMin) / 1000
                        End If
                    End If
                    If errp1 Then
                        If drawList(i) >= 100 + nErrorWidth Then
                            If Not errp2 Then
                                errp2 = True
                                errx2 = dMin + i * (dMax - dMin) / 1000
                            End If
                        End If
                    End If
                Next
                ' Draws directly onto the dialog's picture box, unlike the main plots, which keep
                ' a cached bitmap.
                Using g As Graphics = frmErrorCurve.PictureBox1.CreateGraphics()
                    g.Clear(Color.White)
                    g.DrawLines(Pens.Black, drawListF)
                    g.DrawLine(Pens.Red, drawX, 0, drawX, nHeight)
                    If errp1 Then
                        drawX = dScaleX * (errx1 - dMin)
                        g.DrawLine(Pens.Blue, drawX, 0, drawX, nHeight)
                    End If
                    If errp2 Then
                        drawX = dScaleX * (errx2 - dMin)
                        g.DrawLine(Pens.Blue, drawX, 0, drawX, nHeight)
                    End If
                End Using
                If errp1 And errp2 Then
                    x = 100 * Math.Abs((errx2 - errx1) / p_mm)
                    frmErrorCurve.txtErrorParam.Text = CStr(CSng(x))
                Else
                    ' Shown when the sweep range does not reach both edges of the band.
                    frmErrorCurve.txtErrorParam.Text = "横軸範囲不足"
                End If
                If nMode = 1 Then If ClearClipboard(ClipboardConstants.Text) Then Clipboard.SetText(stbuf.ToString())
            End If
        End With
    End Sub

    Private Sub MenuEditFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditFunc.Click
        ControlF2Edit(txtFunction, "関数 Y=H(X) の設定", "")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Error-curve and parameter-copy items need a completed fit, which is marked by the "FIT"
        ' tag.
        MenuErrorCurve.Enabled = (CStr(cmdFit.Tag) = "FIT")
        MenuCopyParams.Enabled = (CStr(cmdFit.Tag) = "FIT")
        MenuMouse.Show(Control.MousePosition)
    End Sub

    Private Sub MenuCopyParams_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCopyParams.Click
        Dim nParam As Integer, i As Integer
        nParam = CInt2(Val(txtNumParam.Text))
        Dim stbuf As New StringBuilder
        For i = 0 To nParam - 1
            ' Copies the displayed result text as it appears, one coefficient per line.
            stbuf.AppendLine(txtParamResult(i).Text)
        Next
        If ClearClipboard(ClipboardConstants.Text) Then
            Clipboard.SetText(stbuf.ToString())
        End If
    End Sub

    Private Sub frmTFFit_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Bit 0 of pubAOStyle mirrors chkAOStyle and bit 1 mirrors chkAOColor; they are read when
        ' the form gains focus and written back when it loses it.
        chkAOStyle.Checked = ((pubAOStyle And 1) > 0)
        chkAOColor.Checked = ((pubAOStyle And 2) > 0)
    End Sub

    Private Sub frmTFFit_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        pubAOStyle = CCheck(chkAOStyle.Checked) + 2 * CCheck(chkAOColor.Checked)
    End Sub

    Private Sub txtMinX_SpinDown(ByRef bHandled As Boolean) Handles txtMinX.SpinDown
        ' Spin buttons on the axis limits step by decades (100 becomes 10 or 1000); bHandled tells
        ' the control not to apply its own step.
        txtMinX.Text = LogStr(0.1 * Eval(txtMinX.Text).Real)
        bHandled = True
    End Sub

    Private Sub txtMinX_SpinUp(ByRef bHandled As Boolean) Handles txtMinX.SpinUp
        txtMinX.Text = LogStr(10 * Eval(txtMinX.Text).Real)
        bHandled = True
    End Sub

    Private Sub txtMaxX_SpinDown(ByRef bHandled As Boolean) Handles txtMaxX.SpinDown
        txtMaxX.Text = LogStr(0.1 * Eval(txtMaxX.Text).Real)
        bHandled = True
    End Sub

    Private Sub txtMaxX_SpinUp(ByRef bHandled As Boolean) Handles txtMaxX.SpinUp
        txtMaxX.Text = LogStr(10 * Eval(txtMaxX.Text).Real)
        bHandled = True
    End Sub

    Private Sub txtMinY_SpinDown(ByRef bHandled As Boolean) Handles txtMinY.SpinDown
        txtMinY.Text = LogStr(0.1 * Eval(txtMinY.Text).Real)
        bHandled = True
    End Sub

    Private Sub txtMinY_SpinUp(ByRef bHandled As Boolean) Handles txtMinY.SpinUp
        txtMinY.Text = LogStr(10 * Eval(txtMinY.Text).Real)
        bHandled = True
    End Sub

    Private Sub cmdCopyData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyData.Click
        Dim stbuf As New StringBuilder, i As Integer
        Try
            ' Each row is frequency, gain and phase, tab-separated, with coherence as a fourth
            ' column when it is loaded.
            If bUseCoh Then
                For i = 0 To cn - 1
                    stbuf.AppendLine(cfreq(i) & vbTab & cgain(i) & vbTab & cphase(i) & vbTab & ccoh(i))
                Next
            Else
                For i = 0 To cn - 1
                    stbuf.AppendLine(cfreq(i) & vbTab & cgain(i) & vbTab & cphase(i))
                Next
            End If
            If ClearClipboard(ClipboardConstants.Text) Then
                Clipboard.SetText(stbuf.ToString())
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the current settings in the same record format cmdFit_Click stores, finds that
    ''' exact record among the "||"-split records, and loads the previous or next one with
    ''' wrap-around. If nothing matches, idx stays 0 and the first record is loaded.
    ''' </summary>
    Private Sub Recall(ByVal nDirection As Integer)
        '最後に使った値を使う
        'nDirection=0の場合、以前の設定、nDirection=1の場合、以降の設定
        '最後まできている場合は先頭に戻る
        Dim i As Integer, idx As Integer
        Dim num_param As Integer
        num_param = CInt2(Eval(txtNumParam.Text).Real)
        Dim cur As String = txtFunction.Text & "|" & txtNumParam.Text & "|" & txtNumFit.Text & "|" &
                     txtResult.Text & "|" & chkCData.CheckState
        For i = 0 To num_param - 1
            cur &= "|" & txtParamInit(i).Text
        Next
        Dim vallist As String()
        ' The buffer ends in "||", so the split leaves an empty last element; UBound-1 is the last
        ' real record. Example records A and B give {A, B, ""}: going back from A loads B, and
        ' going forward from B hits the empty element and falls back to A.
        vallist = Split(sTFFitRecall, "||")
        For i = 0 To UBound(vallist)
            If vallist(i) = cur Then
                If nDirection = 0 Then
                    If i > 0 Then
                        idx = i - 1
                    Else
                        idx = UBound(vallist) - 1
                    End If
                Else
                    If i < UBound(vallist) Then
                        idx = i + 1
                    Else
                        idx = 0
                    End If
                End If
                Exit For
            End If
        Next
        If Len(vallist(idx)) = 0 Then idx = 0    '最後の空要素の場合 idx=0
        cur = vallist(idx)
        Dim vals As String() = Split(cur, "|")
        txtFunction.Text = vals(0)
        txtNumParam.Text = vals(1)
        txtNumFit.Text = vals(2)
        txtResult.Text = vals(3)
        ' Field 4 holds the numeric CheckState value that was stored.
        chkCData.CheckState = CInt2(vals(4))
        For i = 5 To UBound(vals)
            txtParamInit(i - 5).Text = vals(i)
        Next
    End Sub

    Private Sub cmdRecall1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRecall1.Click
        Recall(0)
    End Sub

    Private Sub cmdRecall2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRecall2.Click
        Recall(1)
    End Sub

    Private Sub txtMaxY_SpinDown(ByRef bHandled As Boolean) Handles txtMaxY.SpinDown
        txtMaxY.Text = LogStr(0.1 * Eval(txtMaxY.Text).Real)
        bHandled = True
    End Sub

    Private Sub txtMaxY_SpinUp(ByRef bHandled As Boolean) Handles txtMaxY.SpinUp
        txtMaxY.Text = LogStr(10 * Eval(txtMaxY.Text).Real)
        bHandled = True
    End Sub
    ''' <summary>
    ''' Formats a spin-step result: 0 becomes "1" so that later ×10 and ×0.1 steps still change the
    ''' value, a result starting with "." gets a leading "0", and any conversion error falls back to
    ''' plain CStr.
    ''' </summary>
    Private Function LogStr(ByVal v As Double) As String
        On Error Resume Next
        If v = 0 Then
            LogStr = "1"
        Else
            LogStr = CStr(v)
            If Strings.Left(LogStr, 1) = "." Then LogStr = "0" & LogStr
        End If
        If Err.Number <> 0 Then LogStr = CStr(v)
    End Function

End Class
