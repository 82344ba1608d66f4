' Lets the user set up and check a 3D function or data plot, edit its values in a worksheet, and
' load preset example surfaces. cmdOK_Click checks the inputs in a fixed order and sets
' DialogResult to OK only if every check passes. cmdWorksheet_Click fills a frmSheet either from
' DataObj or by sampling the formula in txtXFunc over a grid or a T range. If the user is plotting
' sheet data, it then copies the edited cells back into a new DataObj and the point-count fields.
' The Menu*_Click handlers overwrite the range, formula and axis fields with a complete example,
' then return to formula mode.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmFuncXYZ
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Checks run in order, and the first failure shows a message or focuses its field and leaves
    ''' the dialog open; DialogResult is set to OK only after every check has passed.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim Str0 As String
        Dim ret As Integer

        ' A False result from FuncZMinMax stops the handler before any other check runs.
        If FuncZMinMax(False) = False Then Exit Sub

        ' The ray text must contain exactly two commas, or it is reset to the default "-1,-1,1";
        ' for example "1,2" fails the second search and "1,2,3,4" finds a third comma, so both are
        ' replaced.
        Str0 = txtRayXYZ.Text
        'X軸成分を検査
        ret = VB.InStr(Str0, ",")
        If ret = 0 Then
            txtRayXYZ.Text = "-1,-1,1"
        Else
            'Y軸成分を検査
            ret = InStr(ret + 1, Str0, ",")
            If ret = 0 Then
                txtRayXYZ.Text = "-1,-1,1"
            Else
                'Z軸成分を検査
                ret = InStr(ret + 1, Str0, ",")
                If ret > 0 Then
                    txtRayXYZ.Text = "-1,-1,1"
                End If
            End If
        End If

        ' With both axes ignored, no coordinate is left to compute the height from, so this
        ' combination is refused.
        If chkIgnoreX.Checked And chkIgnoreY.Checked Then
            GMsgBox("X座標とY座標の両方を無視して高さを計算することはできません。", MsgBoxStyle.Exclamation)
            chkIgnoreX.Focus()
            Exit Sub
        End If

        ' optDataType(0) selects the Z=F(X,Y) surface mode, and the other option selects the
        ' parametric X,Y,Z of T mode, which needs only the T point count.
        If optDataType(0).Checked = True Then
            ' Plot style 0 combined with a fixed transparent line colour and no 3D contours would
            ' draw nothing visible, so it is refused before the point counts are checked.
            If cmbPlotStyle.SelectedIndex = 0 AndAlso chkLineColor.Checked AndAlso colLineColor.Transparent AndAlso cmbContour3D.SelectedIndex = 0 Then
                GMsgBox("3Dプロットの種類がメッシュで描画線が透明に固定されていると図形は描画できません。<BR>描画線の色固定のチェックを外すか、透明以外の色を選択してください。", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            If cmbPlotStyle.SelectedIndex = 3 AndAlso chkLineColor.Checked Then
                GMsgBox("3Dプロットの種類が[メッシュ＋床面]のときは、[3Dプロットの描画線]の色固定のチェックを外してください。", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If txtPoints.Value < 2 Then
                ErrorFocus("X描画点数（≧2）", CType(txtPoints, System.Windows.Forms.Control))
                Exit Sub
            End If
            If txtPoints2.Value < 2 Then
                ErrorFocus("Y描画点数（≧2）", CType(txtPoints2, System.Windows.Forms.Control))
                Exit Sub
            End If
            If txtNumLines2.Value < 2 Then
                ErrorFocus("Xﾒｯｼｭ数（≧2）", CType(txtNumLines2, System.Windows.Forms.Control))
                Exit Sub
            End If
            If txtNumLines.Value < 2 Then
                ErrorFocus("Yﾒｯｼｭ数（≧2）", CType(txtNumLines, System.Windows.Forms.Control))
                Exit Sub
            End If
        Else
            If txtPoints.Value() < 2 Then
                ErrorFocus("T描画点数（≧2）", CType(txtPoints, System.Windows.Forms.Control))
                Exit Sub
            End If
        End If

        ' The elevation is limited to -90..90; anything outside that range focuses the field.
        Dim elev As Single = txtElevation.Value
        If elev < -90 Or 90 < elev Then
            ErrorFocus("垂直回転（-90～90）", CType(txtElevation, System.Windows.Forms.Control))
            Exit Sub
        End If
        ' The contour count matters only when contours are drawn on the surface or on the floor,
        ' so it is checked only in those two cases.
        If cmbContour3D.SelectedIndex > 0 Or cmbContourFloor.SelectedIndex > 0 Then
            If txtContourNum.Value() < 2 Then
                ErrorFocus("等高線の数（≧2）", CType(txtContourNum, System.Windows.Forms.Control))
                Exit Sub
            End If
        End If

        ' In data mode a worksheet must already have been loaded into DataObj; otherwise the
        ' formula text must not be blank, and the prompt names the formula form that fits the
        ' current mode.
        If chkUseData.Checked Then
            If DataObj Is Nothing Then
                ErrorFocus("@データを設定してください。", CType(cmdWorksheet, System.Windows.Forms.Control))
                Exit Sub
            End If
        Else
            If txtXFunc.IsBlank() Then
                If optDataType(0).Checked = True Then
                    ErrorFocus("Z=F(X,Y)", CType(txtXFunc, System.Windows.Forms.Control))
                Else
                    ErrorFocus("X=F(T):Y=G(T):Z=H(T)", CType(txtXFunc, System.Windows.Forms.Control))
                End If
                Exit Sub
            End If
        End If

        ' Each tick interval must be positive; the matching axis tab is selected first so the
        ' field that gets focus can be seen.
        If txtTickX.Value <= 0 Then
            TabStrip1.SelectTab(TabAxisX)
            ErrorFocus("X目盛り間隔（＞0）", CType(txtTickX, System.Windows.Forms.Control))
            Exit Sub
        End If
        If txtTickY.Value <= 0 Then
            TabStrip1.SelectTab(TabAxisY)
            ErrorFocus("Y目盛り間隔（＞0）", CType(txtTickY, System.Windows.Forms.Control))
            Exit Sub
        End If
        If txtTickZ.Value <= 0 Then
            TabStrip1.SelectTab(TabAxisZ)
            ErrorFocus("Z目盛り間隔（＞0）", CType(txtTickZ, System.Windows.Forms.Control))
            Exit Sub
        End If

        ' Equal minimum and maximum values would give a zero-width range for X or Y, so they are
        ' refused.
        If txtMin.Value = txtMax.Value Then
            ErrorFocus("@Xの最小値と最大値が同じです。", CType(txtMax, System.Windows.Forms.Control))
            Exit Sub
        End If
        If txtMin2.Value = txtMax2.Value Then
            ErrorFocus("@Yの最小値と最大値が同じです。", CType(txtMax2, System.Windows.Forms.Control))
            Exit Sub
        End If

        If txtZoom.Value < 0 Or txtZoom.Value > 100 Then
            ErrorFocus("@近接歪み率は0～100で指定してください。", CType(txtZoom, System.Windows.Forms.Control))
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Picking a colour also ticks the fixed-colour box, and cmdOK_Click then uses that box to
    ''' validate the plot style.
    ''' </summary>
    Private Sub colLineColor_ColorChanged() Handles colLineColor.ColorChanged
        chkLineColor.Checked = True
    End Sub

    ''' <summary>
    ''' Fills a frmSheet from DataObj or from samples of the formula, shows it modally, and, only in
    ''' data mode, rebuilds DataObj from what was edited; the Exit Sub paths in the formula branch
    ''' return before the sheet is shown.
    ''' </summary>
    Private Sub cmdWorksheet_Click(sender As Object, e As EventArgs) Handles cmdWorksheet.Click
        Dim cols, rows, nRows, nCols, ncol As Integer
        Dim xmin, xmax, tmin, tmax, ymin, ymax As Double
        Dim FuncText As String
        Dim nTPoints As Integer
        Dim DataFileNo As Boolean

        Dim Buff() As Single
        Dim DATA(,) As Short

        ' Any runtime error goes to ErrorHandler, which disposes the sheet form and shows the
        ' error text.
        On Error GoTo ErrorHandler

        Dim frm As frmSheet = New frmSheet

        Dim X1, Y1 As Double
        ' In data mode DataObj keeps the column count in MinStr and the row count in MaxStr as
        ' text, and that text is evaluated back into integers here.
        If chkUseData.Checked Then
            With frm
                If optDataType(0).Checked = True Then
                    If DataObj Is Nothing Then
                        cols = 10 : rows = 10
                        .XSheet1.Clear(10, 10, False)
                        .ShowMessage = "クリップボードのデータを読み込むには、<Blue>[特殊]</Col>メニューの<Blue>[クリップボードの読み込み]</Col>を実行してください。"
                    Else
                        cols = CInt2(Eval(DataObj.MinStr).Real) : rows = CInt2(Eval(DataObj.MaxStr).Real)
                        ReDim Buff(cols * rows - 1)
                        DataObj.GetXData(Buff(0), cols * rows)
                        .XSheet1.Clear(rows, cols, False)
                        .XSheet1.SetData(Buff(0), cols - 1, rows - 1)
                    End If
                Else
                    ' DataFileNo marks the X,Y,Z triple layout, and only this layout gets the
                    ' trailing-row trim after the dialog closes.
                    DataFileNo = True
                    If DataObj Is Nothing Then
                        cols = 3 : rows = 20
                        .XSheet1.Clear(20, 3, False)
                    Else
                        cols = CInt2(Eval(DataObj.MinStr).Real) : rows = CInt2(Eval(DataObj.MaxStr).Real)
                        ReDim Buff(cols * rows - 1)
                        DataObj.GetXData(Buff(0), cols * rows)
                        .XSheet1.Clear(rows, cols, False)
                        .XSheet1.SetData(Buff(0), cols - 1, rows - 1)
                    End If
                    .XSheet1.ColStrs(0) = "X"
                    .XSheet1.ColStrs(1) = "Y"
                    .XSheet1.ColStrs(2) = "Z"
                End If
            End With
        Else
            With frm
                FuncText = txtXFunc.Text()

                If optDataType(0).Checked = True Then
                    If Len(Trim(FuncText)) = 0 Then
                        GMsgBox("関数 Z=F(X,Y) が設定されていません。<BR>関数ではなくデータをプロットするには、先に<Blue>[読み込んだデータシートをプロット]</Col>をチェックしてください。")
                        Exit Sub
                    End If

                    ' The sample counts come from the mesh-count fields, except that plot style 5
                    ' takes the X count from txtPoints and style 6 takes the Y count from
                    ' txtPoints2.
                    If cmbPlotStyle.SelectedIndex = 5 Then
                        cols = CInt2(Eval(txtPoints.Text).Real)
                    Else
                        cols = CInt2(Eval(txtNumLines2.Text).Real)
                    End If
                    If cmbPlotStyle.SelectedIndex = 6 Then
                        rows = CInt2(Eval(txtPoints2.Text).Real)
                    Else
                        rows = CInt2(Eval(txtNumLines.Text).Real)
                    End If

                    xmin = Eval(txtMin.Text).Real : xmax = Eval(txtMax.Text).Real
                    ymin = Eval(txtMin2.Text).Real : ymax = Eval(txtMax2.Text).Real

                    Dim zval(cols - 1, rows - 1) As Single

                    ' X and Y are bound to X1 and Y1, so the loops below assign only X1 and Y1
                    ' before each Eval and the formula reads them through that binding.
                    VarClear()
                    NumShared("X", X1)
                    NumShared("Y", Y1)

                    X1 = xmin : Y1 = ymin
                    ' A single trial evaluation at (xmin, ymin) lets GetZInfo report whether the
                    ' formula uses indexed outputs; a False result clears the variables and stops.
                    Eval(FuncText)
                    Dim narray_index, narray_size As Integer
                    If Not GetZInfo(narray_index, narray_size) Then VarClear() : Exit Sub

                    If narray_size > 0 Then
                        GMsgBox("関数Z1=F(X1,Y1)などはデータシート上に正しく表示できません。", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                    ' Appending ":Z" makes Z the last statement, so Eval returns Z even when the
                    ' formula sets helper variables first, as in "R=...:Z=...".
                    If IsVarUsed("Z") Then FuncText &= ":Z"

                    ' In this loop ncol indexes rows (Y) and nRows indexes columns (X); with
                    ' xmin=-3, xmax=3 and 30 columns, the first column samples X=-3 and the last
                    ' samples X=3.
                    For ncol = 0 To rows - 1
                        ' The division by rows-1 and cols-1 depends on both counts being at least
                        ' 2; cmdOK_Click enforces this for the fields that are read.
                        Y1 = ymin + (ymax - ymin) * ncol / (rows - 1)
                        For nRows = 0 To cols - 1
                            X1 = xmin + (xmax - xmin) * nRows / (cols - 1)
                            zval(nRows, ncol) = CSng(Eval(FuncText).Real)
                        Next nRows
                    Next ncol

                    ' The variable bindings are cleared once sampling is done, so the shared X1
                    ' and Y1 no longer feed the evaluator.
                    VarClear()

                    With .XSheet1
                        .Clear(rows, cols, False)
                        .SetDataNoExchange(zval(0, 0), cols - 1, rows - 1)
                    End With
                Else
                    If Len(Trim(FuncText)) = 0 Then
                        GMsgBox("関数 X=F(T):Y=G(T):Z=H(T) が設定されていません。<BR>関数ではなくデータをプロットするには、先に<Blue>[読み込んだデータシートをプロット]</Col>をチェックしてください。")
                        Exit Sub
                    End If
                    ' In the parametric branch, nRows holds the T sample count and T is bound to
                    ' X1 in the same way X was bound in the surface branch.
                    nRows = CInt2(Eval(txtNumT.Text).Real)
                    tmin = Eval(txtMinT.Text).Real
                    tmax = Eval(txtMaxT.Text).Real

                    VarClear()
                    NumShared("T", X1)
                    X1 = tmin
                    Eval(FuncText)
                    Dim narray_index, narray_size As Integer
                    If Not GetZInfo(narray_index, narray_size) Then VarClear() : Exit Sub

                    ' narray_index=0 means no indexed outputs were found, so the formula must
                    ' assign plain X and Y; the messages for both missing values are joined with
                    ' <BR> and shown together.
                    X1 = tmin
                    Dim errString As String = ""
                    If narray_index = 0 Then
                        If IsVarUsed("X") = False Then errString = "X=F(T)の形でXの値を指定してください。"
                        If IsVarUsed("Y") = False Then
                            If Len(errString) > 0 Then errString &= "<BR>"
                            errString &= "Y=G(T)の形でYの値を指定してください。"
                        End If
                        If IsVarUsed("Z") Then FuncText &= ":Z"
                    End If
                    If Len(errString) > 0 Then
                        GMsgBox(errString, MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' Each sheet row holds X, Y and Z; Eval runs first so that the X and Y it
                    ' assigns can be read back with NumGet for the same T.
                    If narray_index = 0 Then
                        Dim zval(2, nRows - 1) As Single
                        For nTPoints = 0 To nRows - 1
                            X1 = tmin + (tmax - tmin) * nTPoints / (nRows - 1)
                            zval(2, nTPoints) = CSng(Eval(FuncText).Real)
                            zval(0, nTPoints) = CSng(NumGet("X"))
                            zval(1, nTPoints) = CSng(NumGet("Y"))
                        Next nTPoints

                        With .XSheet1
                            .Clear(nRows, 3, False)
                            .SetDataNoExchange(zval(0, 0), 2, nRows - 1)
                            .ColStrs(0) = "X"
                            .ColStrs(1) = "Y"
                            .ColStrs(2) = "Z"
                        End With
                    Else
                        ' With indexed outputs, each k from narray_index to narray_size fills a
                        ' block of nRows rows; ncol starts at 0 in this path and moves forward by
                        ' nRows after each block.
                        Dim zval(2, nRows * narray_size - 1) As Single
                        Dim k As Integer
                        Dim S1 As String
                        For k = narray_index To narray_size
                            ' Appending ":Zk" makes that block's Z the value Eval returns, and the
                            ' matching Xk and Yk are read back after the evaluation.
                            S1 = FuncText & ":Z" & CStr(k)
                            For nTPoints = 0 To nRows - 1
                                X1 = tmin + (tmax - tmin) * nTPoints / (nRows - 1)
                                zval(2, ncol + nTPoints) = CSng(Eval(S1).Real)
                                zval(0, ncol + nTPoints) = CSng(NumGet("X" & CStr(k)))
                                zval(1, ncol + nTPoints) = CSng(NumGet("Y" & CStr(k)))
                            Next nTPoints
                            ncol = ncol + nRows
                        Next k

                        With .XSheet1
                            .Clear(nRows * narray_size, 3, False)

                            .SetDataNoExchange(zval(0, 0), 2, nRows * narray_size - 1)
                            .ColStrs(0) = "X"
                            .ColStrs(1) = "Y"
                            .ColStrs(2) = "Z"
                        End With
                    End If
                    VarClear()
                End If
            End With
        End If

        ' The sheet is shown modally, and everything after ShowDialog reads the state the user
        ' left in it.
        With frm
            .Text = "データシート"
            .MenuModify.Visible = True
            .XSheet1.ColStr = ""
            .ShowDialog(Me)

            Dim iSamples, oldrows As Integer
            ' Trims empty trailing rows in X,Y,Z mode: if the last row's three values sum to
            ' non-zero nothing changes, otherwise the loop walks back to the last row with a
            ' positive sum; with 20 rows and data only in rows 0 to 4, RowCount becomes 5.
            If DataFileNo Then
                With .XSheet1
                    cols = .ColCount : rows = .RowCount
                    ReDim DATA(rows - 1, cols - 1)
                    .GetExist(DATA(0, 0))
                    oldrows = .RowCount - 1
                    iSamples = DATA(oldrows, 0) + DATA(oldrows, 1) + DATA(oldrows, 2)
                    If iSamples <> 0 Then GoTo Finished

                    While oldrows > 0
                        oldrows -= 1
                        iSamples = DATA(oldrows, 0) + DATA(oldrows, 1) + DATA(oldrows, 2)
                        If iSamples > 0 Then
                            oldrows += 1 : Exit While
                        End If
                    End While
                    ' At least one row is always kept, even when no row is found.
                    If oldrows = 0 Then oldrows = 1
                    .RowCount = oldrows

' The GoTo above reaches this label because Visual Basic labels ignore case.
finished:
                End With
            End If
        End With

        ' In formula mode the sheet is only for viewing, so it is disposed and nothing is copied
        ' back.
        If chkUseData.Checked = False Then
            frm.Dispose()
            Exit Sub
        Else
            With frm.XSheet1
                cols = .ColCount : rows = .RowCount
                ' In parametric data mode the sheet must have exactly three columns, X, Y and Z.
                If optDataType(1).Checked AndAlso cols <> 3 Then
                    GMsgBox("データはXYZの値の組として設定する必要があります。", MsgBoxStyle.Exclamation)
                    frm.Dispose()
                    Exit Sub
                End If

                ReDim Buff(cols * rows - 1)
                .GetData(Buff(0))
            End With

            ' A new DataObj replaces the old one, gets every cell in flat order, and stores the
            ' sheet size as text in the same MinStr/MaxStr form read at the top of this method.
            DataObj = New MfMake
            With DataObj
                For ncol = 0 To cols * rows - 1
                    .ForceAddData(Buff(ncol), 0)
                Next ncol
                .MinStr = CStr(cols)
                .MaxStr = CStr(rows)
            End With

            ' The point and mesh counts are set to the sheet size, so the plot samples match the
            ' loaded grid.
            txtPoints.Text = CStr(cols)
            txtNumLines.Text = CStr(rows)
            txtPoints2.Text = CStr(rows)
            txtNumLines2.Text = CStr(cols)
        End If
        frm.Dispose()
        Exit Sub

' Turns off the wait cursor, disposes the sheet form if one exists, and shows the runtime error
' text.
ErrorHandler:
        Me.UseWaitCursor = False
        If frm IsNot Nothing Then frm.Dispose()
        GMsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Each preset turns off data mode and selects Z=F(X,Y) mode before it fills in the fields.
    ''' </summary>
    Private Sub MenuBell_Click(sender As Object, e As EventArgs) Handles MenuBell.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True

        txtMin.Text = "-3"
        txtMax.Text = "3"
        txtPoints.Text = "200"
        txtNumLines.Text = "30"
        txtMin2.Text = "-3"
        txtMax2.Text = "3"
        txtPoints2.Text = "200"
        txtNumLines2.Text = "30"

        ' A smooth step in the radius R: at R=0, Z is about 12/1.0067-3, roughly 8.92, and far
        ' from the origin it falls toward -3, which fits the Z limits of -9..9.
        txtXFunc.Text = "R=sqr(X*X+Y*Y):Z=12/(1+exp(5*(R-1)))-3"
        chkUseZ.Checked = True
        chkUseXY.Checked = True
        txtOrgX.Text = "0"
        txtLimX1.Text = "-3"
        txtLimX2.Text = "3"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-3"
        txtLimY2.Text = "3"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-9"
        txtLimZ2.Text = "9"
        txtTickZ.Text = "3"
        txtSmTickZ.Text = "1"
    End Sub

    ''' <summary>
    ''' X runs over the angle 0..2*PI and Y over 0..20, so R=Y/20 goes from 0 to 1 and Z1=(Y-10)/10
    ''' goes from -1 to 1, which matches the ±1 axis limits.
    ''' </summary>
    Private Sub MenuCone_Click(sender As Object, e As EventArgs) Handles MenuCone.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True

        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "0"
        txtMax2.Text = "20"
        txtPoints2.Text = "100"
        txtNumLines.Text = "21"

        txtXFunc.Text = "R=Y/20:X1=R*cos(X):Y1=R*sin(X):Z1=(Y-10)/10"
        chkUseZ.Checked = True
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-1"
        txtLimZ2.Text = "1"
        txtTickZ.Text = "1"
        txtSmTickZ.Text = "0.5"
        UseZ1("")

    End Sub

    ''' <summary>
    ''' Same cone as MenuCone, plus a second surface at Z2=1; at Y=20 the cone has radius 1 and
    ''' Z1=1, so the disc caps its wide end.
    ''' </summary>
    Private Sub MenuConeBottom_Click(sender As Object, e As EventArgs) Handles MenuConeBottom.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True

        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "0"
        txtMax2.Text = "20"
        txtPoints2.Text = "100"
        txtNumLines.Text = "21"

        ' Y2=-Y1 runs the disc the opposite way round so its faces point the same way as the
        ' cone's; the message below explains this to the user.
        txtXFunc.Text = "R=Y/20:X1=R*cos(X):Y1=R*sin(X):Z1=(Y-10)/10:X2=X1:Y2=-Y1:Z2=1"
        chkUseZ.Checked = True
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-1"
        txtLimZ2.Text = "1"
        txtTickZ.Text = "1"
        txtSmTickZ.Text = "0.5"
        GMsgBox("この例では円錐をZ1=F(X1,Y1)、底面をZ2=G(X2,Y2)で描いています。<BR>Z1のX、Y座標はX1、Y1で、Z2のX、Y座標はX2、Y2で与えます。<BR>面の表裏を合わせるために「Y2=-Y1」にして逆回りにしています。", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' A torus with a ring radius of 3 and a tube radius of 1, so every point stays within ±4, the
    ''' axis limits set below.
    ''' </summary>
    Private Sub MenuDoughnut_Click(sender As Object, e As EventArgs) Handles MenuDoughnut.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True

        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "0"
        txtMax2.Text = "2*PI"
        txtPoints2.Text = "200"
        txtNumLines.Text = "40"

        txtXFunc.Text = "X1=(3+cos(Y))*cos(X):Y1=(3+cos(Y))*sin(X):Z1=sin(Y)"
        ' chkUseZ is cleared and the colour map is set to -1..1, the range of Z1=sin(Y).
        chkUseZ.Checked = False
        txtColMapMin.Text = "-1"
        txtColMapMax.Text = "1"
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-4"
        txtLimX2.Text = "4"
        txtTickX.Text = "2"
        txtSmTickX.Text = "1"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-4"
        txtLimY2.Text = "4"
        txtTickY.Text = "2"
        txtSmTickY.Text = "1"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-4"
        txtLimZ2.Text = "4"
        txtTickZ.Text = "2"
        txtSmTickZ.Text = "1"
        UseZ1("")

    End Sub

    ''' <summary>
    ''' Y runs over 0..PI/2, so Z1=-sin(Y) goes from 0 down to -1 and the unit hemisphere opens
    ''' downward.
    ''' </summary>
    Private Sub MenuDownHemisphere_Click(sender As Object, e As EventArgs) Handles MenuDownHemisphere.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True

        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "0"
        txtMax2.Text = "PI/2"
        txtPoints2.Text = "100"
        txtNumLines.Text = "20"

        txtXFunc.Text = "X1=cos(X)*cos(Y):Y1=sin(X)*cos(Y):Z1=-sin(Y)"
        chkUseZ.Checked = True
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-1"
        txtLimZ2.Text = "1"
        txtTickZ.Text = "1"
        txtSmTickZ.Text = "0.5"
        UseZ1("")

    End Sub

    ''' <summary>
    ''' Same grid as MenuDownHemisphere, but Z1=sin(Y) goes from 0 up to 1, so the hemisphere opens
    ''' upward.
    ''' </summary>
    Private Sub MenuHemisphere_Click(sender As Object, e As EventArgs) Handles MenuHemisphere.Click
        chkUseData.Checked = False
        optDataType(0).Checked = True

        txtMin.Text = "0"
        txtMax.Text = "2*PI"
        txtPoints.Text = "200"
        txtNumLines2.Text = "40"
        txtMin2.Text = "0"
        txtMax2.Text = "PI/2"
        txtPoints2.Text = "100"
        txtNumLines.Text = "20"

        txtXFunc.Text = "X1=cos(X)*cos(Y):Y1=sin(X)*cos(Y):Z1=sin(Y)"
        chkUseZ.Checked = True
        chkUseXY.Checked = False
        txtOrgX.Text = "0"
        txtLimX1.Text = "-1"
        txtLimX2.Text = "1"
        txtTickX.Text = "1"
        txtSmTickX.Text = "0.5"
        txtOrgY.Text = "0"
        txtLimY1.Text = "-1"
        txtLimY2.Text = "1"
        txtTickY.Text = "1"
        txtSmTickY.Text = "0.5"
        txtOrgZ.Text = "0"
        txtLimZ1.Text = "-1"
        txtLimZ2.Text = "1"
        txtTickZ.Text = "1"
        txtSmTickZ.Text = "0.5"
        UseZ1("")

    End Sub

End Class
