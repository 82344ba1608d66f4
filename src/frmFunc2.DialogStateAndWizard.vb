' Lets the user define a curve either as Y = F(X) or parametrically as X = F(T), Y = G(T), with
' DialogUpdate switching the labels, icon and second formula box between those modes. OK stays
' enabled only while every required text box is non-empty, and this is rechecked after each edit.
' OrgDataCount sizes the X and Y data arrays, which are then filled through the indexed
' properties. The wizard button first looks on the current page for an axis group matching the
' working range and records its limits and log flags, then shows the menu for the current mode.
Partial Friend Class frmFunc2
    Inherits System.Windows.Forms.Form

#Region "Windows Form デザイナーで生成されたコード "
#End Region

	Public Property KeepLimit() As Integer
		Get
            ' Packs the two checkboxes into a bit mask: 1 for X and 2 for Y, so both checked gives
            ' 3 and only Y gives 2.
            Dim buf = 0
            If chkKeepLimitX.Checked Then buf = buf Or 1
            If chkKeepLimitY.Checked Then buf = buf Or 2
            Return buf
        End Get
		Set(ByVal Value As Integer)
            ' Any other bits in Value are ignored.
            chkKeepLimitX.Checked = ((Value And 1) > 0)
            chkKeepLimitY.Checked = ((Value And 2) > 0)
		End Set
	End Property

	Public Property OrgDataCount() As Integer
		Get
            Return c_DataCount
        End Get
		Set(ByVal Value As Integer)
            c_DataCount = Value
            ' A count of zero releases both arrays. ReDim without Preserve discards existing
            ' values, so the count must be set before any data is stored.
            If c_DataCount = 0 Then
                c_DataX = Nothing
                c_DataY = Nothing
            Else
                ReDim c_DataX(c_DataCount - 1)
                ReDim c_DataY(c_DataCount - 1)
            End If
        End Set
	End Property

	''' <summary>
	''' As the default property, frmFunc2(i) reads X. An out-of-range index returns Nothing, which
	''' is 0 for a Double, and writes to such an index are silently dropped.
	''' </summary>
	Default Public Property OrgDataX(ByVal Index As Integer) As Double
		Get
            If 0 <= Index AndAlso Index < c_DataCount Then
                Return c_DataX(Index)
            End If
            Return Nothing
        End Get
		Set(ByVal Value As Double)
            If 0 <= Index AndAlso Index < c_DataCount Then
                c_DataX(Index) = Value
            End If
        End Set
	End Property

	''' <summary>
	''' Follows the same range rules as OrgDataX, over the same count.
	''' </summary>
	Public Property OrgDataY(ByVal Index As Integer) As Double
		Get
            If 0 <= Index AndAlso Index < c_DataCount Then
                Return c_DataY(Index)
            End If
            Return Nothing
        End Get
		Set(ByVal Value As Double)
            If 0 <= Index AndAlso Index < c_DataCount Then
                c_DataY(Index) = Value
            End If
        End Set
	End Property

	Public Sub DialogUpdate(ByVal bFunc1 As Boolean)
		If bFunc1 Then						'関数
			Label1.Text = "Xの最小値(&I):"
			Label2.Text = "Xの最大値(&A):"
			Label4.Text = "Y = &F(X)"
			Label5.Visible = False
			txtYFunc.Visible = False
			Me.Text = "関数の設定"
			Me.Icon = My.Resources.ICON_FUNC1
			' Rechecked because the visibility of the Y formula changes what EnableOK requires.
			EnableOK()
		Else								'媒介変数表示
			Label1.Text = "Tの最小値(&I):"
			Label2.Text = "Tの最大値(&A):"
			Label4.Text = "X = &F(T)"
			Label5.Text = "Y = &G(T)"
			Label5.Visible = True
			txtYFunc.Visible = True
			Me.Text = "関数の設定（媒介変数表示）"
			Me.Icon = My.Resources.ICON_FUNC2
			EnableOK()
		End If
	End Sub

	Private Sub EnableOK()
		Dim Cond As Boolean
		Cond = True
		Cond = Cond And (txtMax.Text.Trim.Length > 0)
		Cond = Cond And (txtMin.Text.Trim.Length > 0)
		Cond = Cond And (txtPoints.Text.Trim.Length > 0)
		Cond = Cond And (txtXFunc.Text.Trim.Length > 0)
		' The Y formula is required only when Label5 is shown, which is parametric mode. Text that
		' is only whitespace counts as empty.
		Cond = Cond And ((Label5.Visible = False) Or (txtYFunc.Text.Trim.Length > 0))
		cmdOK.Enabled = Cond
	End Sub

    Private Sub PopupMenuSineWave_Click(sender As Object, e As EventArgs) Handles PopupMenuSineWave.Click
        Dim Ret As Integer, buf As String
        Dim Prompt As String, Default_Renamed As String, InitText As String, Extra As String
        Prompt = "サイン波の数を入力してください。"
        Default_Renamed = ""
        InitText = "6"
        Extra = ""
        buf = ""
        ' The entry is evaluated as an expression and its real part is converted to an integer.
        ' Any result below 1 leaves the form unchanged.
        Ret = CInt2(Eval(Narrow(GInputBox(Nothing, Prompt, Default_Renamed, InitText, Extra, buf, False))).Real)
        If Ret >= 1 Then
            txtMin.Text = "0"
            txtMax.Text = "n"
            txtPoints.Text = "100*n"
            txtYFunc.Text = ""
            txtXFunc.Text = "y = sin(pi2*x)"
            ' The loop text defines n, which the range and point count refer to. For example, 6
            ' gives X from 0 to 6 with 600 points.
            txtLoop.Text = "{n = " & CStr(Ret) & "}"
            txtComment.Text = "【サイン波】拡張処理のnの値で波の個数が決まります。"
            chkClosed.Checked = False
            chkExchange.Checked = False
            chkKeepLimitX.Checked = False
            chkKeepLimitY.Checked = False
            SetUserAxis(False, "0", "n", False, "-1", "1", False)
            cmdOK.Focus()
        End If
    End Sub

    Private Sub cmdWizard_Click(sender As Object, e As EventArgs) Handles cmdWizard.Click
        '拡張処理時
        Dim g As MfMake
        ' Without an active figure, the working range comes from the u values; otherwise it comes
        ' from the figure's bounds.
        If MfActive Is Nothing Then
            axmin = uxmin
            axmax = uxmax
            aymin = uymin
            aymax = uymax
        Else
            With MfActive
                axmin = .MinX
                axmax = .MaxX
                aymin = .MinY
                aymax = .MaxY
            End With
        End If

        bAxisExist = False
        ' The first axis group whose position and size match that range wins. If none matches,
        ' bAxisExist stays False.
        For Each g In MfCollection(MfPage)
            If g.FigType = FigTypeConstants.FIG_GROUP Then
                If g.FundType = "axis" Then
                    If g.PosSizeMatch(axmin, aymin, axmax, aymax, False) Then
                        bAxisExist = True
                        With g
                            vAxisLimX1 = Eval(.LimX1Str).Real
                            vAxisLimX2 = Eval(.LimX2Str).Real
                            bAxisLogX = .LogX
                            vAxisLimY1 = Eval(.LimY1Str).Real
                            vAxisLimY2 = Eval(.LimY2Str).Real
                            bAxisLogY = .LogY
                        End With
                        Exit For
                    End If
                End If
            End If
        Next g

        ' The visibility of txtYFunc marks parametric mode, as set by DialogUpdate. The menu opens
        ' at the middle of the button's top edge.
        If txtYFunc.Visible = True Then
            '媒介変数
            PopupMenuWizard2.Show(cmdWizard, New Point(cmdWizard.Width \ 2, 0))
        Else
            PopupMenuWizard1.Show(cmdWizard, New Point(cmdWizard.Width \ 2, 0))
        End If
    End Sub

    ''' <summary>
    ''' One handler covers all five boxes that EnableOK inspects.
    ''' </summary>
    Private Sub txtBoxes_TextChanged(sender As Object, e As EventArgs) Handles txtMin.TextChanged, txtMax.TextChanged, txtPoints.TextChanged, txtXFunc.TextChanged, txtYFunc.TextChanged
        EnableOK()
    End Sub

End Class
