' Runs bitmap operations on the form's current picture and handles the caption editor's buttons,
' font, alignment and context menu. DoBitmapConvert first turns a non-bitmap picture into a
' bitmap, then lets the user pick one operation and runs it on the MfPicture stored under
' PictureName. Each operation returns a new picture name, "OK" for a change made in place, or an
' empty string for failure, and one shared block at the end acts on that result. Caption, font and
' alignment changes are copied to MfActive and redrawn at once only while chkImmediate is visible
' and checked. The sLast fields carry prompt answers from one call to the next, and
' UseTransparent, TransparentColor and AlphaInverse are changed here directly.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Friend Class frmFund
    Inherits System.Windows.Forms.Form
    ' sLastContrast, sLastRotation, sLastReplaceFrom, sLastReplaceTo, sLastTransparent and
    ' sLastRandomDots keep the last answer of each bitmap operation's prompt; bInTextChanged blocks
    ' nested TextChanged events.
    Private sLastContrast, sLastRotation, sLastReplaceFrom, sLastReplaceTo, sLastTransparent, sLastRandomDots As String
    Private bInTextChanged As Boolean

#Region "表示モード初期化処理"
    'ビットマップ変換
    Private Sub DoBitmapConvert()
        ' With no picture selected the whole routine does nothing.
        If Len(PictureName) > 0 Then
            Dim i As Integer, iMove As Integer
            Dim fRotate As Single, bRemain As Boolean, ans As String
            Dim sFind As String, sReplace As String
            Dim cb As ColorButton, sAns As String
            Dim Mf As MfPicture, objPicture As Bitmap, g As Graphics
            Mf = MfPicCollection(PictureName)
            If Not Mf.IsBitmap Then
                If GMsgBox("現在のピクチャーはビットマップではありません。<BR>ビットマップに変換した上でビットマップ操作を行います。", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
                ' A picture that is not a bitmap is drawn at its own size onto a bitmap cleared to
                ' white. ReleaseHdc is called before the Graphics is disposed, so the drawing is
                ' finished before the bitmap is handed on. ReplaceWith returns the name the bitmap
                ' is stored under, and an empty name means the conversion failed.
                objPicture = New Bitmap(Mf.GetWidth, Mf.GetHeight)
                g = Graphics.FromImage(objPicture)
                g.Clear(Color.White)
                Mf.PictureRender(g.GetHdc.ToInt32, 0, 0, Mf.GetWidth(), Mf.GetHeight(), 1.0, True, 0, 0, 0, 0, False, 0, 0, 0, False)
                g.ReleaseHdc()
                g.Dispose()
                g = Nothing
                ans = Mf.ReplaceWith(objPicture, PictureName)
                If Len(ans) = 0 Then
                    GMsgBox("現在のピクチャーをビットマップに変換できません。", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                Me.PictureName = ans
                ' The picture is looked up again because the conversion may have stored it under a
                ' different name.
                Mf = MfPicCollection(PictureName)
            End If
            ' Indices 0 to 6 select the seven operations. Any other result, including the cancel
            ' entry, reaches Case Else and leaves without changing anything.
            i = ChooseBox("ビットマップ操作", "白黒化", "コントラスト", "自由回転", "色の置換", "透明色の設定", "半透明化", "ランダムドット化", "キャンセル#")
            Select Case i
                Case 0
                    Cursor.Current = Cursors.WaitCursor
                    ans = Mf.GrayPicture
                Case 1
                    ' The answer goes through Eval, so an expression such as "5*4" gives 20 and
                    ' raises the contrast by 20.
                    i = CInt2(Eval(Narrow(GInputBox(Nothing, "コントラストを上げるときは1～255、下げるときは-1～-255で値を入力してください。", , sLastContrast, "10"))).Real)
                    ' Zero is rejected because it would change nothing. The last value is kept in
                    ' sLastContrast only after it passes this range check.
                    If i = 0 Or i < -255 Or i > 255 Then Exit Sub
                    sLastContrast = i
                    Cursor.Current = Cursors.WaitCursor
                    ans = Mf.Contrast(i)
                Case 2
                    sAns = Narrow(GInputBox(Nothing, "回転角度（-360.000～360.000）を入力してください。<BR>角度が正のときは時計回り、負ののときは反時計回りに回転させます。<BR 2>回転で元のサイズの範囲外になる画像を削除するときは、<BR>回転角度に続いて、カンマで区切って 1 を指定してください。", , sLastRotation, "10.0"))
                    ' The answer has the form "angle" or "angle,flag". For example, "30,1" gives
                    ' fRotate 30 and bRemain True, and "30" leaves bRemain False.
                    iMove = InStr(sAns, ",")
                    If iMove > 0 Then
                        fRotate = Eval(Strings.Left(sAns, iMove - 1)).Real
                        bRemain = Val(Mid(sAns, iMove + 1)) <> 0
                    Else
                        fRotate = Eval(sAns).Real
                    End If
                    ' Only angles strictly between -360 and 360 are accepted, and 0 is rejected.
                    ' sLastRotation keeps the raw text, including any flag, so the next prompt
                    ' shows it unchanged.
                    If fRotate = 0 Or fRotate <= -360! Or fRotate >= 360! Then Exit Sub
                    sLastRotation = sAns
                    Cursor.Current = Cursors.WaitCursor
                    ' The area uncovered by the rotation is given the current page's background
                    ' colour.
                    ans = Mf.Rotate(fRotate, MfCollection(MfPage).BackColor, bRemain)
                Case 3
                    cb = frmInput.ColButton1
                    ' sLastReplaceFrom remembers the last answer. Codes 1 to 4 preselect the
                    ' matching corner colour on the shared colour button, and anything else is read
                    ' as an R,G,B value.
                    Select Case sLastReplaceFrom
                        ' The codes follow the corner list in the prompt: 1 is (0,0), 2 is (0,-1),
                        ' 3 is (-1,0) and 4 is (-1,-1), where -1 stands for the far edge. An empty
                        ' value is treated as code 1.
                        Case "1", ""
                            cb.Color = Mf.GetColor(0, 0)
                        Case "2"
                            cb.Color = Mf.GetColor(0, -1)
                        Case "3"
                            cb.Color = Mf.GetColor(-1, 0)
                        Case "4"
                            cb.Color = Mf.GetColor(-1, -1)
                        Case Else
                            cb.Color = ToColor(sLastReplaceFrom)
                    End Select
                    ' The shared colour button on frmInput is shown only while a prompt is open,
                    ' and it is hidden again as soon as each prompt returns.
                    cb.Visible = True
                    cb = Nothing
                    sFind = Narrow(GInputBox(Nothing, "どの色を元に置換するか指定してください。<BR 2>" _
                            & "1.左上隅の点<BR>2.左下隅の点<BR>3.右上隅の点<BR>4.右下隅の点<BR 2>" _
                            & "置換前の色を直接指定するときはR(赤)G(緑)B(青)の値(0～255)をカンマで区切って入力するか、色ボタンで選択してください。", , sLastReplaceFrom, "1"))
                    frmInput.ColButton1.Visible = False
                    ' An empty answer cancels. sFind goes to ReplaceColor unchanged, so a corner
                    ' code or an R,G,B value is interpreted there.
                    If Len(sFind) = 0 Then Exit Sub
                    sLastReplaceFrom = sFind
                    ' The second prompt preselects the last target colour, which defaults to white
                    ' ("255,255,255").
                    frmInput.ColButton1.Color = ToColor(sLastReplaceTo)
                    frmInput.ColButton1.Visible = True
                    sReplace = Narrow(GInputBox(Nothing, "置換後のR(赤)G(緑)B(青)の値(0～255)をカンマで区切って入力するか、色ボタンで選択してください", , sLastReplaceTo, "255,255,255"))
                    frmInput.ColButton1.Visible = False
                    If Len(sReplace) = 0 Then Exit Sub
                    sLastReplaceTo = sReplace
                    Cursor.Current = Cursors.WaitCursor
                    ans = Mf.ReplaceColor(sFind, sReplace)
                Case 4
                    cb = frmInput.ColButton1
                    ' When transparency is already on, its colour is preselected, and
                    ' sLastTransparent is rewritten as R,G,B so the prompt shows that colour.
                    If UseTransparent Then
                        cb.Color = TransparentColor
                        sLastTransparent = ToRGB(TransparentColor)
                    Else
                        Select Case sLastTransparent
                            Case "1", ""
                                cb.Color = Mf.GetColor(0, 0)
                            Case "2"
                                cb.Color = Mf.GetColor(0, -1)
                            Case "3"
                                cb.Color = Mf.GetColor(-1, 0)
                            Case "4"
                                cb.Color = Mf.GetColor(-1, -1)
                            Case Else
                                cb.Color = TransparentColor
                                sLastTransparent = ToRGB(TransparentColor)
                        End Select
                    End If
                    cb.Visible = True
                    cb = Nothing
                    sFind = Narrow(GInputBox(Nothing, "どの色を透明化するか指定してください。<BR 2>" _
                            & "<BLUE>0.透明色解除</COL><BR>" _
                            & "1.左上隅の点<BR>2.左下隅の点<BR>3.右上隅の点<BR>4.右下隅の点<BR 2>" _
                            & "透明化する色を直接指定するときは、R(赤)G(緑)B(青)の値(0～255)をカンマで区切って入力するか、色ボタンで選択してください。", , sLastTransparent, "1"))
                    frmInput.ColButton1.Visible = False
                    If Len(sFind) = 0 Then Exit Sub
                    sLastTransparent = sFind
                    ' Choosing 0 turns transparency off and sets the colour to 0. Any other answer
                    ' turns it on with a corner colour or a parsed R,G,B value. The bitmap itself
                    ' is not changed, which is why the result is "OK".
                    Select Case Trim(sFind)
                        Case "0"
                            UseTransparent = False
                            TransparentColor = 0
                        Case "1"
                            UseTransparent = True
                            TransparentColor = Mf.GetColor(0, 0)
                        Case "2"
                            UseTransparent = True
                            TransparentColor = Mf.GetColor(0, -1)
                        Case "3"
                            UseTransparent = True
                            TransparentColor = Mf.GetColor(-1, 0)
                        Case "4"
                            UseTransparent = True
                            TransparentColor = Mf.GetColor(-1, -1)
                        Case Else
                            UseTransparent = True
                            TransparentColor = ToColor(sFind)
                    End Select
                    ' The same warning appears in the semi-transparency branch, so it is shown
                    ' whichever of the two settings is turned on second.
                    If UseTransparent And AlphaInverse > 0 Then
                        GMsgBox("透明色と半透明の両方を有効にすると、表示倍率が高いときに正常に表示できないことがあります。<BR>" _
                                & "また、このピクチャーを高精度で出力するには、ビットマップ形式でコピーするかビットマップ形式でファイルに保存する必要があります。", _
                            MsgBoxStyle.Information)
                    End If
                    ans = "OK"
                Case 5
                    CenterAlign(frmAlphaFill, DLG_VERTPOS.DVP_Center)
                    With frmAlphaFill
                        ' AlphaInverse stores 255 minus the opacity chosen in the dialog, and 0
                        ' means the effect is off. For example, an earlier choice of 200 was
                        ' stored as 55 and is shown as 255-55=200 again. With no stored value the
                        ' dialog opens at 128. Values above 255 are passed through unchanged in
                        ' both directions.
                        If AlphaInverse > 255 Then
                            .FillAlpha = AlphaInverse
                        ElseIf AlphaInverse > 0 Then
                            .FillAlpha = 255 - AlphaInverse
                        Else
                            .FillAlpha = 128
                        End If
                        ' Tag is cleared first so that an "NA" left over from an earlier run
                        ' cannot switch the effect off.
                        .Tag = Nothing
                        If .ShowDialog <> DialogResult.OK Then
                            Exit Sub
                        ElseIf CStr(.Tag) = "NA" Then
                            AlphaInverse = 0
                        Else
                            AlphaInverse = .FillAlpha
                            ' A choice of 0 becomes AlphaInverse 255, which is fully transparent.
                            ' A choice of 255 becomes 0, which is the same as off.
                            If AlphaInverse = 0 Then GMsgBox("完全に透明にすると、読み込んだピクチャーは表示されません。", MsgBoxStyle.Information)
                            If AlphaInverse <= 255 Then AlphaInverse = 255 - AlphaInverse
                        End If
                    End With
                    If AlphaInverse <> 0 Then
                        If UseTransparent Then
                            GMsgBox("透明色と半透明の両方を有効にすると、表示倍率が高いときに正常に表示できないことがあります。<BR>" _
                                & "また、このピクチャーを高精度で出力するには、ビットマップ形式でコピーするかビットマップ形式でファイルに保存する必要があります。", _
                            MsgBoxStyle.Information)
                        End If
                    End If
                    ans = "OK"
                Case 6
                    ' The answer has the form "percent" or "percent,RGBmask". With no mask all
                    ' three channels are used ("111").
                    sAns = Narrow(GInputBox(Nothing, "ランダムドット化の程度を現在の色に対するパーセントで設定してください。<BR>" _
                                & "特定の色要素だけをランダムドット化するにはパーセント設定に引き続いて、カンマで区切ってRGBに対応する桁を0または1で指定してください。<BR 2>" _
                                & "100 － 赤のみ調整<BR>010 － 緑のみ調整<BR>101 － 赤と青を調整<BR>" _
                                , , sLastRandomDots, "10"))
                    If Len(sAns) = 0 Then Exit Sub
                    iMove = InStr(sAns, ",")
                    If iMove > 0 Then
                        fRotate = Eval(Strings.Left(sAns, iMove - 1)).Real
                        sReplace = Trim(Mid(sAns, iMove + 1))
                    Else
                        fRotate = Eval(sAns).Real
                        sReplace = "111"
                    End If
                    ' The percentage must be greater than 0 and at most 100.
                    If fRotate <= 0! Or fRotate > 100! Then Exit Sub
                    sLastRandomDots = sAns
                    Cursor.Current = Cursors.WaitCursor
                    Using gr As Graphics = frmMain.CreateGraphics
                        ' Each mask digit is multiplied by its channel's byte in a COLORREF: red
                        ' 255, green 65280, blue 16711680. For example, "10,101" gives
                        ' 255+0+16711680=16711935, so only red and blue change. The device context
                        ' is taken from frmMain and released before the Graphics is disposed.
                        ans = Mf.RandomDots(gr.GetHdc.ToInt32, fRotate, CInt2(255 * Val(Strings.Left(sReplace, 1)) + 65280 * Val(Mid(sReplace, 2, 1)) + 16711680 * Val(Strings.Right(sReplace, 1))), UseTransparent, TransparentColor)
                        gr.ReleaseHdc()
                    End Using
                Case Else
                    Cursor.Current = Cursors.Default
                    Exit Sub
            End Select
            'ビットマップ処理コマンドへ戻る
            Cursor.Current = Cursors.Default
            ' With no active figure, only PictureName follows a new picture name. With an active
            ' figure, an undo step is recorded before the figure's picture name changes, and the
            ' view is then redrawn.
            If Len(ans) > 0 Then
                If MfActive Is Nothing Then
                    If ans <> "OK" Then PictureName = ans
                Else
                    Call frmMain.SetUndo()
                    If ans <> "OK" Then
                        PictureName = ans
                        MfActive.PictureName = ans
                    End If
                    frmMain.Redraw(False)
                End If
            Else
                GMsgBox("ビットマップ操作に失敗しました。", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

#End Region

#Region "キー入力処理"
    'Captionの値が変わる
    Private Sub txtCaption_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtCaption.KeyUp
        ' TagUnderline is run again after every key release and every mouse press in the caption
        ' box.
        TagUnderline(txtCaption)
    End Sub
    Private Sub txtCaption_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtCaption.MouseDown
        TagUnderline(txtCaption)
    End Sub

    '別ウィンドウで文字列を確認しながら編集
    Private Sub cmdOpenWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenWindow.Click
        ' The caption text is edited in a modal notepad with the caret at the end. This form is
        ' hidden with AlphaHide while the notepad is open and shown again afterwards. The edited
        ' text is copied back however the notepad was closed, and the context menu is detached
        ' again afterwards.
        CenterAlign(frmNotePad, DLG_VERTPOS.DVP_Center)
        With frmNotePad.TextBox1
            .ContextMenuStrip = frmNotePad.PopupMenuEdit
            .Text = TextStringCrLf
            .SelectionStart = Len(.Text)
            AlphaHide(Me.Handle.ToInt32, True)
            frmNotePad.ShowDialog(Me)
            AlphaHide(Me.Handle.ToInt32, False)
        End With

        TextStringCrLf = frmNotePad.TextBox1.Text
        frmNotePad.TextBox1.ContextMenuStrip = Nothing
    End Sub

    'ヘルプの表示
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Call ShowHelpFundamental()
    End Sub
    Private Sub ShowHelpFundamental()

        On Error Resume Next
        ' An hs value of "figure" or an empty hs is replaced by a topic based on the figure type.
        ' Only "rectarea" and "pagearea" have their own topics. Any error from the help call is
        ' ignored.
        If hs = "figure" Or Len(hs) = 0 Then
            Select Case GetFundType()
                Case "rectarea"
                    ShowHelp(0, "rectarea")
                Case "pagearea"
                    ShowHelp(0, "pagearea")
                Case Else
                    ShowHelp(0, "")
            End Select
        Else
            ShowHelp(0, hs)
        End If
    End Sub

    ' 画像情報の表示
    Private Sub lblPicInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblPicInfo.Click
        ' If a viewer window titled with this picture name is already open, its timer is restarted
        ' and this dialog closes with Cancel. Otherwise the dialog closes with OK and a new viewer
        ' is created, using the active figure's bounds or the ToBe range as its display range.
        On Error Resume Next
        If Len(PictureName) > 0 Then
            hs = "drawpicture"
            Dim f As Form
            Dim bFound As Boolean
            For Each f In Application.OpenForms
                If TypeOf f Is frmPicShow Then
                    If f.Text = PictureName Then
                        DirectCast(f, frmPicShow).Timer1.Enabled = True
                        bFound = True
                        Exit For
                    End If
                End If
            Next
            If bFound Then
                Me.DialogResult = DialogResult.Cancel
            Else
                Me.DialogResult = DialogResult.OK
                Application.DoEvents()
                Dim fp As New frmPicShow
                fp.Text = PictureName
                fp.Page = MfPage
                If MfActive Is Nothing Then
                    fp.RangeMinX = CInt2(ToBeMinX)
                    fp.RangeMaxX = CInt2(ToBeMaxX)
                    fp.RangeMinY = CInt2(ToBeMinY)
                    fp.RangeMaxY = CInt2(ToBeMaxY)
                Else
                    fp.RangeMinX = CInt2(MfActive.MinX())
                    fp.RangeMaxX = CInt2(MfActive.MaxX())
                    fp.RangeMinY = CInt2(MfActive.MinY())
                    fp.RangeMaxY = CInt2(MfActive.MaxY())
                End If
                fp.Timer1.Enabled = True
            End If
        End If
    End Sub

    ' フォントの設定
    Private Sub cmdFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFont.Click
        With FontDialog1
            .Font = FontInUse
            .AllowScriptChange = True
            .ShowEffects = False
            ' Only a confirmed dialog changes FontInUse. The font is cloned so the dialog's own
            ' Font object is not shared, and vertical fonts are shown with a leading "@".
            If .ShowDialog(Me) <> DialogResult.Cancel Then
                FontInUse = .Font.Clone
                If .Font.GdiVerticalFont Then
                    lblFontNameSize.Text = "文字列(&C): @" & FontInUse.Name & "," & RoundFontSize(FontInUse.Size)
                Else
                    lblFontNameSize.Text = "文字列(&C): " & FontInUse.Name & "," & RoundFontSize(FontInUse.Size)
                End If
            Else
                Exit Sub
            End If
        End With

        If chkImmediate.Visible Then
            If chkImmediate.Checked Then
                ' Applying the font immediately ignores any exception, such as the one raised when
                ' no figure is active.
                Try
                    With MfActive
                        .FontName = FontInUse.Name
                        .FontSize = FontInUse.Size
                        .FontBold = FontInUse.Bold
                        .FontItalic = FontInUse.Italic
                        .FontUnderline = FontInUse.Underline
                        .FontStrikethru = FontInUse.Strikeout
                        frmMain.Redraw(False)
                    End With
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    '計算
    Private Sub cmdCalc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalc.Click
        Try
            Dim s1 As String, val1 As String
            With txtCaption
                ' The selected text, or the whole caption when nothing is selected, is evaluated
                ' and replaced by "expression=result". For example, "1+2" becomes "1+2=3". Nothing
                ' is written when EvalError reports an error.
                If .SelectionLength > 0 Then
                    s1 = .SelectedText
                    val1 = CStr(Eval(s1).Real())
                    If EvalError() = 0 Then
                        .SelectedText = s1 & "=" & val1
                    End If
                    .Focus()
                Else
                    s1 = .Text
                    If Len(Trim(s1)) > 0 Then
                        val1 = CStr(Eval(s1).Real())
                        If EvalError() = 0 Then
                            .SelectAll()
                            .SelectedText = s1 & "=" & val1
                        End If
                    Else
                        GMsgBox("表示文字列に計算式を入力して[計算]ボタンを実行すると、計算結果を記入します。<BR 2>" _
                                & "文字列を選択したときは、選択部分の式だけを計算します。")
                    End If
                    .Focus()
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "マニュアル位置指定処理"

    Public Sub New()
        MyBase.New()
        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' These entries fill the drop-down list, and index 4 selects "1.5" as the default.
        With Me.cmbBreakHeight.Items
            .Add("0")
            .Add(".5")
            .Add("1")
            .Add("1.2")
            .Add("1.5")
            .Add("1.7")
            .Add("2")
        End With
        cmbBreakHeight.SelectedIndex = 4
        optGVAlignMiddle.Checked = True
        optTHAlignCenter.Checked = True
        optTVAlignCenter.Checked = True
    End Sub

    Private Sub txtCaption_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCaption.TextChanged
        ' bInTextChanged blocks nested TextChanged events while the preview updates.
        If Not bInTextChanged Then
            bInTextChanged = True
            If chkImmediate.Visible Then
                If chkImmediate.Checked Then
                    If MfActive IsNot Nothing Then
                        Dim s As String
                        ' Tabs and line breaks are turned into <TAB> and <BR> tags before the text
                        ' is given to the figure. An evaluation error or an exception during the
                        ' redraw turns live preview off, so later typing no longer redraws.
                        s = txtCaption.Text
                        s = Replace(s, vbTab, "<TAB>")
                        s = Replace(s, vbCrLf, "<BR>")
                        MfActive.Caption = s
                        Try
                            frmMain.Redraw(False)
                            If EvalError() <> 0 Then
                                VarClear()
                                chkImmediate.Checked = False
                            End If
                        Catch ex As Exception
                            chkImmediate.Checked = False
                        End Try
                    End If
                End If
            End If
            bInTextChanged = False
        End If
    End Sub

    Private Sub DoTHAlign(ByVal iTHAlign As TextAlignConstants)
        If chkImmediate.Visible Then
            If chkImmediate.Checked Then
                Try
                    ' The existing vertical bits are kept through TA_VERT_MASK, and only the
                    ' horizontal part is replaced. DoTVAlign does the reverse with TA_HORZ_MASK.
                    MfActive.TextAlign = iTHAlign Or (MfActive.TextAlign And TextAlignConstants.TA_VERT_MASK)
                    frmMain.Redraw(False)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    Private Sub DoTVAlign(ByVal iTVAlign As TextAlignConstants)
        If chkImmediate.Visible Then
            If chkImmediate.Checked Then
                Try
                    MfActive.TextAlign = iTVAlign Or (MfActive.TextAlign And TextAlignConstants.TA_HORZ_MASK)
                    frmMain.Redraw(False)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

#End Region

    Private Sub PopupMenuToPNG_Click(sender As Object, e As EventArgs) Handles PopupMenuToPNG.Click
        On Error Resume Next
        If Len(PictureName) > 0 Then
            Dim Mf As MfPicture, s As String
            Mf = MfPicCollection(PictureName)
            ' ToPNG returns the name of the converted picture, and an empty result leaves
            ' PictureName unchanged.
            s = Mf.ToPNG
            If Len(s) > 0 Then PictureName = s
        End If
    End Sub

#Region "テキストエディタ"
    Private Sub PopupMenuEdit_Undo_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Undo.Click
        txtCaption.Undo()
    End Sub

    Private Sub PopupMenuEdit_Cut_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Cut.Click
        txtCaption.Cut()
    End Sub

    Private Sub PopupMenuEdit_Copy_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Copy.Click
        txtCaption.Copy()
    End Sub

    Private Sub PopupMenuEdit_Paste_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Paste.Click
        txtCaption.Paste()
    End Sub

    Private Sub PopupMenuEdit_SelectAll_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_SelectAll.Click
        txtCaption.SelectAll()
    End Sub

    Private Sub PopupMenuEdit_CopyText_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_CopyText.Click
        Try
            ' Text is placed on the clipboard only if ClearClipboard succeeded, and it is first
            ' converted to text without tags. Any clipboard exception is ignored.
            If ClearClipboard(ClipboardConstants.Text) Then
                Clipboard.SetText(ToTaglessText(txtCaption.Text))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PopupMenuEdit_PasteText_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_PasteText.Click
        Try
            ' Clipboard text is converted back to the tagged form before it is inserted at the
            ' caret.
            txtCaption.Paste(FromTaglessText(Clipboard.GetText))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PopupMenuEdit_Opening(sender As Object, e As CancelEventArgs) Handles PopupMenuEdit.Opening
        On Error Resume Next
        ' Items that need a selection are enabled only while text is selected. Both paste items
        ' are enabled only when the clipboard holds non-empty text.
        PopupMenuEdit_Undo.Enabled = txtCaption.CanUndo
        Dim b As Boolean = txtCaption.SelectionLength > 0
        PopupMenuEdit_Cut.Enabled = b
        PopupMenuEdit_Copy.Enabled = b
        PopupMenuEdit_CopyText.Enabled = b
        PopupMenuEdit_Delete.Enabled = b

        PopupMenuEdit_SelectAll.Enabled = txtCaption.TextLength > 0
        If Clipboard.ContainsText Then
            PopupMenuEdit_Paste.Enabled = Len(Clipboard.GetText) > 0
        Else
            PopupMenuEdit_Paste.Enabled = False
        End If
        PopupMenuEdit_PasteText.Enabled = PopupMenuEdit_Paste.Enabled
    End Sub

    Private Sub PopupMenuEdit_Delete_Click(sender As Object, e As EventArgs) Handles PopupMenuEdit_Delete.Click
        ' The selection is deleted through the edit control's window handle, not through the
        ' TextBox methods used by the other items.
        ApiTextDelete(txtCaption.Handle.ToInt32)
    End Sub

#End Region
End Class
