Imports System.Math

Public Class frmColumnInfo

    '
    ' ユーザからこの値を設定／取得できるプロパティを定義
    '
    Public Centered As Boolean

    '
    ' ユーザから設定する必要のない変数はモジュール変数として宣言する
    '
    Friend XSheet1 As XSheet
    ''' <summary>
    ''' Row and column bounds are inclusive. Column 0 is read as the x values in the slope fit,
    ''' whatever the column range.
    ''' </summary>
    Friend InfoImin As Integer
    Friend InfoImax As Integer
    Friend InfoJMin As Integer
    Friend InfoJMax As Integer

    ''' <summary>
    ''' OK and Calc stay disabled until at least one option is checked. chkNormalize is wired
    ''' through CheckStateChanged, not CheckedChanged.
    ''' </summary>
    Private Sub chkInitialSlope_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        chkMinimum.CheckedChanged, _
        chkMinimumIndex.CheckedChanged, _
        chkMaximum.CheckedChanged, _
        chkMaximumIndex.CheckedChanged, _
        chkMean.CheckedChanged, _
        chkLast.CheckedChanged, _
        chkMeanRange.CheckedChanged, _
        chkRiseTimeIndex.CheckedChanged, _
        chkInitialSlope.CheckedChanged, _
        chkNormalize.CheckStateChanged

        Dim OKOK As Boolean

        If chkMinimum.Checked = True Then OKOK = True
        If chkMinimumIndex.Checked = True Then OKOK = True
        If chkMaximum.Checked = True Then OKOK = True
        If chkMaximumIndex.Checked = True Then OKOK = True
        If chkMean.Checked = True Then OKOK = True
        If chkLast.Checked = True Then OKOK = True
        If chkMeanRange.Checked = True Then OKOK = True
        If chkRiseTimeIndex.Checked = True Then OKOK = True
        If chkInitialSlope.Checked = True Then OKOK = True
        If chkNormalize.Checked = True Then OKOK = True

        cmdOK.Enabled = OKOK
        cmdDoCalc.Enabled = OKOK

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If DoColumnInfo() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdSetting_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles cmdSetting_0.Click
        cmdSetting_Click(0)
    End Sub

    Private Sub cmdSetting_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles cmdSetting_1.Click
        cmdSetting_Click(1)
    End Sub

    ''' <summary>
    ''' Index 0 loads the entry before the current "start,length" pair, and index 1 loads the entry
    ''' after it. Example: with "1,5", "10,3", "20,2" and the fields showing "10,3", index 0 loads
    ''' "1,5" and index 1 loads "20,2". If the pair is first, last or absent, the fields are left
    ''' unchanged.
    ''' </summary>
    Private Sub cmdSetting_Click(ByVal Index As Integer)

        Dim t, s, u As String
        Dim i As Integer

        s = Trim$(txtRangeStart.Text) & "," & Trim$(txtRangeLength.Text)
        If Index = 0 Then
            For Each t In ColumnInfoSetting
                ' u holds the previously visited entry, so the match loads its predecessor. An
                ' empty u means the match is the first entry.
                If t = s AndAlso Len(u) > 0 Then
                    i = InStr(u, ",")
                    txtRangeStart.Text = Microsoft.VisualBasic.Left(u, i - 1)
                    txtRangeLength.Text = Mid(u, i + 1)
                    Exit Sub
                Else
                    u = t
                End If
            Next
        Else
            For Each t In ColumnInfoSetting
                ' i is 0 until the current pair is found and then serves as a flag. Here it is
                ' reused as the comma position.
                If i Then
                    u = t
                    i = InStr(u, ",")
                    txtRangeStart.Text = Microsoft.VisualBasic.Left(u, i - 1)
                    txtRangeLength.Text = Mid(u, i + 1)
                    Exit Sub
                Else
                    If t = s Then i = 1
                End If
            Next t
        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' The pair is appended only if it is not already stored, so the collection holds unique pairs
    ''' in first-use order.
    ''' </summary>
    Private Sub AddString()

        Dim s As String, t As String

        s = Trim$(txtRangeStart.Text) & "," & Trim$(txtRangeLength.Text)
        For Each t In ColumnInfoSetting
            If t = s Then Exit Sub
        Next
        ColumnInfoSetting.Add(s)

    End Sub

    Private Sub frmColumnInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetToolTips(Me, ToolTip1)
        ' Index 0 of both combos takes the final value as the threshold base.
        If cmbRise.SelectedIndex < 0 Then cmbRise.SelectedIndex = 0
        If cmbSlopeThreshold.SelectedIndex < 0 Then cmbSlopeThreshold.SelectedIndex = 0
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "columninfo", "")
    End Sub

    Private Sub cmdSettingDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSettingDelete.Click

        Dim s As String, t As String, nxt As String, i As Integer, n As Integer, u As Integer

        s = Trim$(txtRangeStart.Text) & "," & Trim$(txtRangeLength.Text)
        ' Collection positions are 1-based, so u counts from 1. n stays 0 when the pair is not
        ' found, and then nothing is deleted.
        For Each t In ColumnInfoSetting
            u = u + 1
            If t = s Then
                n = u
                Exit For
            End If
        Next

        If n Then
            ' The neighbour is read before Remove because positions shift after it. The next entry
            ' is preferred, then the previous one, and the fields are cleared when none remains.
            ' Example: deleting the 3rd of 3 shows the 2nd.
            If n < ColumnInfoSetting.Count Then
                nxt = CStr(ColumnInfoSetting.Item(n + 1))
            ElseIf n > 1 Then
                nxt = CStr(ColumnInfoSetting.Item(n - 1))
            End If
            ColumnInfoSetting.Remove(n)
            If Len(nxt) > 0 Then
                i = InStr(nxt, ",")
                txtRangeStart.Text = Microsoft.VisualBasic.Left(nxt, i - 1)
                txtRangeLength.Text = Mid(nxt, i + 1)
            Else
                txtRangeStart.Text = ""
                txtRangeLength.Text = ""
            End If
            If ColumnInfoSetting.Count = 0 Then
                cmdSetting_0.Enabled = False
                cmdSetting_1.Enabled = False
                cmdSettingDelete.Enabled = False
            End If
        End If

    End Sub

    Private Sub cmdDoCalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDoCalc.Click
        DoColumnInfo()
    End Sub

    ''' <summary>
    ''' This returns True only when the whole run completes. A validation stop, a cancelled warning
    ''' or an error leaves the default False, so OK keeps the dialog open.
    ''' </summary>
    Private Function DoColumnInfo() As Boolean

        Dim i As Integer, j As Integer, k As Integer
        Dim t As Integer, tmin As Integer, tmax As Integer
        Dim stra As String, strb As String, strc As String, strd As String, stre As String, strf As String, strg As String
        Dim strh As String, stri As String, strj As String, strk As String

        '点数を指定
        Dim pt As Integer, plen As Integer
        Dim pmin As Single, pmax As Single
        Dim pave As Single, pmean As Single, psum As Double

        '傾きを調べる
        Dim pfit As Boolean
        Dim imin As Integer, imax As Integer, jmin As Integer, jmax As Integer
        Dim pcos As Double, psin As Double
        Dim sumx As Double, sumy As Double, sumxx As Double, sumxy As Double
        Dim avexy As Double, varx As Double, numv As Integer, slope As Single, yinterc As Single
        Dim minpt As Integer
        Dim msg As String
        Dim alllast As Double
        Dim NormalizeFlag As Boolean

        Dim rrange As Integer
        Dim flgRise As Integer  '0:基準値は最終値／1:基準値は指定された点の平均値
        Dim flgSlope As Integer '0:基準値は最終値／1:基準値は指定された点の平均値
        Dim flgPhase As Boolean 'true:位相として平均する

        Dim t0 As Integer, t1 As Integer, t2 As Integer, t3 As Integer
        Dim p1 As Single, xv As Single, rise As Single, rslope As Single

        On Error GoTo Err_cmdCalc_Click

        ' The warning is raised only when normalizing together with a value statistic; index-only
        ' outputs do not trigger it.
        If chkNormalize.Checked = True Then
            If chkMinimum.Checked = True Then NormalizeFlag = True
            If chkMaximum.Checked = True Then NormalizeFlag = True
            If chkMean.Checked = True Then NormalizeFlag = True
            If chkLast.Checked = True Then NormalizeFlag = True
            If chkMeanRange.Checked = True Then NormalizeFlag = True
            If chkInitialSlope.Checked = True Then NormalizeFlag = True
            If NormalizeFlag Then
                If GMsgBox("列全体を正規化して書き変えるとき、クリップボードにコピーされる折れ線情報は正規化する前の値です。<BR>" & _
                    "正規化後の折れ線情報が必要なときは、いったん正規化を実行してから、再度、折れ線情報を抽出してください。", MsgBoxStyle.OkCancel, "", Nothing, 0) <> MsgBoxResult.Ok Then Exit Function
            End If
        End If

        If chkMeanRange.Checked = True AndAlso txtRangeLength.Value = 0 Then
            GMsgBox("指定した範囲の平均値を計算するには、平均値を求める点数を1以上で設定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            txtRangeLength.Focus()
            Exit Function
        End If

        ' Any combo index above 0 bases its threshold on the range mean, which needs at least one
        ' point.
        If cmbRise.SelectedIndex > 0 Or cmbSlopeThreshold.SelectedIndex > 0 Then
            If txtRangeLength.Value = 0 Then
                GMsgBox("指定した範囲の平均値を基準とするには、平均値を求める点数を1以上で設定してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                txtRangeLength.Focus()
                Exit Function
            End If
        End If

        If chkInitialSlope.Checked = True Then
            ' A fit over a single point would have zero x variance and divide by zero.
            If txtMinPoints.Value < 2 Then
                GMsgBox("フィッティングの最小点数は2以上にしてください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                txtMinPoints.Focus()
                Exit Function
            End If
        End If

        ' The pair is recorded, and navigation is enabled, before any column is processed.
        If ColumnInfoSetting Is Nothing Then ColumnInfoSetting = New Collection
        AddString()
        cmdSetting_0.Enabled = True
        cmdSetting_1.Enabled = True
        cmdSettingDelete.Enabled = True

        imin = InfoImin : imax = InfoImax : jmin = InfoJMin : jmax = InfoJMax

        pfit = chkInitialSlope.Checked
        ' rrange stays 0 unless RadioButton2 is checked, and then the last value is the single
        ' cell at imax.
        If RadioButton2.Checked Then rrange = CInt2(txtNumLast.Value)

        pt = CInt2(txtRangeStart.Value)
        plen = CInt2(txtRangeLength.Value)
        NormalizeFlag = chkNormalize.Checked
        flgRise = cmbRise.SelectedIndex
        flgSlope = cmbSlopeThreshold.SelectedIndex
        flgPhase = chkPhase.Checked

        With XSheet1
            For j = jmin To jmax

                '最終値を計算
                If rrange > 0 Then
                    pave = 0
                    For k = 0 To rrange - 1
                        pave = pave + .CellValue(imax - k, j)
                    Next
                    pave = pave / rrange
                Else
                    pave = .CellValue(imax, j)
                End If

                '指定した範囲の平均値を計算
                alllast = 0
                ' Range rows pt..pt+plen-1 are clipped at imax only, and t counts the rows
                ' actually used. If none are used, alllast stays 0, which later also blocks
                ' normalization.
                If plen > 0 Then
                    t = 0
                    ' The phase mean is atan2 of the summed sines and cosines, in radians.
                    ' Example: 3.1 and -3.1 average to about π, where the plain mean would give 0.
                    If flgPhase Then
                        pcos = 0 : psin = 0
                        For i = pt To pt + plen - 1
                            If i <= imax Then
                                pcos = pcos + Cos(.CellValue(i, j))
                                psin = psin + Sin(.CellValue(i, j))
                                t = t + 1
                            End If
                        Next
                        If t > 0 Then alllast = Atan2(psin, pcos)
                    Else
                        For i = pt To pt + plen - 1
                            If i <= imax Then
                                alllast = alllast + .CellValue(i, j)
                                t = t + 1
                            End If
                        Next
                        If t > 0 Then alllast = alllast / t
                    End If
                End If
                ' The threshold is a percentage of the chosen base. Example: pave 2 and a
                ' threshold of 50 give rise = 1.
                If flgRise = 0 Then
                    rise = pave * txtRiseThreshold.Value / 100
                Else
                    rise = alllast * txtRiseThreshold.Value / 100
                End If
                If flgSlope = 0 Then
                    rslope = pave * txtSlopeThreshold.Value / 100  '勾配の閾値
                Else
                    rslope = alllast * txtSlopeThreshold.Value / 100  '勾配の閾値
                End If
                minpt = CInt2(txtMinPoints.Value)

                ' Strict comparisons below mean ties keep the earliest row index.
                tmin = imin
                tmax = imin
                pmin = .CellValue(imin, j)
                pmax = .CellValue(imin, j)
                psum = 0
                numv = 0
                ' t0 = 0 means no row has met the rise threshold yet, and it is reported as 0 if
                ' none ever does. t1 defaults to imax.
                t0 = 0
                t1 = imax
                t2 = 0

                For i = imin To imax
                    p1 = .CellValue(i, j)

                    '最大値・最小値を調べる。

                    If p1 < pmin Then
                        pmin = p1
                        tmin = i
                    End If
                    If p1 > pmax Then
                        pmax = p1
                        tmax = i
                    End If

                    '平均を求める

                    psum = psum + p1
                    numv = numv + 1

                    '立ち上がり時間

                    If t0 = 0 Then
                        If rise > 0 Then
                            If p1 >= rise Then t0 = i
                        ElseIf p1 <= rise Then
                            t0 = i
                        End If
                    End If
                Next
                pmean = psum / numv

                ' Each string gathers one tab-separated value per column, in column order.
                stra = AddStrTab(stra, CStr(pmin))
                strb = AddStrTab(strb, CStr(tmin))
                strc = AddStrTab(strc, CStr(pmax))
                strd = AddStrTab(strd, CStr(tmax))
                stre = AddStrTab(stre, CStr(pmean))
                strf = AddStrTab(strf, CStr(pave))
                strg = AddStrTab(strg, CStr(t0))
                strh = AddStrTab(strh, CStr(CSng(alllast)))

                ' The slope threshold search uses the same sign rule as the rise search.
                If pfit Then
                    '閾値を超える最初の点を探す
                    For i = imin To imax
                        p1 = .CellValue(i, j)
                        If rslope > 0 Then
                            If p1 >= rslope Then
                                t1 = i
                                Exit For
                            End If
                        ElseIf p1 <= rslope Then
                            t1 = i
                            Exit For
                        End If
                    Next

                    slope = 0
                    yinterc = 0
                    ' The first minpt rows from t1 must end before imax, otherwise slope,
                    ' intercept and t2 are reported as 0.
                    If t1 + minpt - 1 < imax Then
                        sumx = 0
                        sumy = 0
                        sumxx = 0
                        sumxy = 0
                        t3 = 0
                        For k = t1 To t1 + minpt - 1
                            p1 = .CellValue(k, j)
                            xv = .CellValue(k, 0)
                            sumx = sumx + xv
                            sumy = sumy + p1
                            sumxx = sumxx + xv * xv
                            sumxy = sumxy + p1 * xv
                            t3 = t3 + 1
                            t2 = k
                        Next
                        ' These are the least-squares sums. Example: x 0,1,2 and y 0,2,4 give Sx
                        ' 3, Sy 6, Sxx 5 and Sxy 10, so varx = 2, avexy = 4, slope 2 and intercept
                        ' 0.
                        varx = sumxx - sumx * sumx / t3
                        avexy = sumxy - sumy * sumx / t3
                        slope = CSng(avexy / varx)
                        yinterc = CSng((sumy - slope * sumx) / t3)

                        ' The window grows one row at a time on the running sums. It keeps the
                        ' steepest slope in the threshold's direction (largest when rslope > 0,
                        ' otherwise smallest), and t2 is the window's last row.
                        For k = t1 + minpt To imax
                            p1 = .CellValue(k, j)
                            xv = .CellValue(k, 0)
                            sumx = sumx + xv
                            sumy = sumy + p1
                            sumxx = sumxx + xv * xv
                            sumxy = sumxy + p1 * xv
                            t3 = t3 + 1
                            If t3 > 1 Then
                                varx = sumxx - sumx * sumx / t3
                                avexy = sumxy - sumy * sumx / t3
                                If rslope > 0 Then
                                    If avexy / varx > slope Then
                                        slope = CSng(avexy / varx)
                                        yinterc = CSng((sumy - slope * sumx) / t3)
                                        t2 = k
                                    End If
                                ElseIf avexy / varx < slope Then
                                    slope = CSng(avexy / varx)
                                    yinterc = CSng((sumy - slope * sumx) / t3)
                                    t2 = k
                                End If
                            End If
                        Next
                    End If

                    stri = AddStrTab(stri, CStr(slope))  '傾き
                    strj = AddStrTab(strj, CStr(yinterc))  'y切片
                    strk = AddStrTab(strk, CStr(t2))  '傾きが最大となるx点
                End If

                ' This runs after the column's strings are built, so the copied values are from
                ' before normalization, as the warning above says. Normalizing needs a range
                ' length above 0 and a nonzero range mean.
                If NormalizeFlag And plen > 0 And alllast <> 0 Then
                    ' The column is divided row by row by its range mean, and the sheet is redrawn
                    ' once per column.
                    For i = imin To imax
                        .CellValue(i, j) = CSng(.CellValue(i, j) / alllast)  '各列を指定した点数の平均値で正規化
                    Next
                    .UpdateSheet()
                End If
            Next

        End With

        ' Lines come out in this fixed order, one per checked statistic, with the rise index after
        ' the range mean.
        If chkMinimum.Checked Then msg = AddStrCrLf(msg, stra)
        If chkMinimumIndex.Checked Then msg = AddStrCrLf(msg, strb)
        If chkMaximum.Checked Then msg = AddStrCrLf(msg, strc)
        If chkMaximumIndex.Checked Then msg = AddStrCrLf(msg, strd)
        If chkMean.Checked Then msg = AddStrCrLf(msg, stre)
        If chkLast.Checked Then msg = AddStrCrLf(msg, strf)
        If chkMeanRange.Checked Then msg = AddStrCrLf(msg, strh)
        If chkRiseTimeIndex.Checked Then msg = AddStrCrLf(msg, strg)
        If chkInitialSlope.Checked Then
            msg = AddStrCrLf(msg, stri)
            msg = AddStrCrLf(msg, strj)
            msg = AddStrCrLf(msg, strk)
        End If

        ' Clearing normalize keeps a repeated Calc from dividing the data a second time.
        chkNormalize.Checked = False

        ' Every line has one field per column, so the first line's count holds for all lines.
        ' After the swap there is one line per sheet column and one field per statistic.
        If chkColStore.Checked Then
            '行と列を入れ替える
            Dim lines() As String = Split(msg, vbCrLf)
            Dim nr As Integer = UBound(lines)
            Dim cols() As String = Split(lines(0), vbTab)
            Dim nc As Integer = UBound(cols)
            Dim tbl(nr, nc) As String
            For j = 0 To nr
                cols = Split(lines(j), vbTab)
                For i = 0 To nc
                    tbl(j, i) = cols(i)
                Next
            Next
            msg = ""
            For i = 0 To nc
                For j = 0 To nr
                    If j < nr Then
                        msg = msg & tbl(j, i) & vbTab
                    Else
                        msg = msg & tbl(j, i)
                    End If
                Next
                If i < nc Then msg = msg & vbCrLf
            Next
        End If

        ' The clipboard is written only when there is text and the clear succeeds.
        If Len(msg) > 0 AndAlso ClearClipboard(ClipboardConstants.Text) Then
            Clipboard.SetText(msg)
        End If

        Return True

' Any runtime error in the run lands here, shows its description and returns False.
Err_cmdCalc_Click:

        GMsgBox(Err.Description, MsgBoxStyle.OkOnly, "列ごとの情報", Nothing, 0)
        Exit Function

    End Function

    ''' <summary>
    ''' This joins with a tab, with no leading separator while t1 is still empty.
    ''' </summary>
    Private Function AddStrTab(ByVal t1 As String, ByVal t2 As String) As String

        If Len(t1) > 0 Then
            AddStrTab = t1 & vbTab & t2
        Else
            AddStrTab = t2
        End If

    End Function

    ''' <summary>
    ''' This joins with CrLf the same way, giving one output line per statistic.
    ''' </summary>
    Private Function AddStrCrLf(ByVal t1 As String, ByVal t2 As String) As String

        If Len(t1) > 0 Then
            AddStrCrLf = t1 & vbCrLf & t2
        Else
            AddStrCrLf = t2
        End If

    End Function

End Class
