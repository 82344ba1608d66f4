' Arranges the selected drawing objects at even spacing along one axis, and handles the menu
' commands for alignment mode and for moving objects relative to the canvas. DoMenuEven collects
' the selected top-level objects and sorts them by position. It then asks the user through a chain
' of dialogs how to space them, records an undo point only after every dialog is accepted, moves
' the objects and redraws. The alignment-mode click handlers all go through DoMenuAlignMode, which
' stores the mode and may switch on the guide display. The canvas-move handlers are shared by the
' main and popup menus; each passes a fixed index to DoMenuAlignCanvas and always finishes with
' EndMenu.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 0 spaces the objects horizontally, and any other value spaces them vertically by the
    ''' same steps on the Y axis. In the spread modes the first object in sorted order is never
    ''' moved, and under the keep-both-ends choice the last one also stays where it is.
    ''' </summary>
    Private Sub DoMenuEven(ByVal Index As Short)

        ' Static locals keep their values between calls, so the last typed pitch and the
        ' remembered dialog choices carry over from one use to the next. The horizontal and
        ' vertical paths share them.
        Static sLastPitch As String
        Static nOrderChoice As Integer
        Static nSpacingChoice As Integer
        Static nModeChoice As Integer

        Dim nCount As Integer
        ' i is a Single that holds a target coordinate, not a loop counter; i2 and nOffset are the
        ' integer loop indexes.
        Dim nPos1, nPos2, nLen, nMaxLen, i, nPitch As Single
        Dim i2, nOffset As Integer
        Dim buf2 As String
        Dim nSelect As Integer
        ' nSizeSelect stays 0 unless the sizes differ and the user is asked, so objects of equal
        ' size follow the gap-mode branches in the checks below.
        Dim nSizeSelect As Integer

        If MfActive Is Nothing Then
            Exit Sub
        End If

        Dim MfObj As New MfPageObj
        Dim MfTmp As MfMake

        ' Only objects that are selected, NoParent and NoPrev are gathered, in collection order;
        ' the stacked-case back/front choice later uses that order rather than the sorted one.
        For Each MfTmp In MfCollection(MfPage)
            If MfTmp.Selected Then
                If MfTmp.NoParent Then
                    If MfTmp.NoPrev Then
                        MfObj.Add(MfTmp, Nothing, Nothing, Nothing)
                        nCount = nCount + 1
                    End If
                End If
            End If
        Next MfTmp

        ' With fewer than three objects there is no middle object to move, so the command stops
        ' with a message.
        If nCount <= 2 Then
            Call GMsgBox("等間隔に配置するには、オブジェクトを3つ以上選択してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
            Exit Sub
        End If
        ' The array is declared with upper bound nCount, and after sorting the code reads slots 1
        ' to nCount; slot 0 is never read.
        Dim MfBuf(nCount) As MfMake

        If Index = 0 Then
            ' After sorting, MfBuf(1) is the leftmost object and MfBuf(nCount) the rightmost, so
            ' nPos1 and nPos2 are the outer centre lines.
            Call SortHorz(MfObj, MfBuf)
            nPos1 = MfBuf(1).CenterX2()
            nPos2 = MfBuf(nCount).CenterX2()
            ' When the first and last centres are equal there is no span to divide. The objects
            ' are instead fanned out from nPos1 by a typed pitch, following stacking order.
            If nPos2 = nPos1 Then
                nSelect = ChooseBox2(nOrderChoice, "", "背面から前面に向かって等間隔に整列(&B)", _
                                     "前面から背面に向かって等間隔に整列(&F)", _
                                     "キャンセル#")
                ' Any result outside the two offered orders exits before anything has changed.
                If nSelect < 0 Or nSelect > 1 Then Exit Sub
                ' On the first use there is no remembered pitch, so the prompt offers 10.
                If Len(sLastPitch) = 0 Then sLastPitch = "10"
                buf2 = Narrow(GInputBox(Nothing, "横間隔を100%表示時のピクセル単位で入力してください。",
                                        "", sLastPitch, "",
                                        "", False))
                If frmInput.ReturnCancel Then Exit Sub
                ' The typed text is evaluated as an expression and its Real part is used. A result
                ' of zero exits without moving anything, so a pitch of zero can never be applied.
                nPitch = CSng(Eval(buf2).Real)
                If nPitch = 0 Then Exit Sub
                sLastPitch = buf2
                ' The undo point is taken only after all dialogs have been accepted, so cancelling
                ' at any earlier prompt leaves the undo history untouched.
                SetUndo(Nothing)
                ClearOperation()
                If nSelect = 0 Then                                  '背面から前面
                    ' Example: nPos1 = 100, pitch 10 and three objects give centres at 100, 110
                    ' and 120. The reverse loop below gives 100 to the last object in collection
                    ' order.
                    For i2 = 1 To nCount
                        MfObj.Item(i2).CenterAlign(nPos1 + nPitch * (i2 - 1))
                    Next i2
                Else                                                                    '前面から背面
                    For i2 = 1 To nCount
                        MfObj.Item(1 + nCount - i2).CenterAlign(nPos1 + nPitch * (i2 - 1))
                    Next i2
                End If
            Else
                ' nLen ends as the smallest width and nMaxLen as the largest; if they differ, the
                ' user chooses whether to equalise the gaps or the centre lines.
                nLen = MfBuf(1).SizeX2()
                nMaxLen = MfBuf(1).SizeX2()
                For nOffset = 2 To nCount
                    If MfBuf(nOffset).SizeX2() < nLen Then nLen = MfBuf(nOffset).SizeX2()
                    If MfBuf(nOffset).SizeX2() > nMaxLen Then nMaxLen = MfBuf(nOffset).SizeX2()
                Next nOffset

                If nLen <> nMaxLen Then
                    nSizeSelect = ChooseBoxEx2(nModeChoice, "", "オブジェクトの横幅が異なります。", _
                                           "オブジェクトの横間隔を整列(&H)", "オブジェクトの中心線を整列(&C)", "キャンセル#")
                    If nSizeSelect < 0 Or nSizeSelect > 1 Then Exit Sub
                End If

                ' 0 keeps the outer objects and spreads the ones between them, 1 repeats the first
                ' spacing, and 2 uses a typed spacing.
                nSelect = ChooseBox2(nSpacingChoice, "", "左端と右端を保って等間隔に整列(&W)", _
                                     "一番左の間隔を全体に適用(&L)", _
                                     "数値で横間隔を指定(&N)", "キャンセル#")
                If nSelect < 0 Or nSelect > 2 Then Exit Sub
                ' The prompt's default is the current spacing between the first two objects: their
                ' centre distance in centre-line mode, otherwise the gap between them.
                If nSelect = 2 Then
                    If nSizeSelect = 1 Then
                        nPitch = MfBuf(2).CenterX2 - MfBuf(1).CenterX2
                        buf2 = Narrow(GInputBox(Nothing, "中心線の横間隔を100%表示時のピクセル単位で入力してください。",
                                                "", CStr(nPitch), "",
                                                "", False))
                    Else
                        ' This gap is negative when the first two objects overlap.
                        nPitch = MfBuf(2).MinX2 - MfBuf(1).MaxX2
                        buf2 = Narrow(GInputBox(Nothing, "横間隔を100%表示時のピクセル単位で入力してください。",
                                                "", CStr(nPitch), "",
                                                "", False))
                    End If
                    If frmInput.ReturnCancel Then Exit Sub
                    nPitch = CSng(Eval(buf2).Real)
                    If nPitch = 0 Then Exit Sub
                    sLastPitch = buf2
                End If
                SetUndo(Nothing)
                ClearOperation()
                Select Case nSelect
                    Case 0
                        ' In gap mode with unequal widths, the average of all nCount-1 gaps is
                        ' applied from left to right. Each middle object is placed after its left
                        ' neighbour's already-moved edge, so the loop order matters. Example: A
                        ' [0,10], B [15,35], C [50,60] have gaps 5 and 15, which average 10; B
                        ' moves to [20,40], leaving a gap of 10 before C.
                        If nLen <> nMaxLen AndAlso nSizeSelect = 0 Then
                            nLen = 0
                            For nOffset = 1 To nCount - 1
                                nLen = nLen + MfBuf(nOffset + 1).MinX2 - MfBuf(nOffset).MaxX2
                            Next nOffset
                            nLen = nLen / (nCount - 1)
                            For nOffset = 2 To nCount - 1
                                i = MfBuf(nOffset - 1).MaxX2 + nLen
                                MfBuf(nOffset).LeftAlign(i)
                            Next nOffset
                        Else
                            ' Centres are interpolated linearly between the outer centres.
                            ' Example: nPos1 = 0, nPos2 = 30 and four objects put the middle
                            ' centres at 10 and 20.
                            For nOffset = 2 To nCount - 1
                                i = nPos1 + (nOffset - 1) * (nPos2 - nPos1) / (nCount - 1)
                                MfBuf(nOffset).CenterAlign(i)
                            Next nOffset
                        End If
                    Case 1
                        ' The gap between the first two objects is repeated. Each object from the
                        ' third on is placed relative to its left neighbour, which has already
                        ' been moved.
                        If nLen <> nMaxLen AndAlso nSizeSelect = 0 Then
                            nPitch = MfBuf(2).MinX2 - MfBuf(1).MaxX2
                            For nOffset = 3 To nCount
                                i = MfBuf(nOffset - 1).MaxX2 + nPitch
                                MfBuf(nOffset).LeftAlign(i)
                            Next nOffset
                        Else
                            ' The centre distance of the first two objects is repeated. Example:
                            ' nPos1 = 0 with the second centre at 12 puts the third at 24 and the
                            ' fourth at 36.
                            nPitch = MfBuf(2).CenterX2 - nPos1
                            For nOffset = 3 To nCount
                                i = nPos1 + (nOffset - 1) * nPitch
                                MfBuf(nOffset).CenterAlign(i)
                            Next nOffset
                        End If
                    Case 2
                        ' With unequal widths, the typed value is chained from each object's
                        ' already-placed left neighbour, either as an edge gap or as a centre
                        ' distance.
                        If nLen <> nMaxLen Then
                            If nSizeSelect = 0 Then
                                For nOffset = 2 To nCount
                                    i = MfBuf(nOffset - 1).MaxX2 + nPitch
                                    MfBuf(nOffset).LeftAlign(i)
                                Next nOffset
                            Else
                                For nOffset = 2 To nCount
                                    i = MfBuf(nOffset - 1).CenterX2 + nPitch
                                    MfBuf(nOffset).CenterAlign(i)
                                Next nOffset
                            End If
                        Else
                            ' With equal widths, the typed value is a gap; adding half of each
                            ' neighbour's width turns it into a centre pitch. Example: width 20
                            ' and gap 5 give 25, so centres fall at nPos1, nPos1+25 and nPos1+50.
                            nPitch = nPitch + (MfBuf(1).SizeX2() + MfBuf(2).SizeX2()) / 2.0F
                            For nOffset = 2 To nCount
                                i = nPos1 + (nOffset - 1) * nPitch
                                MfBuf(nOffset).CenterAlign(i)
                            Next nOffset
                        End If
                End Select
            End If
        Else
            ' The vertical path mirrors the horizontal one, using Y coordinates and heights, and
            ' TopAlign and MiddleAlign in place of LeftAlign and CenterAlign.
            Call SortVert(MfObj, MfBuf)
            nPos1 = MfBuf(1).CenterY2()
            nPos2 = MfBuf(nCount).CenterY2()
            ' Equal top and bottom centres are handled as a stack and fanned out downward from
            ' nPos1 by a typed pitch.
            If nPos2 = nPos1 Then
                nSelect = ChooseBox2(nOrderChoice, "", "背面から前面に向かって等間隔に整列(&B)", _
                                     "前面から背面に向かって等間隔に整列(&F)", _
                                     "キャンセル#")
                If nSelect < 0 Or nSelect > 1 Then Exit Sub
                If Len(sLastPitch) = 0 Then sLastPitch = "10"
                buf2 = Narrow(GInputBox(Nothing, "縦間隔を100%表示時のピクセル単位で入力してください。",
                                        "", sLastPitch, "",
                                        "", False))
                If frmInput.ReturnCancel Then Exit Sub
                nPitch = CSng(Eval(buf2).Real)
                If nPitch = 0 Then Exit Sub
                sLastPitch = buf2
                SetUndo(Nothing)
                ClearOperation()
                If nSelect = 0 Then                                  '背面から前面
                    For i2 = 1 To nCount
                        MfObj.Item(i2).MiddleAlign(nPos1 + nPitch * (i2 - 1))
                    Next i2
                Else                                                                    '前面から背面
                    For i2 = 1 To nCount
                        MfObj.Item(1 + nCount - i2).MiddleAlign(nPos1 + nPitch * (i2 - 1))
                    Next i2
                End If
            Else
                nLen = MfBuf(1).SizeY2()
                nMaxLen = MfBuf(1).SizeY2()
                For nOffset = 2 To nCount
                    If MfBuf(nOffset).SizeY2() < nLen Then nLen = MfBuf(nOffset).SizeY2()
                    If MfBuf(nOffset).SizeY2() > nMaxLen Then nMaxLen = MfBuf(nOffset).SizeY2()
                Next nOffset
                ' Differing heights lead to the same choice between equal gaps and equal centre
                ' lines.
                If nLen <> nMaxLen Then
                    nSizeSelect = ChooseBoxEx2(nModeChoice, "", "オブジェクトの高さが異なります。", _
                                           "オブジェクトの縦間隔を整列(&V)", "オブジェクトの中心線を整列(&C)", "キャンセル#")
                    If nSizeSelect < 0 Or nSizeSelect > 1 Then Exit Sub
                End If
                nSelect = ChooseBox2(nSpacingChoice, "", "上端と下端を保って等間隔に整列(&H)*", _
                                     "一番上の間隔を全体に適用(&T)", _
                                     "数値で縦間隔を指定(&N)", "キャンセル#")
                If nSelect < 0 Or nSelect > 2 Then Exit Sub
                ' The default offered is the current centre distance or gap between the first two
                ' objects, as in the horizontal path.
                If nSelect = 2 Then
                    If nSizeSelect = 1 Then
                        nPitch = MfBuf(2).CenterY2 - MfBuf(1).CenterY2
                        buf2 = Narrow(GInputBox(Nothing, "中心線の縦間隔を100%表示時のピクセル単位で入力してください。",
                                                "", CStr(nPitch), "",
                                                "", False))
                    Else
                        nPitch = MfBuf(2).MinY2 - MfBuf(1).MaxY2
                        buf2 = Narrow(GInputBox(Nothing, "縦間隔を100%表示時のピクセル単位で入力してください。",
                                                "", CStr(nPitch), "",
                                                "", False))
                    End If
                    If frmInput.ReturnCancel Then Exit Sub
                    nPitch = CSng(Eval(buf2).Real)
                    If nPitch = 0 Then Exit Sub
                    sLastPitch = buf2
                End If
                SetUndo(Nothing)
                ClearOperation()
                Select Case nSelect
                    Case 0
                        ' The average vertical gap is applied from top to bottom, each object
                        ' after its already-moved upper neighbour.
                        If nLen <> nMaxLen AndAlso nSizeSelect = 0 Then
                            nLen = 0
                            For nOffset = 1 To nCount - 1
                                nLen = nLen + MfBuf(nOffset + 1).MinY2 - MfBuf(nOffset).MaxY2
                            Next nOffset
                            nLen = nLen / (nCount - 1)
                            For nOffset = 2 To nCount - 1
                                i = MfBuf(nOffset - 1).MaxY2 + nLen
                                MfBuf(nOffset).TopAlign(i)
                            Next nOffset
                        Else
                            For nOffset = 2 To nCount - 1
                                i = nPos1 + (nOffset - 1) * (nPos2 - nPos1) / (nCount - 1)
                                MfBuf(nOffset).MiddleAlign(i)
                            Next nOffset
                        End If
                    Case 1
                        ' The gap or centre distance between the top two objects is repeated
                        ' downward from the third object.
                        If nLen <> nMaxLen AndAlso nSizeSelect = 0 Then
                            nPitch = MfBuf(2).MinY2 - MfBuf(1).MaxY2
                            For nOffset = 3 To nCount
                                i = MfBuf(nOffset - 1).MaxY2 + nPitch
                                MfBuf(nOffset).TopAlign(i)
                            Next nOffset
                        Else
                            nPitch = MfBuf(2).CenterY2 - nPos1
                            For nOffset = 3 To nCount
                                i = nPos1 + (nOffset - 1) * nPitch
                                MfBuf(nOffset).MiddleAlign(i)
                            Next nOffset
                        End If
                    Case 2
                        If nLen <> nMaxLen Then
                            If nSizeSelect = 0 Then
                                For nOffset = 2 To nCount
                                    i = MfBuf(nOffset - 1).MaxY2 + nPitch
                                    MfBuf(nOffset).TopAlign(i)
                                Next nOffset
                            Else
                                For nOffset = 2 To nCount
                                    i = MfBuf(nOffset - 1).CenterY2 + nPitch
                                    MfBuf(nOffset).MiddleAlign(i)
                                Next nOffset
                            End If
                        Else
                            ' The typed gap becomes a centre pitch by adding half of each of the
                            ' first two heights.
                            nPitch = nPitch + (MfBuf(1).SizeY2() + MfBuf(2).SizeY2()) / 2.0F
                            For nOffset = 2 To nCount
                                i = nPos1 + (nOffset - 1) * nPitch
                                MfBuf(nOffset).MiddleAlign(i)
                            Next nOffset
                        End If
                End Select
            End If
        End If
        ' Reached only after objects have been moved; the document is marked as edited and
        ' redrawn.
        bEditFlag = True
        Redraw(False)
    End Sub

    ''' <summary>
    ''' The three menu items pass 0, 1 and 2, the same indexes the MenuAlignMode property maps back
    ''' to these items.
    ''' </summary>
    Private Sub MenuAlignMode_Select_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAlignMode_Select.Click
        Call DoMenuAlignMode(0)
    End Sub
    Private Sub MenuAlignMode_Active_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAlignMode_Active.Click
        Call DoMenuAlignMode(1)
    End Sub
    Private Sub MenuAlignMode_Guide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuAlignMode_Guide.Click
        Call DoMenuAlignMode(2)
    End Sub

    ''' <summary>
    ''' Maps an index to one of four menu items; any index other than 1 to 3 returns item 0.
    ''' </summary>
    Private ReadOnly Property MenuThumbnails(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 1
                    Return Me.MenuThumbnails_1
                Case 2
                    Return Me.MenuThumbnails_2
                Case 3
                    Return Me.MenuThumbnails_3
                Case Else
                    Return Me.MenuThumbnails_0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Same mapping for the popup-menu counterparts, with the same fallback to item 0.
    ''' </summary>
    Private ReadOnly Property PMenuThumbnails(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 1
                    Return Me.PMenuThumbnails_1
                Case 2
                    Return Me.PMenuThumbnails_2
                Case 3
                    Return Me.PMenuThumbnails_3
                Case Else
                    Return Me.PMenuThumbnails_0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Maps an index to one of the four column menu items, falling back to item 0.
    ''' </summary>
    Private ReadOnly Property MenuThumbCols(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 1
                    Return Me.MenuThumbCols_1
                Case 2
                    Return Me.MenuThumbCols_2
                Case 3
                    Return Me.MenuThumbCols_3
                Case Else
                    Return Me.MenuThumbCols_0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Popup-menu version of the column mapping, with the same fallback.
    ''' </summary>
    Private ReadOnly Property PMenuThumbCols(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get
            Select Case Index
                Case 1
                    Return Me.PMenuThumbCols_1
                Case 2
                    Return Me.PMenuThumbCols_2
                Case 3
                    Return Me.PMenuThumbCols_3
                Case Else
                    Return Me.PMenuThumbCols_0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' 1 and 2 return Active and Guide; any other value returns Select.
    ''' </summary>
    Private ReadOnly Property MenuAlignMode(ByVal Index As Integer) As System.Windows.Forms.ToolStripMenuItem
        Get

            Select Case Index
                Case 1
                    Return Me.MenuAlignMode_Active
                Case 2
                    Return Me.MenuAlignMode_Guide
                Case Else
                    Return Me.MenuAlignMode_Select
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The index is cast directly to AlignModeConstants. Guide mode turns on a hidden guide
    ''' display, setting its colour and redrawing only in that case, so guides that are already
    ''' visible keep their colour.
    ''' </summary>
    Private Sub DoMenuAlignMode(ByVal Index As Integer)

        nAlignMode = CType(Index, AlignModeConstants)
        If nAlignMode = AlignModeConstants.ALIGNMODE_GUIDE Then
            If Not pubGuideShow Then
                pubGuideColor = 255
                pubGuideShow = True
                Redraw(False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The title is taken from the clicked item, main or popup, before the call so that dialogs can
    ''' show it. Any exception is discarded, so EndMenu still runs.
    ''' </summary>
    Private Sub MenuMoveCenter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuMoveCenter.Click, PMenuMoveCenter.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuAlignCanvas(0)
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Same pattern, passing index 1 to DoMenuAlignCanvas.
    ''' </summary>
    Private Sub MenuMoveHorzCenter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuMoveHorzCenter.Click, PMenuMoveHorzCenter.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuAlignCanvas(1)
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Same pattern, passing index 2.
    ''' </summary>
    Private Sub MenuMoveVertCenter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuMoveVertCenter.Click, PMenuMoveVertCenter.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuAlignCanvas(2)
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Same pattern, passing index 3.
    ''' </summary>
    Private Sub MenuMoveOnCanvas_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuMoveOnCanvas.Click, PMenuMoveOnCanvas.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuAlignCanvas(3)
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub
    ''' <summary>
    ''' Same pattern, passing index 4.
    ''' </summary>
    Private Sub MenuMoveOnAxis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuMoveOnAxis.Click, PMenuMoveOnAxis.Click
        pubDialogTitle = GetMenuName(eventSender)
        Try
            DoMenuAlignCanvas(4)
        Catch ex As Exception
        End Try
        EndMenu()
    End Sub

End Class
