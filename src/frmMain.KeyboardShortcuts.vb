' Handles keyboard input for the main drawing form: frmMain_KeyDown reads the modifier keys and
' sends each key to a menu command, page navigation, object or vertex nudging, Tab cycling of the
' active object, or guide movement. When the Ctrl lock flag is on and Ctrl is not actually held,
' letter keys first run their Ctrl commands. A second Select then handles keys whatever the lock
' state, and a last block handles numeric keypad guide keys. RightMenuPopup, reached from
' Shift+F10 and the Apps key, sets up the general context menu for the active object and opens it
' beside that object. ZoomUp and ZoomDown step the canvas zoom by clicking a neighbouring entry of
' the zoom popup menu, and GuideToPointer moves the guide to the mouse.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Drawing.Text

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the general context menu next to the active object after deciding which of its items
    ''' can be used; it does nothing when there is no active object.
    ''' </summary>
    Private Sub RightMenuPopup()
        If MfActive Is Nothing Then Exit Sub

        Dim primitive As MfMake
        Dim pt As Point

        primitive = MfActive

        '総合メニューのメニュー項目を有効か無効かを判定
        PMenuGroup.Enabled = CanMakeGroup()
        ' Ungroup needs the active object to be a group itself, and Regroup needs a remembered
        ' former parent to return to.
        PMenuUngroup.Enabled = (primitive.FigType = FigTypeConstants.FIG_GROUP)
        PMenuRegroup.Enabled = (MfActive.MfOldParent IsNot Nothing)
        PMenuPaste.Enabled = CanPasteFromClipboard()
        ' Paste-with-style follows only the clipboard result, because it is copied before the
        ' fallback below can enable plain Paste.
        PMenuPasteStyle.Enabled = PMenuPaste.Enabled

        If Not PMenuPaste.Enabled Then
            ' When the clipboard has nothing usable, plain Paste can still be enabled if the
            ' active object reports it can paste.
            PMenuPaste.Enabled = primitive.CanPaste()
        End If

        primitive = Nothing

        pt = picCanvas.PointToScreen(New Point(0, 0))
        ' The menu is placed at the top-right corner of the active object's bounds, converted to
        ' screen pixels. For example, a canvas origin at screen (100,200), zoom 2, MaxX2 50 and
        ' MinY2 30 give (200,260).
        PopupMenuMouse.Show(CInt2(pt.X + ZoomCanvas * MfActive.MaxX2()), CInt2(pt.Y + ZoomCanvas * MfActive.MinY2()))
    End Sub

    '---------------------------------------------------------------------------
    ' フォーム イベント
    '---------------------------------------------------------------------------

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Any runtime error in the dispatch below moves on to the next statement, so a failing
        ' command does not stop the rest of the handler.
        On Error Resume Next

        Dim page As MfPageObj
        Dim primitive As MfMake
        Dim i As Integer, cnt As Integer, idx1st As Integer, idx As Integer, add As Integer, n As Integer

        Dim SHIFT_MASK As Boolean = e.Shift
        Dim CTRL_MASK As Boolean = e.Control
        Dim ALT_MASK As Boolean = e.Alt
        ' Exact modifier combinations: ShiftCtrl is Shift+Ctrl without Alt, and CtrlAlt is
        ' Ctrl+Alt without Shift.
        Dim ShiftCtrl As Boolean = (SHIFT_MASK And CTRL_MASK) And Not ALT_MASK
        Dim CtrlAlt As Boolean = (Not SHIFT_MASK And CTRL_MASK) And ALT_MASK    'Ctrl-Alt

        ' n packs the modifiers into the classic VB bitmask (Shift 1, Ctrl 2, Alt 4), so
        ' Shift+Ctrl gives 3 and plain keys give 0. Insert and Enter below compare against it.
        If e.Shift Then n += vbShiftMask
        If e.Control Then n += vbCtrlMask
        If e.Alt Then n += vbAltMask

        ' Alt on its own lets only the arrow keys through; any other Alt-only key leaves the
        ' handler. Alt together with Ctrl or Shift goes on.
        If ALT_MASK Then
            If Not (CTRL_MASK Or SHIFT_MASK) Then
                Select Case e.KeyCode
                    Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                    Case Else
                        Return
                End Select
            End If
        End If

        ' With the Ctrl lock on and Ctrl not held, letter keys act as their Ctrl shortcuts. The
        ' second Select below guards its B, I, R, T and U cases with CTRL_MASK, so a key handled
        ' here is not run twice.
        If bCtrlLock And Not CTRL_MASK Then
            Select Case e.KeyCode
                Case Keys.A
                    If SHIFT_MASK Then 'Ctrl+Shift+A
                        MenuSelectReverse.PerformClick()
                    Else            'Ctrl+A
                        MenuSelectAll.PerformClick()
                    End If

                Case Keys.B
                    If SHIFT_MASK Then  'Ctrl+Shift+B
                        ' Shift+B under the lock clears the undo buffer instead of toggling bold.
                        ClearUndoBuffer(True)
                    Else    'Ctrl+B
                        DoBold()
                    End If

                Case Keys.C
                    If MfActive IsNot Nothing Then
                        If SHIFT_MASK Then  'Ctrl+Shift+C
                            ' Each command is enabled just before PerformClick, because WinForms
                            ' raises Click only for an enabled item. The same pattern recurs
                            ' below.
                            MenuCopyAppend.Enabled = True
                            MenuCopyAppend.PerformClick()     '追加コピー
                        Else            'Ctrl+C
                            MenuCopy.Enabled = True
                            MenuCopy.PerformClick()     'コピー
                        End If
                    End If

                Case Keys.D
                    ' While bDrawFlag is set, D, U, L and R scroll the canvas instead of running
                    ' their commands: D and U scroll vertically by +1 and -1, and L and R scroll
                    ' horizontally by -1 and +1.
                    If bDrawFlag Then
                        ScrollUpDown(1)
                    Else
                        If SHIFT_MASK Then  'Ctrl+Shift+D
                            MenuData_Load.PerformClick()      'データ読み込み
                        Else
                            ' Data paste runs only when the clipboard holds text of at least one
                            ' character.
                            If Clipboard.ContainsText Then
                                If Len(Clipboard.GetText) > 0 Then
                                    MenuData_Paste.Enabled = True
                                    MenuData_Paste.PerformClick()     'データ貼り付け
                                End If
                            End If
                        End If
                    End If

                Case Keys.E
                    If SHIFT_MASK Then  'Ctrl+Shift+E
                        DoMenuSelectSameKind()
                    Else            'Ctrl+E
                        DoMenuPickup()
                    End If

                Case Keys.F
                    If SHIFT_MASK Then  'Ctrl+Shift+F
                        MenuFind_Replace.PerformClick()
                    Else
                        MenuFind_Find.PerformClick()
                    End If

                Case Keys.G
                    If SHIFT_MASK Then  'Ctrl+Shift+G
                        MenuGroup_Border.PerformClick()
                    Else
                        If ALT_MASK Then
                            MenuGroup_ApplyBorder.PerformClick()  '線種（タイプ）を適用するグループコマンド
                        Else
                            MenuGroup_Group.PerformClick()  'グループ
                        End If
                    End If

                Case Keys.H
                    If SHIFT_MASK Then  'Ctrl+Shift+H
                        MenuGroup_Separate.PerformClick()     'グループ解除
                    Else
                        MenuGroup_Ungroup.PerformClick()
                    End If

                Case Keys.I     'イタリック
                    DoItalic()

                Case Keys.J     'ひとつ前の関連オブジェクトへ移動
                    If MfActive IsNot Nothing Then
                        MenuConnectedObject_Prev.Enabled = True
                        MenuConnectedObject_Prev.PerformClick()
                    End If

                Case Keys.K
                    If SHIFT_MASK Then  'Ctrl+Shift+K
                        DoMenuLinkedLine()    '連結された線（のようなもの）を作成
                    Else
                        'ひとつ先の関連オブジェクトへ移動
                        If MfActive IsNot Nothing Then
                            MenuConnectedObject_Next.Enabled = True
                            MenuConnectedObject_Next.PerformClick()
                        End If
                    End If

                Case Keys.L
                    If bDrawFlag Then
                        ScrollLeftRight(-1)
                    Else
                        'オブジェクトのロックトグル
                        If MfActive IsNot Nothing Then
                            MenuLock.Enabled = True
                            MenuLock.PerformClick()
                        End If
                    End If

                Case Keys.M
                    MenuFullScreen.PerformClick()   'フルスクリーン

                Case Keys.N
                    If SHIFT_MASK Then  'Ctrl+Shift+N
                        OpenNewComposer()
                    Else
                        MenuNew.PerformClick()  '新規作成
                    End If

                Case Keys.O
                    MenuOpen.PerformClick() '開く

                Case Keys.P
                    If MfActive IsNot Nothing Then
                        ' Deleting the start vertex applies only to figure types up to FIG_CURVE
                        ' or to groups that IsGroupLineOrCurveOrError accepts; other types leave
                        ' the Select without doing anything.
                        If MfActive.FigType <= FigTypeConstants.FIG_CURVE Or MfActive.IsGroupLineOrCurveOrError() Then
                            MenuVertexStart_Delete.Enabled = True
                            MenuVertexStart_Delete.PerformClick()
                        Else
                            Exit Select
                        End If
                    End If

                Case Keys.Q
                    If MfActive IsNot Nothing Then
                        If MfActive.FigType <= FigTypeConstants.FIG_CURVE Or MfActive.IsGroupLineOrCurveOrError() Then
                            MenuVertexEnd_Delete.Enabled = True
                            MenuVertexEnd_Delete.PerformClick()
                        Else
                            Exit Select
                        End If
                    End If

                Case Keys.R
                    If bDrawFlag Then
                        ScrollLeftRight(1)
                    Else
                        If MfActive IsNot Nothing Then
                            MenuGroup_Regroup.Enabled = True
                            MenuGroup_Regroup.PerformClick()  'アクティブオブジェクトの親グループのひとつ上の親グループへ戻る
                        End If
                    End If

                Case Keys.S
                    If SHIFT_MASK Then  'Ctrl+Shift+S
                        MenuSaveAs.PerformClick()     '別名で保存
                    Else
                        'Ctrl+S 書き込み型重視で致し方なし 20120420
                        If Not bPreventOverwrite Then
                            MenuSave.PerformClick()   '上書き保存
                        End If
                    End If

                Case Keys.T
                    If MfActive IsNot Nothing Then
                        ' On a fundamental object T edits its caption; on any other type it
                        ' selects all connected objects.
                        If MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            EditCaption()
                        Else
                            MenuConnectedObject_All.Enabled = True
                            MenuConnectedObject_All.PerformClick()
                        End If
                    End If

                Case Keys.U
                    If bDrawFlag Then
                        ScrollUpDown(-1)
                    Else
                        DoUnderline()
                    End If

                Case Keys.V
                    If SHIFT_MASK Then  'Ctrl+Shift+V
                        MenuPasteStyle.PerformClick()     'スタイルで貼り付け
                    Else
                        MenuPaste.PerformClick()    '貼り付け
                    End If

                Case Keys.W
                    If MfActive IsNot Nothing Then
                        Dim CData1 As FigTypeConstants
                        ' The type test uses the last element (MfTail) of the active object, not
                        ' the object's own type.
                        CData1 = MfActive.MfTail.FigType
                        If SHIFT_MASK Then
                            ' Binding start and end is allowed for types up to FIG_CURVE and for
                            ' FIG_FUNC1 and FIG_FUNC2. A normal vertex swap instead needs a type
                            ' up to FIG_CURVE or CanSwapEx to return true.
                            If CData1 <= FigTypeConstants.FIG_CURVE _
                            Or CData1 = FigTypeConstants.FIG_FUNC1 _
                            Or CData1 = FigTypeConstants.FIG_FUNC2 Then
                                MenuVertexBindStartEnd.Enabled = True
                                MenuVertexBindStartEnd.PerformClick()
                            Else
                                Exit Select
                            End If
                        Else
                            If CData1 <= FigTypeConstants.FIG_CURVE Or MfActive.CanSwapEx() Then
                                MenuVertexSwapNormal.Enabled = True
                                MenuVertexSwapNormal.PerformClick()
                            Else
                                Exit Select
                            End If
                        End If
                    End If

                Case Keys.X
                    MenuCut.PerformClick() '切り取り

                Case Keys.Y
                    MenuRedo.PerformClick() 'やり直し

                Case Keys.Z
                    MenuUndo.PerformClick() '元に戻す
            End Select
        End If 'ctrlLock

        Select Case e.KeyCode
            ' Holding Shift over a table-type fundamental object at the last mouse position (OldX,
            ' OldY) switches to the table-copy cursor and shows a hint. Exit Sub then skips the
            ' numpad block.
            Case Keys.ShiftKey
                If MfActive IsNot Nothing Then
                    If MfActive.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If MfActive.FundType = "table" Then
                            If MfActive.Hit(OldX, OldY, False) Then
                                StatusBarHelp("左ボタンでドラッグしてコピー範囲を指定")
                                picCanvas.Cursor = curPointTblCopy(nCursorMode)
                                Exit Sub
                            End If
                        End If
                    End If
                End If

            Case Keys.Back, Keys.Delete

                ' When the thumbnail strip has focus, Delete and Backspace remove the current page
                ' and give focus back to the strip. Otherwise they act on the canvas selection,
                ' and Shift turns delete into cut.
                If Me.ActiveControl Is picThumbnail Then
                    MenuDeletePage.PerformClick()  'ページの削除
                    picThumbnail.Focus()
                    Exit Sub
                Else
                    If AnySelection() Then
                        If SHIFT_MASK Then
                            DoMenuCut()
                        Else
                            DoMenuDelete()
                        End If
                    End If
                End If

            Case Keys.Tab
                '------------------------------------------------------------------------
                '       アクティブトグル／択一選択の切り替え
                '           TABキーで順方向にパスしSHIFT+TABで逆方向(Web風味)
                '           Shift操作もしくは、複数選択するとき、Tabキーを押す
                '           とカレントオブジェクトが脱選択されアクティブが切り替わる
                '           あらかじめ複数の図形が選択された状態で「Tab」でアクティ
                'ブの切り替え、「RET」で一点選択（1図形のみ選択状態）に切り替え
                '           可能。「RET」は図形選択と一点選択を切り替えられる
                'In brief:
                '   TAB key switching through at once
                '   Using Shift to switch
                '   Switching active object with TAB key when multiple object selected
                '   Select only in current object with hitting RET key 20150823
                '   Set active object with Tab key and 'RET' make current object selected
                '       NOTES:The order isn't up/down layer, but number
                '------------------------------------------------------------------------
                page = MfCollection(MfPage)
                ' Page items are indexed 1 to cnt, and an empty page ends the handler.
                cnt = page.Count()
                If cnt = 0 Then Exit Sub
                ' With no active object, the highest-indexed top-level item (NoParent) becomes
                ' active and the only selection.
                If MfActive Is Nothing Then
                    For idx = cnt To 1 Step -1
                        If page(idx).NoParent Then
                            SetMfActive(page(idx))
                            Exit For
                        End If
                    Next
                    SelectCurrentActive()
                    Redraw()
                    Exit Sub
                End If
                ' Counts the selected top-level items. Exactly one means Tab moves the single
                ' selection across all top-level items; otherwise it cycles only among the ones
                ' already selected.
                For idx = 1 To cnt
                    If page(idx).Selected Then
                        If page(idx).NoParent Then
                            i += 1
                        End If
                    End If
                Next
                If i = 1 Then
                    If SHIFT_MASK Then
                        'Shift+Tab
                        idx1st = FindMfItem(MfActive)
                        For add = 1 To cnt
                            idx = idx1st + add
                            If idx > cnt Then
                                idx = idx - cnt
                            End If
                            If page(idx).NoParent Then
                                SetMfActive(page(idx))
                                Exit For
                            End If
                        Next
                    Else
                        'Tab
                        idx1st = FindMfItem(MfActive)
                        For add = 1 To cnt
                            idx = idx1st - add
                            If idx <= 0 Then
                                idx = idx + cnt
                            End If
                            If page(idx).NoParent Then
                                SetMfActive(page(idx))
                                Exit For
                            End If
                        Next
                    End If
                    ' After stepping, the new active object becomes the only selected object.
                    SelectCurrentActive()
                    Redraw()
                    Exit Sub
                End If
                ' Several objects are selected: only the active object changes and the selection
                ' is kept. If no selected top-level item is found, the active object stays the
                ' same.
                If SHIFT_MASK Then
                    'Shift+Tab
                    idx1st = FindMfItem(MfActive)
                    ' With add running up to cnt, the last candidate is the starting index itself,
                    ' so the loop always ends on some selected top-level item if one exists.
                    For add = 1 To cnt
                        idx = idx1st + add
                        If idx > cnt Then
                            idx -= cnt
                        End If
                        If page(idx).Selected Then
                            If page(idx).NoParent Then
                                SetMfActive(page(idx))
                                Exit For
                            End If
                        End If
                    Next
                Else
                    'Tab
                    idx1st = FindMfItem(MfActive)
                    For add = 1 To cnt
                        idx = idx1st - add
                        If idx <= 0 Then
                            idx += cnt
                        End If
                        If page(idx).Selected Then
                            If page(idx).NoParent Then
                                SetMfActive(page(idx))
                                Exit For
                            End If
                        End If
                    Next
                End If
                Redraw()
            Case Keys.Up
                ' In the thumbnail strip, Up and Down move by one row of nColsThumbnail pages
                ' within 0 to MfPageMax. For example, with 5 columns page 7 goes up to page 2,
                ' while page 3 stays put.
                If Me.ActiveControl Is picThumbnail Then
                    'nColsThumbnail=サムネール縦に1頁あたり(up/down)、横1頁あたり(right/left)
                    If MfPage - nColsThumbnail >= 0 Then
                        '1行上に戻る(上にカーソルを押す)
                        PageTo(MfPage - nColsThumbnail, True)
                    End If
                    Exit Sub
                ElseIf bPointFlag Then
                    If MfActive IsNot Nothing Then
                        Select Case MfActive.FigType
                            Case Is <= FigTypeConstants.FIG_CURVE
                                ' Bit &H2 of PointMoveDirection blocks vertical moves and bit &H1
                                ' blocks horizontal ones. Even when blocked, the key still
                                ' redraws, marks the document edited and ends the handler.
                                If (PointMoveDirection And &H2) = 0 Then
                                    MfActive.MovePoint(nPointIndex, MfActive(nPointIndex), MfActive.DataY(nPointIndex) - MoveStep)
                                End If
                                Redraw()
                                bEditFlag = True
                                Exit Sub
                            Case Else
                                ' For other figure types only handles 4 and 5 move vertically and
                                ' handles 6 and 7 horizontally. Any other handle falls through to
                                ' moving the whole object.
                                If nPointIndex = 4 Or nPointIndex = 5 Then
                                    MfActive.MovePoint(nPointIndex, MfActive(nPointIndex), MfActive.DataY(nPointIndex) - MoveStep)
                                    Redraw()
                                    bEditFlag = True
                                    Exit Sub
                                End If
                        End Select
                    End If
                End If
                ' The packed modifier value n is passed so that the move routine can vary its step
                ' with Shift, Ctrl or Alt.
                DoMoveUp(n)
            Case Keys.Down
                If Me.ActiveControl Is picThumbnail Then
                    If MfPage + nColsThumbnail <= MfPageMax Then
                        'もしも存在すれば１行下へ(1/10表示モード時)
                        PageTo(MfPage + nColsThumbnail, True)
                    End If
                    Exit Sub
                ElseIf bPointFlag Then
                    If MfActive IsNot Nothing Then
                        Select Case MfActive.FigType
                            Case Is <= FigTypeConstants.FIG_CURVE
                                If (PointMoveDirection And &H2) = 0 Then
                                    MfActive.MovePoint(nPointIndex, MfActive(nPointIndex), MfActive.DataY(nPointIndex) + MoveStep)
                                End If
                                Redraw()
                                bEditFlag = True
                                Exit Sub
                            Case Else
                                If nPointIndex = 4 Or nPointIndex = 5 Then
                                    MfActive.MovePoint(nPointIndex, MfActive(nPointIndex), MfActive.DataY(nPointIndex) + MoveStep)
                                    Redraw()
                                    bEditFlag = True
                                    Exit Sub
                                End If
                        End Select

                    End If
                End If
                DoMoveDown(n)
            Case Keys.Left
                If Me.ActiveControl Is picThumbnail Then
                    ' In the thumbnail strip, Left and Right step one page within 0 to MfPageMax.
                    If MfPage - 1 >= 0 Then
                        PageTo(MfPage - 1, True)
                    End If
                    Exit Sub
                ElseIf bPointFlag Then
                    If MfActive IsNot Nothing Then
                        Select Case MfActive.FigType
                            Case Is <= FigTypeConstants.FIG_CURVE
                                If (PointMoveDirection And &H1) = 0 Then
                                    MfActive.MovePoint(nPointIndex, MfActive(nPointIndex) - MoveStep, MfActive.DataY(nPointIndex))
                                End If
                                Redraw()
                                bEditFlag = True
                                Exit Sub
                            Case Else
                                If nPointIndex = 6 Or nPointIndex = 7 Then
                                    MfActive.MovePoint(nPointIndex, MfActive(nPointIndex) - MoveStep, MfActive.DataY(nPointIndex))
                                    Redraw()
                                    bEditFlag = True
                                    Exit Sub
                                End If
                        End Select

                    End If
                End If
                DoMoveLeft(n)
            Case Keys.Right
                If Me.ActiveControl Is picThumbnail Then
                    If MfPage + 1 <= MfPageMax Then
                        '１頁送る(1/10表示モード時左右は１頁単位で送り)
                        PageTo(MfPage + 1, True)
                    End If
                    Exit Sub
                ElseIf bPointFlag Then
                    If MfActive IsNot Nothing Then
                        Select Case MfActive.FigType
                            Case Is <= FigTypeConstants.FIG_CURVE
                                If (PointMoveDirection And &H1) = 0 Then
                                    MfActive.MovePoint(nPointIndex, MfActive(nPointIndex) + MoveStep, MfActive.DataY(nPointIndex))
                                End If
                                Redraw()
                                bEditFlag = True
                                Exit Sub
                            Case Else
                                If nPointIndex = 6 Or nPointIndex = 7 Then
                                    MfActive.MovePoint(nPointIndex, MfActive(nPointIndex) + MoveStep, MfActive.DataY(nPointIndex))
                                    Redraw()
                                    bEditFlag = True
                                    Exit Sub
                                End If
                        End Select

                    End If
                End If
                DoMoveRight(n)
            Case Keys.Escape
                ' Escape undoes the most specific pending state first: it cancels the bitmap
                ' transform, then a print in progress, then hides the colour picker, and only
                ' otherwise returns to the pointer tool.
                If bXTransformBmp Then
                    '変形ビットマップキャンセルモード中に教えて終わり
                    bXTransformBmp = False
                    If mmExtract IsNot Nothing Then
                        ' Cancelling the transform makes the extracted object (mmExtract) active
                        ' again and removes the temporary range object from the page.
                        MfActive = mmExtract
                        mmExtract = Nothing
                    End If
                    If mmRange IsNot Nothing Then
                        RemoveMfItem(mmRange)
                        mmRange = Nothing
                    End If
                    Redraw()
                ElseIf pubPrintEscaped <> 0 Then
                    ' Setting pubPrintEscaped to 2 signals the running print that Escape was
                    ' pressed, and the key is marked handled.
                    pubPrintEscaped = 2
                    e.Handled = True
                ElseIf picColor.Visible Then
                    picColor.Visible = False
                Else
                    FigTypeTask(FigTypeConstants.FIG_POINTER) 'ファンダメンタルモードを解除（基本）
                End If

            Case Keys.B
                ' These Ctrl checks run only when Ctrl is actually held; under the Ctrl lock the
                ' first Select has already handled these letters.
                If CTRL_MASK Then 'Ctrl+B
                    DoBold()
                End If

            Case Keys.I
                If CTRL_MASK Then 'Ctrl+I
                    DoItalic() 'イタリック
                End If

            Case Keys.R
                If CTRL_MASK Then 'Ctrl+R
                    If bDrawFlag Then
                        ' A real Ctrl+R scrolls right only in draw mode and only when Regroup is
                        ' disabled, so the Regroup menu item takes priority when it can act.
                        If Not MenuGroup_Regroup.Enabled Then
                            ScrollLeftRight(1)
                        End If
                    End If
                End If

            Case Keys.T
                If CTRL_MASK Then 'Ctrl+T
                    EditCaption()
                End If

            Case Keys.U
                If CTRL_MASK Then 'Ctrl+U
                    If bDrawFlag Then
                        ScrollUpDown(-1)
                    Else 'タイプライタスタイル 下線
                        DoUnderline()
                    End If
                End If

            ' Both the main-keyboard and the numeric keypad plus and minus keys zoom with Ctrl.
            Case Keys.Oemplus, Keys.Add
                If CTRL_MASK Then 'Ctrl+[+]
                    'キャンバスの表示倍率をアップ
                    ZoomUp()
                End If

            Case Keys.OemMinus, Keys.Subtract
                If CTRL_MASK Then 'Ctrl+[-]
                    'キャンバスの表示倍率をダウン
                    ZoomDown()
                End If

            ' Paging keys pass whether the thumbnail strip has focus, so PageTo can choose between
            ' single-page and thumbnail behaviour. Page Down and Page Up stop at MfPageMax and at
            ' 0.
            Case Keys.End
                '１頁表示モード時：末頁へ移動
                '１０頁表示モード時：末頁の属する頁＋９頁へ移動（一つ戻る）
                PageTo(MfPageMax, Me.ActiveControl Is picThumbnail)

            Case Keys.Next
                '１頁表示モード時：１頁送る(1/10表示モード時左右は１頁単位で送り)
                '１０頁表示モード時：１０頁送る
                If MfPage < MfPageMax Then
                    PageTo(MfPage + 1, Me.ActiveControl Is picThumbnail)
                End If

            Case Keys.Prior
                '１頁表示モード時：１頁戻る
                '１０頁表示モード時：１０頁戻る
                If MfPage > 0 Then
                    PageTo(MfPage - 1, Me.ActiveControl Is picThumbnail)
                End If

            Case Keys.Home
                '１頁表示モード時：先頭頁へ移動
                '１０頁表示モード時：先頭頁へ移動
                PageTo(0, Me.ActiveControl Is picThumbnail)

            Case Keys.Insert '旧レーンから
                ' Shift+Insert pastes (n = 1) and Ctrl+Insert copies (n = 2). Any other
                ' combination, including Insert with no modifier, does nothing.
                If n = 1 Then
                    DoMenuPaste()
                ElseIf n = 2 Then
                    DoMenuCopy()
                End If

            Case Keys.F2
                'ctrl-shift-F2フルスクリーンの時Ctrlロックが反応しないバグ対応20151007
                If SHIFT_MASK Then
                    btnCtrlLock.PerformClick()
                Else
                    If mF2Menu IsNot Nothing Then
                        bF2MenuByKey = True
                        CType(mF2Menu, ToolStripMenuItem).PerformClick()
                        bF2MenuByKey = False
                    End If
                End If

            Case Keys.F7
                If MfActive IsNot Nothing Then
                    ' ShiftCtrl is tested first because Shift and Ctrl are each also true on their
                    ' own. Shift+Ctrl+F7 gives guide code 21, Shift 19, Ctrl 20 and plain 18; F9
                    ' uses 15, 13, 14 and 12 in the same order.
                    If ShiftCtrl Then
                        MoveGuideOnActiveObject(21)
                    ElseIf SHIFT_MASK Then
                        MoveGuideOnActiveObject(19)
                    ElseIf CTRL_MASK Then
                        MoveGuideOnActiveObject(20)
                    Else
                        MoveGuideOnActiveObject(18)
                    End If
                End If

            Case Keys.F9
                If MfActive IsNot Nothing Then
                    If ShiftCtrl Then
                        MoveGuideOnActiveObject(15)
                    ElseIf SHIFT_MASK Then
                        MoveGuideOnActiveObject(13)
                    ElseIf CTRL_MASK Then
                        MoveGuideOnActiveObject(14)
                    Else
                        MoveGuideOnActiveObject(12)
                    End If
                End If

            Case Keys.F10
                If SHIFT_MASK Then
                    '総合メニューの表示
                    RightMenuPopup()
                    e.Handled = True
                End If

            ' The Apps key, and Shift+F10 above, open the same general context menu and mark the
            ' key handled.
            Case Keys.Apps  ' メニューキーの処理 20110426
                RightMenuPopup()
                e.Handled = True

            Case Keys.Enter '全アクティブをカレントオブジェクトのみに、カレントオブジェクトのみをアクティブに 20140107
                ' Enter finishes a pending bitmap transform first. Only with no modifier (n = 0)
                ' does it deselect every selected object except the active one.
                If bXTransformBmp Then
                    bXTransformBmp = False
                    EndXTransformBmp() 'SHIFT+リターンキーで拡大後確定する
                ElseIf n = 0 Then
                    For Each primitive In MfCollection(MfPage)
                        If primitive.Selected Then
                            If primitive IsNot MfActive Then
                                primitive.Selected = False
                                ' i is reused here as a flag for whether anything was deselected;
                                ' when nothing was, a help message explains the Tab and Enter
                                ' behaviour instead of redrawing.
                                i = 1
                            End If
                        End If
                    Next
                    If i > 0 Then
                        Redraw()
                    Else
                        GMsgBox("複数のオブジェクトが選択された状態でTABキーを押すとアクティブオブジェクトを切り替えることができ、リターンキーを押すとアクティブオブジェクトだけを残して他のオブジェクトの選択状態を解除できます。", MsgBoxStyle.Information)
                    End If
                End If
            ' The digit keys send F1 to F10 to the form, with 0 standing for F10.
            Case Keys.D1    'パレットのF1に同じ 20130103
                SendKey("{F1}")
            Case Keys.D2    'パレットのF2に同じ 20130103
                SendKey("{F2}")
            Case Keys.D3    'パレットのF3に同じ 20130103
                SendKey("{F3}")
            Case Keys.D4    'パレットのF4に同じ 20130103
                SendKey("{F4}")
            Case Keys.D5    'パレットのF5に同じ 20130103
                SendKey("{F5}")
            Case Keys.D6    'パレットのF6に同じ 20130103
                SendKey("{F6}")
            Case Keys.D7    'パレットのF7に同じ 20130103
                SendKey("{F7}")
            Case Keys.D8    'パレットのF8に同じ 20130103
                SendKey("{F8}")
            Case Keys.D9    'パレットのF9に同じ 20130103
                SendKey("{F9}")
            Case Keys.D0    'パレットのF10に同じ 20130103
                SendKey("{F10}")
        End Select

        ' Numeric keypad keys act on the guide only while it is shown and an object is active.
        ' With Ctrl, keypad digit d runs DoMenuMoveObject(10 + d), for example keypad 7 runs 17.
        ' Without Ctrl, each digit maps to a fixed MoveGuideOnActiveObject code, if UseNumpadGuide
        ' allows it.
        If pubGuideShow Then
            If MfActive IsNot Nothing Then
                '静的ガイドの移動は（テンキーのテン＝10の斜め関係はテンキーのノ＝No＝の文字列と関連している。
                Select Case e.KeyCode
                    Case Keys.NumPad1
                        If CTRL_MASK Then
                            DoMenuMoveObject(11)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(8)
                        End If
                    Case Keys.NumPad4
                        If CTRL_MASK Then
                            DoMenuMoveObject(14)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(0)
                        End If
                    Case Keys.NumPad7
                        If CTRL_MASK Then
                            DoMenuMoveObject(17)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(6)
                        End If
                    Case Keys.NumPad2
                        If CTRL_MASK Then
                            DoMenuMoveObject(12)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(3)
                        End If
                    Case Keys.NumPad5
                        If CTRL_MASK Then
                            DoMenuMoveObject(15)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(4)
                        End If
                    Case Keys.NumPad8
                        If CTRL_MASK Then
                            DoMenuMoveObject(18)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(2)
                        End If
                    Case Keys.NumPad3
                        If CTRL_MASK Then
                            DoMenuMoveObject(13)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(9)
                        End If

                    Case Keys.NumPad6
                        If CTRL_MASK Then
                            DoMenuMoveObject(16)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(1)
                        End If

                    Case Keys.NumPad9
                        If CTRL_MASK Then
                            DoMenuMoveObject(19)
                        ElseIf UseNumpadGuide() Then
                            MoveGuideOnActiveObject(7)
                        End If
                End Select
            End If

            ' Keypad 0 does not need an active object: Ctrl aligns to the canvas, and otherwise
            ' the guide moves to the canvas centre. When the guide is hidden, only the Ctrl
            ' alignment is available.
            If e.KeyCode = Keys.NumPad0 Then
                If CTRL_MASK Then
                    DoMenuAlignCanvas(0)
                ElseIf UseNumpadGuide() Then
                    pubGuideX = 0.5 * CanvasWidth 'キャンバス中央にガイド座標を移動
                    pubGuideY = 0.5 * CanvasHeight
                    Redraw()
                End If
            End If
        Else
            If e.KeyCode = Keys.NumPad0 Then
                If CTRL_MASK Then
                    DoMenuAlignCanvas(0)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts the guide at the mouse position: client pixels are divided by the zoom to get canvas
    ''' units, for example (300,150) at zoom 1.5 gives (200,100). The values pass through
    ''' AdjustToGrid before being stored, and the guide is shown and redrawn.
    ''' </summary>
    Private Sub GuideToPointer()
        Dim pt As Point
        Dim xx As Single
        Dim yy As Single
        pt = picCanvas.PointToClient(MousePosition)
        xx = pt.X / ZoomCanvas
        yy = pt.Y / ZoomCanvas
        AdjustToGrid(xx, yy)
        pubGuideX = xx
        pubGuideY = yy
        pubGuideShow = True
        Redraw()
    End Sub

    ''' <summary>
    ''' Steps the zoom up by clicking a zoom-menu entry; bInZoomUp blocks a nested call while that
    ''' click is being handled.
    ''' </summary>
    Private Sub ZoomUp()
        Dim idx As Integer, nn As Integer, stitem As String
        If Not bInZoomUp Then
            bInZoomUp = True
            With PopupMenuZoom

                nn = -1
                ' The last menu item is never scanned. Entries ending in "%" are read as
                ' percentages, and the first one in menu order above the current zoom is chosen.
                ' For example, with entries 50%, 100% and 200% at zoom 1.0, 100% is not greater,
                ' so 200% is clicked.
                For idx = 0 To .Items.Count - 2
                    stitem = CType(.Items.Item(idx), ToolStripMenuItem).Text
                    If Strings.Right(stitem, 1) = "%" Then
                        If 0.01 * Val(Strings.Left(stitem, Len(stitem) - 1)) > ZoomCanvas Then
                            nn = idx
                            Exit For
                        End If
                    End If
                Next
                If nn < 0 Then
                    ' When no entry exceeds the current zoom, the item two places before the end
                    ' is clicked.
                    nn = .Items.Count - 3
                End If
                .Items.Item(nn).PerformClick()
            End With
            bInZoomUp = False
        End If
    End Sub

    ''' <summary>
    ''' Steps the zoom down by the mirror image of ZoomUp, guarded by bInZoomDown against a nested
    ''' call.
    ''' </summary>
    Private Sub ZoomDown()
        Dim idx As Integer, nn As Integer, stitem As String
        If Not bInZoomDown Then
            bInZoomDown = True
            With PopupMenuZoom
                nn = 0
                ' Scans backwards from the second-to-last item and picks the first percentage
                ' below the current zoom; if none is below, item 0 is clicked.
                For idx = .Items.Count - 2 To 0 Step -1 'Sub-menuでカウントを戻す
                    stitem = CType(.Items.Item(idx), ToolStripMenuItem).Text
                    If Strings.Right(stitem, 1) = "%" Then
                        If 0.01 * Val(Strings.Left(stitem, Len(stitem) - 1)) < ZoomCanvas Then
                            nn = idx
                            Exit For
                        End If
                    End If
                Next
                .Items.Item(nn).PerformClick()
            End With
            bInZoomDown = False
        End If
    End Sub
End Class
