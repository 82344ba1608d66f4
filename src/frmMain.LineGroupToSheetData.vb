' Lets the user edit a grouped set of polylines as numbers in a worksheet, then writes the edits
' back to the drawing. Linked polylines are passed to the table editor of their source table.
' Other groups are converted from pixel positions to values, using either the axis object whose
' area matches the group or limits typed into an axis dialog. Each polyline becomes X and Y
' columns, plus error columns when an error-bar group sits just before it; these are shown in a
' frmSheet dialog. Afterwards, changed cells are mapped back to pixels, points with empty cells
' are dropped, and polylines and error bars are added, trimmed or removed to match; an undo point
' is taken first. When the axis is turned 90 or 270 degrees, the group is rotated upright for the
' whole edit and rotated back at the end, and the later cancel and rejection paths call RevertBy
' with a saved page snapshot.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    '直線データを数値データに変える
    Private Sub ConvertData(ByVal g As MfMake)
        ' Bounding box of the group in page pixels, read before any rotation. The rotation calls
        ' later use these same values as pivot and extent, so they must stay unchanged for the
        ' whole method.
        Dim xmn As Single
        Dim ymn As Single
        Dim xmx As Single
        Dim ymx As Single
        ' Pixel rectangle that maps onto the axis limits. It starts as the group's own bounds and
        ' is replaced by the matching axis's data area when one is found.
        Dim xmnt As Single
        Dim ymnt As Single
        Dim xmxt As Single
        Dim ymxt As Single
        ' Axis value limits for X and Y. Once a log scale is confirmed they hold base-10
        ' logarithms, so every later mapping between pixels and values is linear.
        Dim dx1 As Double
        Dim dx2 As Double
        Dim dy1 As Double
        Dim dy2 As Double
        Dim bLogx As Boolean
        Dim bLogy As Boolean
        Dim m2 As MfMake
        ' Axis angle normalised by LimitAngle. Only 90 and 270 cause rotation, and every rollback
        ' and the final rotate-back test these same two values.
        Dim cv As Single
        Dim i As Integer
        Dim j As Integer
        Dim pos As Integer
        Dim obj As MfMake
        Dim grp As MfMake
        Dim lineObj As MfMake
        Dim zx As Single
        Dim zy As Single
        ' Page snapshot taken just before rotating. RevertBy uses it to restore the page on
        ' abandoned edits, and SetUndoBy records it so undo returns to the unrotated state.
        Dim TempCollection As MfPageObj
        Dim r As MfMake
        Dim Sheet As frmSheet
        ' Values shown in the sheet, indexed by row (point) and column, with exy holding 1 for
        ' each filled cell. Both are kept after the dialog so edited cells can be compared with
        ' the originals.
        Dim exx(,) As Single
        Dim exy(,) As Short
        ' Pixel coordinates of the line just processed, kept so its error bars can be checked for
        ' offset from the data points.
        Dim avx() As Single
        Dim avy() As Single
        ' Everything read back from the sheet. dNewValueX holds all columns, not only X, and
        ' bNewExistX holds the matching filled flags.
        Dim dNewValueX(,) As Single
        Dim dNewValueY() As Single
        Dim bNewExistX(,) As Short
        ' Per row of the current line: dNewX and dNewValueY hold the edited values, while
        ' dNewTempX and dNewTempY hold the resulting pixel coordinates that error bars are redrawn
        ' around.
        Dim dNewX() As Single
        Dim dNewTempX() As Single
        Dim dNewTempY() As Single
        ' Per point of the current line: 1 when it was rewritten, -1 when its cell is empty and
        ' the point is dropped, 0 when unchanged.
        Dim fDeleted() As Integer
        ' Reused as a general "this cell differs" flag in several loops, not only for existence.
        Dim bExistChanged As Boolean
        ' Set when anything at all differs after the dialog: column count, row count, any value or
        ' any filled flag.
        Dim bColumnChanged As Boolean
        Dim bHasErrBar As Boolean
        Dim nRowNew As Integer
        Dim nColNew As Integer
        Dim nUbound As Integer
        Dim nCntObj As Integer
        Dim nErrCnt As Integer
        Dim nErrStyle As Integer
        ' Largest pixel offset found between an error bar and its data point: horizontal for Y
        ' bars, vertical for X bars.
        Dim cxe As Single
        Dim cye As Single
        Dim strMsg As String
        Dim bAbort As Boolean
        Dim strTable As String
        Dim tbl As MfMake
        ' Becomes True once any child is a linked line; it only starts the consistency checks that
        ' follow.
        Dim bAllSameName As Boolean
        Dim ChildCntOrig As Integer
        Dim fax As Integer
        Dim fbx As Integer

        ' Counted before the table editor runs, so a lower count afterwards shows that the editor
        ' removed polylines.
        ChildCntOrig = g.ChildrenCount()
        ' The first linked child decides which source table every other child must match; names
        ' are compared in upper case.
        For Each r In g.Children
            If r.IsLinkedLine Then
                bAllSameName = True
                strTable = UCase(r.LinkSource())
                Exit For
            End If
        Next r
        If bAllSameName Then
            ' A group that mixes linked and unlinked lines is flagged for abort.
            For Each r In g.Children
                If Not r.IsLinkedLine Then
                    strMsg = "リンクされた直線オブジェクトとリンクされていない直線オブジェクトが混在します。"
                    bAbort = True
                    Exit For
                End If
            Next r
            If Not bAbort Then
                For Each r In g.Children
                    If UCase(r.LinkSource()) <> strTable Then
                        strMsg = "リンク元が異なる直線オブジェクトが混在します。"
                        bAbort = True
                        Exit For
                    End If
                Next r
            End If
            If Not bAbort Then
                ' The source table must be a table object on the current page; tbl stays Nothing
                ' when none matches.
                For Each r In MfCollection(MfPage)
                    If r.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If r.FundType = "table" AndAlso UCase(r.ObjectName) = strTable Then
                            tbl = r
                            Exit For
                        End If
                    End If
                Next r
                If tbl Is Nothing Then
                    strMsg = "このグループ化された直線オブジェクトのリンク元テーブル（" & strTable & "）が同じページ内に存在しません。"
                    bAbort = True
                End If
            End If
            ' On OK, an undo point is taken, the links are dropped, and the method falls through
            ' to the ordinary pixel-based editing below. On Cancel nothing is changed.
            If bAbort Then
                If GMsgBox(strMsg & "<BR>" & "リンクを削除して、通常のグループ化された直線オブジェクトとして編集します。", MsgBoxStyle.OkCancel, "", Nothing, 0) = MsgBoxResult.Ok Then
                    SetUndo(Nothing)
                    For Each r In g.Children
                        If r.IsLinkedLine Then
                            r.LinkRemove()
                        End If
                    Next r
                Else
                    GoTo CompDone
                End If
            Else
                ' pubRange is filled with every X and Y expression of the lines while the table
                ' editor runs, and reset to Nothing once it returns.
                pubRange = New List(Of String)
                For Each r In g.Children
                    AddRange(r.XFuncStr)
                    AddRange(r.YFuncStr)
                Next r
                HilightTable(tbl)
                EditTable(tbl, ConvertModeConstants.CONVERT_SHOWDIALOG, 0, 0!, 0!)
                pubRange = Nothing
                ' Fewer children than before means lines were removed during the table edit, and
                ' the user is told that those with under two points were deleted; otherwise the
                ' method jumps to the end.
                If g.ChildrenCount() < ChildCntOrig Then
                    GMsgBox("データが2つ未満の折れ線は削除しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    Exit Sub
                End If
                GoTo CompDone
            End If
        End If

        With g
            xmn = .MinX
            xmx = .MaxX
            ymn = .MinY
            ymx = .MaxY
        End With
        ' A group with zero width or height would make the pixel-to-value factors divide by zero,
        ' so nothing is done.
        If xmn = xmx OrElse ymn = ymx Then GoTo CompDone

        ' Cleared here and tested after the sheet dialog. If it has become True by then, the
        ' method closes the sheet and stops without writing anything back.
        pubSetUndoConvertData = False

        xmnt = xmn
        ymnt = ymn
        xmxt = xmx
        ymxt = ymx
        ' Finds the first axis group whose area matches the group's bounds. PosSizeMatch receives
        ' the plot-area variables, which are then overwritten from the axis itself.
        For Each obj In MfCollection(MfPage)
            With obj
                If .FigType = FigTypeConstants.FIG_GROUP Then
                    If .FundType = "axis" Then
                        If .PosSizeMatch(xmnt, ymnt, xmxt, ymxt, False) Then
                            ' For an axis turned 90 or 270 degrees, both the group and the axis
                            ' are rotated upright so the axis's X and Y run along the page's X and
                            ' Y. The page is snapshotted first.
                            cv = LimitAngle(.FontEscapement)
                            If cv = 90 Then
                                TempCollection = CopyMfCollection(MfCollection(MfPage), MfActive)
                                ClearOperation()
                                g.RotateRight(xmn, ymn, ymx)
                                .RotateRight(xmn, ymn, ymx)
                            ElseIf cv = 270 Then
                                TempCollection = CopyMfCollection(MfCollection(MfPage), MfActive)
                                ClearOperation()
                                g.RotateLeft(xmn, ymn, xmx)
                                .RotateLeft(xmn, ymn, xmx)
                            End If
                            ' The axis's first and third points give the pixel span of its data
                            ' area, and its limit strings are evaluated to numbers.
                            xmnt = obj(0)
                            xmxt = obj(2)
                            ymnt = .DataY(0)
                            ymxt = .DataY(2)
                            dx1 = Eval(.LimX1Str).Real
                            dx2 = Eval(.LimX2Str).Real
                            dy1 = Eval(.LimY1Str).Real
                            dy2 = Eval(.LimY2Str).Real
                            bLogx = .LogX
                            bLogy = .LogY
                            ' Only the axis is turned back here. The group stays rotated until the
                            ' write-back is done and is turned back at the very end.
                            If cv = 90 Then
                                ClearOperation()
                                .RotateLeft(xmn, ymn, xmn + ymx - ymn)
                            ElseIf cv = 270 Then
                                ClearOperation()
                                .RotateRight(xmn, ymn, ymn + xmx - xmn)
                            End If
                            Exit For
                        End If
                    End If
                End If
            End With
        Next obj

        ' Equal X limits mean no usable axis was found, so the user enters limits in the axis
        ' dialog. If some axis spans the same pixel rows, its Y limits and log setting are filled
        ' in as a starting point.
        If dx1 = dx2 Then
            For Each obj In MfCollection(MfPage)
                With obj
                    If .FigType = FigTypeConstants.FIG_GROUP Then
                        If .FundType = "axis" Then
                            If .MinY() = ymnt AndAlso .MaxY() = ymxt Then
                                With frmSetAxis
                                    .txtLimY1.Text = obj.LimY1Str
                                    .txtLimY2.Text = obj.LimY2Str
                                    .chkLogY.Checked = obj.LogY
                                End With
                                Exit For
                            End If
                        End If
                    End If
                End With
            Next obj
            ' The dialog is centred; a cancel jumps to the end.
            CenterAlign(frmSetAxis, DLG_VERTPOS.DVP_Center)
            With frmSetAxis
                If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    GoTo CompDone
                Else
                    dx1 = Eval(.txtLimX1.Text).Real
                    dx2 = Eval(.txtLimX2.Text).Real
                    dy1 = Eval(.txtLimY1.Text).Real
                    dy2 = Eval(.txtLimY2.Text).Real
                    bLogx = .chkLogX.Checked
                    bLogy = .chkLogY.Checked
                End If
            End With
        ElseIf Not bNoConfRyuui Then
            With frmMsgBox
                .SetFeedback()
                GMsgBox("折れ線の背面にある座標軸オブジェクトにもとづいて、データ点を逆算します。<BR>表示されるデータ点の値は、折れ線を作成したときの元データではないことに留意してください。", MsgBoxStyle.Information, "", Nothing, 0)
                bNoConfRyuui = .Checked()
            End With
        End If

        ' Equal limits would make the scale factors divide by zero, and a log axis needs positive
        ' limits before Log10. For example, limits 1 and 1000 become 0 and 3.
        If dx1 = dx2 OrElse dy1 = dy2 Then
            GMsgBox("出力座標軸が正しく設定されていません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            Exit Sub
        Else
            If bLogx Then
                If dx1 <= 0 OrElse dx2 <= 0 Then
                    GMsgBox("X軸が対数目盛りのとき、X軸の最小値と最大値に0以下の値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                Else
                    dx1 = Log10(dx1)
                    dx2 = Log10(dx2)
                End If
            End If
            If bLogy Then
                If dy1 <= 0 OrElse dy2 <= 0 Then
                    GMsgBox("Y軸が対数目盛りのとき、Y軸の最小値と最大値に0以下の値は設定できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                    Exit Sub
                Else
                    dy1 = Log10(dy1)
                    dy2 = Log10(dy2)
                End If
            End If
        End If

        Dim colNames As New Collection
        Dim colColor As New Collection
        Dim c As Integer
        Dim cntObj As Integer
        Dim cntSeries As Integer
        Dim nMaxRowCnt As Integer
        Dim nDataCnt As Integer
        Dim bXType As Boolean
        Dim bYType As Boolean
        Dim bColumnBreak As Boolean
        Dim compindex() As Single
        Dim compcnt As Integer
        Dim nCnt As Integer

        UseWaitCursor = True
        ' Decides whether all lines can share one X column. The first line's X pixels are the
        ' reference; any line with a different point count, or any differing X, sets bColumnBreak
        ' so every series gets its own X column.
        For Each r In g.Children
            With r
                If .FigType = FigTypeConstants.FIG_LINE Then
                    cntObj = cntObj + 1
                    If compcnt = 0 Then
                        compcnt = .DataCount()
                        ReDim compindex(compcnt - 1)
                        For fax = 0 To compcnt - 1
                            compindex(fax) = r(fax)
                        Next
                    ElseIf compcnt <> .DataCount() Then
                        bColumnBreak = True
                    Else
                        For fbx = 0 To compcnt - 1
                            If compindex(fbx) <> r(fbx) Then
                                bColumnBreak = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End With
        Next r
        ' Builds the column headers in sheet order, with one colour per column taken from the
        ' line's typical colour. For each line this means its X column (per series, or once when
        ' shared), its Y column, then error columns from an error-bar group placed immediately
        ' before it.
        With g
            pos = 1
            c = g.ChildrenCount()
            Do
                With .Children.Item(pos)
                    If .FigType = FigTypeConstants.FIG_LINE Then
                        Dim npDown As Integer
                        cntSeries = cntSeries + 1
                        If bColumnBreak Then
                            colNames.Add("系列" & cntSeries & "X座標")
                            colColor.Add(.GetTypicalColor)
                        ElseIf cntSeries = 1 Then
                            colNames.Add("X座標")
                            colColor.Add(.GetTypicalColor)
                        End If
                        If cntObj > 1 Then
                            colNames.Add("系列" & cntSeries & "Y座標")
                            colColor.Add(.GetTypicalColor)
                        Else
                            colNames.Add("Y座標")
                            colColor.Add(.GetTypicalColor)
                        End If

                        ' nMaxRowCnt becomes the sheet's row count, taken from the longest line;
                        ' shorter lines leave their lower cells empty.
                        npDown = .DataCount()
                        If nMaxRowCnt < npDown Then nMaxRowCnt = npDown

                        ' An error-bar group with one child per point adds one error column, Y or
                        ' X according to IsYErrorBarGroup; two children per point add a Y and then
                        ' an X error column. Example: two lines sharing X, the second with five
                        ' points and five Y bars, give X座標, 系列1Y座標, 系列2Y座標, 系列2Y誤差.
                        If pos > 1 Then
                            If g.Children.Item(pos - 1).FigType = FigTypeConstants.FIG_GROUP Then
                                nDataCnt = g.Children.Item(pos - 1).ChildrenCount()
                                If cntObj > 1 Then
                                    If nDataCnt = npDown Then
                                        If g.Children.Item(pos - 1).IsYErrorBarGroup Then
                                            colNames.Add("系列" & cntSeries & "Y誤差")
                                            bYType = True
                                            colColor.Add(.GetTypicalColor)
                                        Else
                                            colNames.Add("系列" & cntSeries & "X誤差")
                                            bXType = True
                                            colColor.Add(.GetTypicalColor)
                                        End If
                                    ElseIf nDataCnt = 2 * npDown Then
                                        colNames.Add("系列" & cntSeries & "Y誤差")
                                        colNames.Add("系列" & cntSeries & "X誤差")
                                        bYType = True
                                        bXType = True
                                        colColor.Add(.GetTypicalColor)
                                        colColor.Add(.GetTypicalColor)
                                    End If
                                Else
                                    If nDataCnt = npDown Then
                                        If g.Children.Item(pos - 1).IsYErrorBarGroup Then
                                            colNames.Add("Y誤差")
                                            bYType = True
                                            colColor.Add(.GetTypicalColor)
                                        Else
                                            colNames.Add("X誤差")
                                            bXType = True
                                            colColor.Add(.GetTypicalColor)
                                        End If
                                    ElseIf nDataCnt = 2 * npDown Then
                                        colNames.Add("Y誤差")
                                        colNames.Add("X誤差")
                                        bYType = True
                                        bXType = True
                                        colColor.Add(.GetTypicalColor)
                                        colColor.Add(.GetTypicalColor)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
                pos = pos + 1
            Loop While pos <= c
        End With

        ' Error sizes are converted linearly between pixels and values, so a log axis on the same
        ' direction as an error column is refused. Any rotation is undone.
        If bLogx And bXType Then
            UseWaitCursor = False
            GMsgBox("X軸が対数目盛りのとき、X軸誤差を含む折れ線データは正しく編集できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            If cv = 90 OrElse cv = 270 Then
                RevertBy(TempCollection)
            End If
            Exit Sub
        ElseIf bLogy And bYType Then
            UseWaitCursor = False
            GMsgBox("Y軸が対数目盛りのとき、Y軸誤差を含む折れ線データは正しく編集できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
            If cv = 90 OrElse cv = 270 Then
                RevertBy(TempCollection)
            End If
            Exit Sub
        End If

        ' One row per point of the longest line, one column per header.
        ReDim exx(nMaxRowCnt - 1, colNames.Count - 1)
        ReDim exy(nMaxRowCnt - 1, colNames.Count - 1)
        ReDim avx(nMaxRowCnt - 1)
        ReDim avy(nMaxRowCnt - 1)

        Dim axn As Double
        Dim axd As Double
        Dim ayn As Double
        Dim ayd As Double

        ' axn and ayn turn a pixel offset into a value; axd and ayd turn it back. Y is inverted
        ' because ymnt carries the upper limit dy2. Example: X pixels 100 to 300 for 0 to 10 give
        ' axn 0.05, so pixel 200 reads 5. Y pixels 50 to 250 for 0 to 100 give ayn -0.5, so pixel
        ' 150 reads 100 - 0.5 × 100 = 50.
        axn = (dx2 - dx1) / (xmxt - xmnt)
        ayn = (dy1 - dy2) / (ymxt - ymnt)
        axd = (xmxt - xmnt) / (dx2 - dx1)
        ayd = (ymxt - ymnt) / (dy1 - dy2)

        ' Fills the columns in the same order as the headers, advancing nCntObj once per column
        ' written.
        With g
            nCntObj = 0
            i = 1
            c = .ChildrenCount()
            Do
                If .Children.Item(i).FigType = FigTypeConstants.FIG_LINE Then
                    lineObj = .Children.Item(i)
                    With lineObj
                        nCnt = .DataCount()
                        ' With a shared X column only the first line writes it, into column 0. On
                        ' a log axis the linear result is raised as a power of 10; for example,
                        ' halfway between log limits 0 and 3 gives 10^1.5.
                        If bColumnBreak Or nCntObj = 0 Then
                            For j = 0 To nCnt - 1
                                avx(j) = lineObj(j)
                                If bLogx Then
                                    exx(j, nCntObj) = 10 ^ (dx1 + axn * (avx(j) - xmnt))
                                Else
                                    exx(j, nCntObj) = dx1 + axn * (avx(j) - xmnt)
                                End If
                                ' Each written cell is flagged as filled; cells below a shorter
                                ' line stay 0.
                                exy(j, nCntObj) = 1
                            Next j
                            nCntObj = nCntObj + 1
                        End If
                        For j = 0 To nCnt - 1
                            avy(j) = .DataY(j)
                            If bLogy Then
                                exx(j, nCntObj) = 10 ^ (dy2 + ayn * (avy(j) - ymnt))
                            Else
                                exx(j, nCntObj) = dy2 + ayn * (avy(j) - ymnt)
                            End If
                            exy(j, nCntObj) = 1
                        Next j
                        nCntObj = nCntObj + 1
                    End With
                    ' An error-bar group just before the line supplies its error columns.
                    ' bHasErrBar later blocks any change to the column count.
                    If i > 1 Then
                        If .Children.Item(i - 1).FigType = FigTypeConstants.FIG_GROUP Then
                            bHasErrBar = True
                            With .Children.Item(i - 1)
                                nDataCnt = .ChildrenCount()
                                ' No more bars than points means one bar per point. A
                                ' double-headed first bar counts as symmetric, so the drawn length
                                ' is halved to get the error. -ayn is positive, so a Y error has
                                ' the sign of the bar's pixel height.
                                If nDataCnt <= nCnt Then
                                    If .Children.Item(1).ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH Then
                                        zy = 2
                                    Else
                                        zy = 1
                                    End If
                                    If .IsYErrorBarGroup Then
                                        For j = 0 To nCnt - 1
                                            ' Each bar's first X is compared with its data point's
                                            ' X to find the worst horizontal offset; the X-bar
                                            ' branch does the same vertically.
                                            If Abs(.Children.Item(j + 1)(0) - avx(j)) > cxe Then cxe = Abs(.Children.Item(j + 1)(0) - avx(j))
                                            exx(j, nCntObj) = -ayn * .Children.Item(j + 1).SizeY() / zy
                                            exy(j, nCntObj) = 1
                                        Next j
                                    Else
                                        For j = 0 To nCnt - 1
                                            If Abs(.Children.Item(j + 1).DataY(0) - avy(j)) > cye Then cye = Abs(.Children.Item(j + 1).DataY(0) - avy(j))
                                            exx(j, nCntObj) = axn * .Children.Item(j + 1).SizeX() / zy
                                            exy(j, nCntObj) = 1
                                        Next j
                                    End If
                                    nCntObj = nCntObj + 1
                                Else
                                    If .Children.Item(1).ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH Then
                                        zx = 2
                                    Else
                                        zx = 1
                                    End If
                                    If .Children.Item(2).ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH Then
                                        zy = 2
                                    Else
                                        zy = 1
                                    End If
                                    For j = 0 To nCnt - 1
                                        If Abs(.Children.Item(2 * j + 1)(0) - avx(j)) > cxe Then cxe = Abs(.Children.Item(2 * j + 1)(0) - avx(j))
                                        exx(j, nCntObj) = -ayn * .Children.Item(2 * j + 1).SizeY() / zx
                                        exy(j, nCntObj) = 1
                                        If Abs(.Children.Item(2 * j + 2).DataY(0) - avy(j)) > cye Then cye = Abs(.Children.Item(2 * j + 2).DataY(0) - avy(j))
                                        exx(j, nCntObj + 1) = axn * .Children.Item(2 * j + 2).SizeX() / zy
                                        exy(j, nCntObj + 1) = 1
                                    Next j
                                    nCntObj = nCntObj + 2
                                End If
                            End With
                        End If
                    End If
                End If
                i = i + 1
            Loop While i <= c
        End With

        UseWaitCursor = False

        ' Offsets above 0.0001 pixels are reported so the user can stop; stopping undoes any
        ' rotation.
        If cxe > 0.0001 AndAlso GMsgBox("Y誤差オブジェクトのX座標とデータ点のX座標が最大" & cxe & "ピクセルずれていますが、そのまま編集しますか。<BR>編集を続行したときは、完了後にY誤差オブジェクトのX座標はデータ点のX座標に揃えられます。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
            If cv = 90 OrElse cv = 270 Then
                RevertBy(TempCollection)
            End If
            Exit Sub
        ElseIf cye > 0.0001 AndAlso GMsgBox("X誤差オブジェクトのY座標とデータ点のY座標が最大" & cye & "ピクセルずれていますが、そのまま編集しますか。<BR>編集を続行したときは、完了後にX誤差オブジェクトのY座標はデータ点のY座標に揃えられます。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
            If cv = 90 OrElse cv = 270 Then
                RevertBy(TempCollection)
            End If
            Exit Sub
        End If

        ' The sheet reopens at the size and place saved last time, or centred when none has been
        ' saved yet.
        Sheet = New frmSheet
        With Sheet
            If rectSheet.Width > 0 Then
                .StartPosition = FormStartPosition.Manual
                .Bounds = rectSheet
            Else
                .StartPosition = FormStartPosition.CenterParent
            End If
            .Text = "折れ線データの編集"
            With .XSheet1
                ' Data and flags are handed over through their first elements, together with the
                ' upper column and row indices.
                .SetData(exx(0, 0), colNames.Count - 1, nMaxRowCnt - 1)
                .SetExist(exy(0, 0), colNames.Count - 1, nMaxRowCnt - 1)
                .ShrinkableRow = True
                .ShrinkableColumn = True
                .PreventColStrChanges = True
                .PadWithZero = False
            End With
            ' The sheet receives the pixel rectangle, the value limits (already logarithms on a
            ' log axis) and the log flags.
            .pxMin = xmnt
            .pxMax = xmxt
            .pyMin = ymnt
            .pyMax = ymxt
            .bLogX = bLogx
            .bLogY = bLogy
            .vxMin = dx1
            .vxMax = dx2
            .vyMin = dy1
            .vyMax = dy2
            ' Status-bar choices live in this form's fields, so they carry over between calls and
            ' are read back after the dialog.
            .bStatusSum = bStatusSum
            .bStatusMean = bStatusMean
            .bStatusMin = bStatusMin
            .bStatusMax = bStatusMax
            .MenuStatusSum.Checked = bStatusSum
            .MenuStatusMean.Checked = bStatusMean
            .MenuStatusMin.Checked = bStatusMin
            .MenuStatusMax.Checked = bStatusMax
            .pnlSum.Visible = bStatusSum
            .pnlMean.Visible = bStatusMean
            .pnlMin.Visible = bStatusMin
            .pnlMax.Visible = bStatusMax
            .MenuCalc.Visible = True
            .MenuSync.Visible = g.IsGroupLine()
            .MenuCloseCancel.Visible = True
            For c = 1 To colNames.Count
                .XSheet1.ColStrs(c - 1) = colNames.Item(c)
            Next c
            .XSheet1.UseColColor = True
            ' A shared X column belongs to no single series, so it gets colour 0; otherwise it
            ' takes the first series colour. White (&HFFFFFF) is replaced by 0 in every column.
            If Not bColumnBreak And cntSeries > 1 Then
                .XSheet1.ColColor(0) = 0
            Else
                If CInt2(colColor.Item(1)) <> &HFFFFFF Then
                    .XSheet1.ColColor(0) = CInt2(colColor.Item(1))
                Else
                    .XSheet1.ColColor(0) = 0
                End If
            End If
            For c = 2 To colColor.Count
                If CInt2(colColor.Item(c)) <> &HFFFFFF Then
                    .XSheet1.ColColor(c - 1) = CInt2(colColor.Item(c))
                Else
                    .XSheet1.ColColor(c - 1) = 0
                End If
            Next c
            ' Shown modally; everything below runs only after the user closes the sheet.
            .ShowDialog(Me)
            bStatusSum = .MenuStatusSum.Checked
            bStatusMean = .MenuStatusMean.Checked
            bStatusMin = .MenuStatusMin.Checked
            bStatusMax = .MenuStatusMax.Checked
            ' Bounds are saved only in the normal window state, so a maximised or minimised size
            ' is never reused.
            If .WindowState = FormWindowState.Normal Then rectSheet = .Bounds()
            ' Cancel and a row count under 2 both discard the edit and undo the rotation.
            If .Canceled Then
                .Close()
                If cv = 90 OrElse cv = 270 Then
                    RevertBy(TempCollection)
                End If
                Exit Sub
            Else
                nRowNew = .XSheet1.RowCount
                nColNew = .XSheet1.ColCount
                If nRowNew < 2 Then
                    GMsgBox("行の数（頂点の数）を2未満に設定することはできません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                    .Close()
                    If cv = 90 OrElse cv = 270 Then
                        RevertBy(TempCollection)
                    End If
                    Exit Sub
                End If
                ' nUbound covers both the new and the old row count, so the read-back arrays can
                ' be compared row by row with the original ones.
                If nRowNew > nMaxRowCnt Then
                    nUbound = nRowNew - 1
                Else
                    nUbound = nMaxRowCnt - 1
                End If
            End If
        End With

        If pubSetUndoConvertData Then
            Sheet.Close()
            Exit Sub
        End If

        ' Read into arrays sized for the new column count and the larger row count; the sheet is
        ' closed once the data is copied.
        ReDim dNewValueX(nUbound, nColNew - 1)
        ReDim bNewExistX(nUbound, nColNew - 1)
        ReDim dNewX(nUbound)
        ReDim dNewValueY(nUbound)
        ReDim dNewTempX(nUbound)
        ReDim dNewTempY(nUbound)
        Sheet.XSheet1.GetData(dNewValueX(0, 0))
        Sheet.XSheet1.GetExist(bNewExistX(0, 0))
        Sheet.Close()

        ' Adding or removing columns is refused when any line has error bars; otherwise it counts
        ' as a change.
        If nColNew <> colNames.Count Then
            If bHasErrBar Then
                GMsgBox("エラーバーを含む直線オブジェクトの系列数は変更できません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                If cv = 90 OrElse cv = 270 Then
                    RevertBy(TempCollection)
                End If
                Exit Sub
            End If
            bColumnChanged = True
        End If

        ' With an unchanged shape, the old and new grids are compared cell by cell, and the first
        ' difference in value or filled flag ends the search.
        If Not bColumnChanged Then
            If nRowNew <> nMaxRowCnt Then
                bColumnChanged = True
            Else
                For nCntObj = 0 To colNames.Count - 1
                    For j = 0 To nMaxRowCnt - 1
                        If exx(j, nCntObj) <> dNewValueX(j, nCntObj) Then
                            bColumnChanged = True
                            Exit For
                        ElseIf exy(j, nCntObj) <> bNewExistX(j, nCntObj) Then
                            bColumnChanged = True
                            Exit For
                        End If
                    Next j
                    If bColumnChanged Then Exit For
                Next nCntObj
            End If
        End If

        ' With changes, the user confirms unless an earlier answer suppressed the question. With
        ' no changes, the rotation is undone and nothing is written.
        If bColumnChanged Then
            If Not bNoConfGroup Then
                With frmMsgBox
                    .SetFeedback()
                    Select Case GMsgBox("ワークシート上での変更をオブジェクトに反映させますか。", MsgBoxStyle.YesNo, "", Nothing, 0)
                        Case MsgBoxResult.No
                            If cv = 90 OrElse cv = 270 Then
                                RevertBy(TempCollection)
                            End If
                            Exit Sub
                    End Select
                    bNoConfGroup = .Checked()
                End With
            End If
        Else
            If cv = 90 OrElse cv = 270 Then
                RevertBy(TempCollection)
            End If
            Exit Sub
        End If

        UseWaitCursor = False

        ' The undo point is taken before any object is touched. After a rotation the pre-rotation
        ' snapshot is recorded, so undo returns to the original orientation.
        If cv = 90 OrElse cv = 270 Then
            SetUndoBy(TempCollection)
        Else
            SetUndo(Nothing)
        End If

        ' cntSeries now counts columns, and one line is added or removed for each column of
        ' difference.
        cntSeries = colNames.Count

        If nColNew > cntSeries Then
            Do While nColNew > cntSeries
                ' Each new line clones the group's last child and is placed on the page before the
                ' group. If the template has children, the clone's children are dropped and
                ' replaced by a copy of the template's first child group, flagged as visible line
                ' markers.
                m2 = g.Children.Item(g.ChildrenCount())
                obj = New MfMake
                m2.CopyObject(obj, False, False)
                AddMfItemBefore(obj, g)
                g.Children.Add(obj, Nothing, Nothing, Nothing)
                obj.MfParent = g
                If m2.ChildrenCount() > 0 Then
                    If obj.ChildrenCount() > 0 Then
                        obj.DeleteChildren(False)
                    End If
                    grp = New MfMake
                    m2.Children.Item(1).CopyGroup(grp)
                    grp.GroupApply("IsLineMarker", True)
                    grp.GroupApply("Invisible", False)
                    AddGroupBefore(grp, obj)
                    obj.Children.Add(grp, Nothing, Nothing, Nothing)
                    grp.MfParent = obj
                End If
                cntSeries = cntSeries + 1
            Loop
        ElseIf nColNew < cntSeries Then
            ' Surplus columns remove lines from the end of the group and from the page.
            Do While nColNew < cntSeries
                m2 = g.Children.Last
                g.Children.Remove(m2)
                m2.MfParent = Nothing
                RemoveMfItem(m2, True)
                cntSeries = cntSeries - 1
            Loop
        End If

        ' Lines left with fewer than two points, and their error-bar groups, are collected here
        ' and deleted after the loop, so the positions the loop walks stay valid.
        Dim TempMfPageObj As New MfPageObj

        With g
            nCntObj = 0
            pos = 1
            c = .ChildrenCount()
            ' Walks the lines in the same column order used when filling the sheet, with nCntObj
            ' pointing at the current line's first column.
            Do
                If .Children.Item(pos).FigType = FigTypeConstants.FIG_LINE Then
                    lineObj = .Children.Item(pos)
                    With lineObj
                        nDataCnt = .DataCount()
                        ' A longer sheet lengthens a line only when at least one new row has a
                        ' filled cell in the line's first column; a shorter sheet always truncates
                        ' it.
                        If nRowNew > nDataCnt Then
                            bExistChanged = False
                            For j = nDataCnt To nRowNew - 1
                                If bNewExistX(j, nCntObj) <> 0 Then
                                    bExistChanged = True
                                    Exit For
                                End If
                            Next j
                            If bExistChanged Then
                                .SetDataCount(nRowNew)
                            End If
                        ElseIf nRowNew < nDataCnt Then
                            .SetDataCount(nRowNew)
                        End If
                        nCnt = .DataCount()
                        ReDim fDeleted(nCnt - 1)
                        ' With separate X columns, this line's X sits at nCntObj. In existing
                        ' columns only changed points and new rows are rewritten; a column added
                        ' in the sheet is always written. Pixel X = xmnt + axd × (value − dx1):
                        ' with xmnt 100, axd 20 and dx1 0, a value of 5 gives 200.
                        If bColumnBreak Then
                            If nCntObj < colNames.Count Then
                                '1つのオブジェクトがX列、Y列の両方を含む場合
                                For j = 0 To nCnt - 1
                                    If bNewExistX(j, nCntObj) = 1 Then
                                        dNewX(j) = dNewValueX(j, nCntObj)
                                        If j < nDataCnt Then
                                            bExistChanged = (exx(j, nCntObj) <> dNewX(j))
                                        Else
                                            bExistChanged = True
                                        End If
                                        If bExistChanged Then
                                            fDeleted(j) = 1
                                            If bLogx Then
                                                ' On a log axis the logarithm of the value is
                                                ' mapped, reversing the power of 10 used when
                                                ' filling.
                                                lineObj(j) = xmnt + axd * (Log10(dNewX(j)) - dx1)
                                            Else
                                                lineObj(j) = xmnt + axd * (dNewX(j) - dx1)
                                            End If
                                        End If
                                        ' The pixel X is kept even for unchanged points, because
                                        ' error bars are redrawn around it.
                                        dNewTempX(j) = lineObj(j)
                                    Else
                                        ' An empty X cell marks the point for removal.
                                        fDeleted(j) = -1
                                    End If
                                Next j
                            Else
                                For j = 0 To nCnt - 1
                                    If bNewExistX(j, nCntObj) = 1 Then
                                        dNewX(j) = dNewValueX(j, nCntObj)
                                        fDeleted(j) = 1
                                        If bLogx Then
                                            lineObj(j) = xmnt + axd * (Log10(dNewX(j)) - dx1)
                                        Else
                                            lineObj(j) = xmnt + axd * (dNewX(j) - dx1)
                                        End If
                                        dNewTempX(j) = lineObj(j)
                                    Else
                                        fDeleted(j) = -1
                                    End If
                                Next j
                            End If
                            nCntObj = nCntObj + 1
                        Else
                            ' With a shared X column, every line reads column 0 and compares it
                            ' with the original column 0. The first line then moves nCntObj to 1
                            ' so its Y comes from column 1.
                            For j = 0 To nCnt - 1
                                If bNewExistX(j, 0) = 1 Then
                                    dNewX(j) = dNewValueX(j, 0)
                                    If j < nDataCnt Then
                                        bExistChanged = (exx(j, 0) <> dNewX(j))
                                    Else
                                        bExistChanged = True
                                    End If
                                    If bExistChanged Then
                                        fDeleted(j) = 1
                                        If bLogx Then
                                            lineObj(j) = xmnt + axd * (Log10(dNewX(j)) - dx1)
                                        Else
                                            lineObj(j) = xmnt + axd * (dNewX(j) - dx1)
                                        End If
                                    End If
                                    dNewTempX(j) = lineObj(j)
                                Else
                                    fDeleted(j) = -1
                                End If
                            Next j
                            If nCntObj = 0 Then nCntObj = 1
                        End If
                        ' Y is read from the column after X. Rows already dropped for a missing X
                        ' are skipped, and an empty Y cell also drops the point. Pixel Y = ymnt +
                        ' ayd × (value − dy2): with ymnt 50, ayd -2 and dy2 100, a value of 50
                        ' gives 150.
                        If nCntObj < colNames.Count Then
                            For j = 0 To nCnt - 1
                                If fDeleted(j) = -1 Then Continue For
                                If bNewExistX(j, nCntObj) = 1 Then
                                    dNewValueY(j) = dNewValueX(j, nCntObj)
                                    If j < nDataCnt Then
                                        bExistChanged = (exx(j, nCntObj) <> dNewValueY(j))
                                    Else
                                        bExistChanged = True
                                    End If
                                    If bExistChanged Then
                                        fDeleted(j) = 1
                                        If bLogy Then
                                            .DataY(j) = ymnt + ayd * (Log10(dNewValueY(j)) - dy2)
                                        Else
                                            .DataY(j) = ymnt + ayd * (dNewValueY(j) - dy2)
                                        End If
                                    End If
                                    ' dNewValueY is set for every kept row, changed or not,
                                    ' because the Y error bars are drawn from it.
                                    dNewTempY(j) = .DataY(j)
                                Else
                                    fDeleted(j) = -1
                                End If
                            Next j
                        Else
                            For j = 0 To nCnt - 1
                                If fDeleted(j) = -1 Then Continue For
                                If bNewExistX(j, nCntObj) = 1 Then
                                    dNewValueY(j) = dNewValueX(j, nCntObj)
                                    fDeleted(j) = 1
                                    If bLogy Then
                                        .DataY(j) = ymnt + ayd * (Log10(dNewValueY(j)) - dy2)
                                    Else
                                        .DataY(j) = ymnt + ayd * (dNewValueY(j) - dy2)
                                    End If
                                    dNewTempY(j) = .DataY(j)
                                Else
                                    fDeleted(j) = -1
                                End If
                            Next j
                        End If

                        ' The line is rebuilt from a copy, skipping points marked -1. Lines left
                        ' with fewer than two points are queued for deletion; otherwise their
                        ' drawn points are recomputed.
                        Dim m3 As MfMake
                        m3 = New MfMake
                        .CopyObject(m3, False, False)
                        .ClearData()
                        For j = 0 To m3.DataCount() - 1
                            If fDeleted(j) = -1 Then Continue For
                            .ForceAddData(m3(j), m3.DataY(j))
                        Next j
                        If .DataCount() < 2 Then
                            TempMfPageObj.Add(g.Children.Item(pos), Nothing, Nothing, Nothing)
                        Else
                            .CalcPoints(False)
                        End If
                        ' Moves past the Y column, to the error columns if there are any, or else
                        ' to the next line.
                        nCntObj = nCntObj + 1
                    End With

                    If pos > 1 Then
                        If g.Children.Item(pos - 1).FigType = FigTypeConstants.FIG_GROUP Then
                            If lineObj.DataCount() < 2 Then
                                TempMfPageObj.Add(g.Children.Item(pos - 1), Nothing, Nothing, Nothing)
                                ' Its error columns are skipped, so the next line reads its own columns.
                                If g.Children.Item(pos - 1).ChildrenCount() <= nDataCnt Then
                                    nCntObj = nCntObj + 1
                                Else
                                    nCntObj = nCntObj + 2
                                End If
                            Else
                                ' The style packs the bar directions. Its lowest two bits set the
                                ' Y bar: 1 runs from the point to +error, 2 to −error, 3 to both
                                ' sides. Bits &HC set the X bar: &H4 runs to −error, &H8 to
                                ' +error, &HC to both sides.
                                nErrStyle = GetErrorBarStyle(g.Children.Item(pos - 1))
                                With g.Children.Item(pos - 1)
                                    nErrCnt = .ChildrenCount()
                                    ' One bar per point. Surplus bars are removed from the highest
                                    ' index down, and each new point gets a copy of bar number
                                    ' nDataCnt.
                                    If nErrCnt <= nDataCnt Then
                                        If nDataCnt > nCnt Then
                                            For j = nDataCnt To nCnt + 1 Step -1
                                                RemoveMfItem(.Children.Item(j), False)
                                                .Children.Item(j).MfParent = Nothing
                                                .Children.Remove(j)
                                            Next j
                                        ElseIf nDataCnt < nCnt Then
                                            For j = nDataCnt + 1 To nCnt
                                                obj = New MfMake
                                                .Children.Item(nDataCnt).CopyObject(obj, False, False)
                                                AddMfChild(.Children.Item(nDataCnt).MfParent, obj)
                                            Next j
                                        End If
                                        ' A bar is redrawn when its point was rewritten, its error
                                        ' value changed, or its row is new. Ends are in pixels at
                                        ' the point's new pixel X. For example, with style 3 a
                                        ' value of 40 and an error of 5 span 35 to 45, each mapped
                                        ' with ymnt + ayd × (v − dy2).
                                        If .IsYErrorBarGroup Then
                                            For j = 0 To nCnt - 1
                                                If j < nDataCnt Then
                                                    bExistChanged = (exx(j, nCntObj) <> dNewValueX(j, nCntObj))
                                                Else
                                                    bExistChanged = True
                                                End If
                                                If fDeleted(j) = 1 Or bExistChanged Then
                                                    With .Children.Item(j + 1)
                                                        .ClearData()
                                                        Select Case nErrStyle And 3
                                                            Case 1
                                                                .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) - dy2))
                                                                .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) + dNewValueX(j, nCntObj) - dy2))
                                                            Case 2
                                                                .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) - dy2))
                                                                .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) - dNewValueX(j, nCntObj) - dy2))
                                                            Case 3
                                                                .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) - dNewValueX(j, nCntObj) - dy2))
                                                                .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) + dNewValueX(j, nCntObj) - dy2))
                                                        End Select
                                                        .CalcPoints(False)
                                                    End With
                                                End If
                                            Next j
                                        Else
                                            For j = 0 To nCnt - 1
                                                If j < nDataCnt Then
                                                    bExistChanged = (exx(j, nCntObj) <> dNewValueX(j, nCntObj))
                                                Else
                                                    bExistChanged = True
                                                End If
                                                If fDeleted(j) = 1 Or bExistChanged Then
                                                    With .Children.Item(j + 1)
                                                        .ClearData()
                                                        Select Case nErrStyle And &HC
                                                            Case &H4
                                                                ' X bars sit at the point's new pixel Y, with ends
                                                                ' from the X value and its error mapped by xmnt +
                                                                ' axd × (v − dx1). A linear mapping is used because
                                                                ' log X with X errors was refused earlier.
                                                                .AddData(xmnt + axd * (dNewX(j) - dx1), dNewTempY(j))
                                                                .AddData(xmnt + axd * (dNewX(j) - dNewValueX(j, nCntObj) - dx1), dNewTempY(j))
                                                            Case &H8
                                                                .AddData(xmnt + axd * (dNewX(j) - dx1), dNewTempY(j))
                                                                .AddData(xmnt + axd * (dNewX(j) + dNewValueX(j, nCntObj) - dx1), dNewTempY(j))
                                                            Case &HC
                                                                .AddData(xmnt + axd * (dNewX(j) - dNewValueX(j, nCntObj) - dx1), dNewTempY(j))
                                                                .AddData(xmnt + axd * (dNewX(j) + dNewValueX(j, nCntObj) - dx1), dNewTempY(j))
                                                        End Select
                                                        .CalcPoints(False)
                                                    End With
                                                End If
                                            Next j
                                        End If
                                        ' Bars of dropped points are removed from the highest
                                        ' index down, so earlier indices stay valid.
                                        For j = nCnt - 1 To 0 Step -1
                                            If fDeleted(j) = -1 Then
                                                RemoveMfItem(.Children.Item(j + 1), False)
                                                .Children.Item(j + 1).MfParent = Nothing
                                                .Children.Remove(j + 1)
                                            End If
                                        Next j
                                        nCntObj = nCntObj + 1
                                    Else
                                        ' Paired bars: children 2j+1 and 2j+2 belong to point j.
                                        ' Surplus pairs are removed from the end, and each new
                                        ' point copies the pair at the old last position.
                                        If nDataCnt > nCnt Then
                                            For j = 2 * nDataCnt To 2 * nCnt + 1 Step -1
                                                RemoveMfItem(.Children.Item(j), False)
                                                .Children.Item(j).MfParent = Nothing
                                                .Children.Remove(j)
                                            Next j
                                        ElseIf nDataCnt < nCnt Then
                                            For j = nDataCnt + 1 To nCnt
                                                obj = New MfMake
                                                .Children.Item(2 * nDataCnt - 1).CopyObject(obj, False, False)
                                                AddMfChild(.Children.Item(2 * nDataCnt - 1).MfParent, obj)
                                                obj = New MfMake
                                                .Children.Item(2 * nDataCnt).CopyObject(obj, False, False)
                                                AddMfChild(.Children.Item(2 * nDataCnt).MfParent, obj)
                                            Next j
                                        End If
                                        For j = 0 To nCnt - 1
                                            If j < nDataCnt Then
                                                bExistChanged = (exx(j, nCntObj) <> dNewValueX(j, nCntObj))
                                            Else
                                                bExistChanged = True
                                            End If
                                            If fDeleted(j) = 1 Or bExistChanged Then
                                                With .Children.Item(2 * j + 1)
                                                    .ClearData()
                                                    Select Case nErrStyle And 3
                                                        Case 1
                                                            .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) - dy2))
                                                            .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) + dNewValueX(j, nCntObj) - dy2))
                                                        Case 2
                                                            .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) - dy2))
                                                            .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) - dNewValueX(j, nCntObj) - dy2))
                                                        Case 3
                                                            .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) - dNewValueX(j, nCntObj) - dy2))
                                                            .AddData(dNewTempX(j), ymnt + ayd * (dNewValueY(j) + dNewValueX(j, nCntObj) - dy2))
                                                    End Select
                                                    .CalcPoints(False)
                                                End With
                                            End If
                                            ' The X bar reads the second error column, nCntObj +
                                            ' 1.
                                            If j < nDataCnt Then
                                                bExistChanged = (exx(j, nCntObj + 1) <> dNewValueX(j, nCntObj + 1))
                                            Else
                                                bExistChanged = True
                                            End If
                                            If fDeleted(j) = 1 Or bExistChanged Then
                                                With .Children.Item(2 * j + 2)
                                                    .ClearData()
                                                    Select Case nErrStyle And &HC
                                                        Case &H4
                                                            .AddData(xmnt + axd * (dNewX(j) - dx1), dNewTempY(j))
                                                            .AddData(xmnt + axd * (dNewX(j) - dNewValueX(j, nCntObj + 1) - dx1), dNewTempY(j))
                                                        Case &H8
                                                            .AddData(xmnt + axd * (dNewX(j) - dx1), dNewTempY(j))
                                                            .AddData(xmnt + axd * (dNewX(j) + dNewValueX(j, nCntObj + 1) - dx1), dNewTempY(j))
                                                        Case &HC
                                                            .AddData(xmnt + axd * (dNewX(j) - dNewValueX(j, nCntObj + 1) - dx1), dNewTempY(j))
                                                            .AddData(xmnt + axd * (dNewX(j) + dNewValueX(j, nCntObj + 1) - dx1), dNewTempY(j))
                                                    End Select
                                                    .CalcPoints(False)
                                                End With
                                            End If
                                        Next j
                                        ' Within a dropped pair the X bar (2j+2) is removed before
                                        ' the Y bar (2j+1), so the Y bar's index is unaffected.
                                        For j = nCnt - 1 To 0 Step -1
                                            If fDeleted(j) = -1 Then
                                                RemoveMfItem(.Children.Item(2 * j + 2), False)
                                                .Children.Item(2 * j + 2).MfParent = Nothing
                                                .Children.Remove(2 * j + 2)
                                                RemoveMfItem(.Children.Item(2 * j + 1), False)
                                                .Children.Item(2 * j + 1).MfParent = Nothing
                                                .Children.Remove(2 * j + 1)
                                            End If
                                        Next j
                                        ' Skips both error columns.
                                        nCntObj = nCntObj + 2
                                    End If
                                End With
                            End If
                        End If
                    End If
                End If
                pos = pos + 1
            Loop While pos <= c

            ' Queued lines and bar groups are now removed from the group and from the page.
            For Each r In TempMfPageObj
                .DeleteChild(r)
                RemoveMfItem(r, True)
            Next r
            ' An emptied group is removed entirely and deselected if it was active. Otherwise a
            ' rotated group is turned back with the same pivots used for the axis earlier.
            If .ChildrenCount() = 0 Then
                RemoveMfItem(g, True)
                If g Is MfActive Then
                    SetMfActive(Nothing, False)
                End If
            ElseIf cv = 90 Then
                ClearOperation()
                .RotateLeft(xmn, ymn, xmn + ymx - ymn)
            ElseIf cv = 270 Then
                ClearOperation()
                .RotateRight(xmn, ymn, ymn + xmx - xmn)
            End If
        End With

        ' Redraws the page and sets bEditFlag once the write-back is complete.
        Redraw(False)
        bEditFlag = True
        UseWaitCursor = False

' Target of the jumps that finish early: after the table editor, a cancelled link prompt, a
' zero-sized group, or a cancelled axis dialog.
CompDone:
    End Sub
End Class
