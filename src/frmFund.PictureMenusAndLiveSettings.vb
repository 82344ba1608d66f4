' Handles the picture menus and the live text settings of the figure dialog. The picture commands
' create, save and size the picture named by PictureName, which is kept in MfPicCollection, and
' store the size, alignment and clip choices in PicSizePercent, PicSizeAlign and PicSizeClip. The
' tag menus and the Unicode browser insert text into modMain.txtPopupTarget at the selection saved
' in nSelectionStart and nSelectionLength, or move the code page shown in pnlCode. The escapement,
' baseline, spacing, wrap and break-height handlers write straight to MfActive and redraw frmMain,
' but only while chkImmediate is visible and checked. The GotFocus handlers only assign a string
' to hs that depends on the focused control.
Option Strict Off
Option Explicit On
Partial Friend Class frmFund
	Inherits System.Windows.Forms.Form
	
	
#Region "Local Variables"
    ''' <summary>
    ''' Holds the start code exactly as it was last accepted in cmdUnicode_Click. While it is empty,
    ''' cmdUnicode_Click fills in "0391" as the default.
    ''' </summary>
    Private sLastUnicodeStart As String

#End Region
	
	''' <summary>
	''' The date and time are joined into a text that is passed to CreateOLE. An empty PictureName
	''' afterwards is treated as "nothing was created".
	''' </summary>
	Private Sub MenuCreateOLE_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        'エラーが発生すると表示が崩れるので
        Dim newPic As MfPicture
		Dim i As String
		i = CStr(Today) & "_" & CStr(TimeOfDay)
		newPic = New MfPicture
		newPic.CreateOLE(i, 0)
		' Nothing is added to the collection on failure, so PictureName and the save menu keep
		' their earlier state.
		If Len(newPic.PictureName) = 0 Then
            GMsgBox("オブジェクトは作られませんでした。", MsgBoxStyle.Exclamation, "", Nothing, 0)
		Else
			' The collection is keyed by the picture's own name. MenuRestoreFile_Click later looks
			' up the current picture with that same key.
			MfPicCollection.Add(newPic, newPic.PictureName)
			PictureName = newPic.PictureName
			MenuRestoreFile.Enabled = True
			' The offer is made only when the box is not already checked. Answering No leaves the
			' checkbox off.
			If Not chkNormal.Checked Then
                If GMsgBox("オブジェクトの縦横比を保つために<BLUE>[横幅を基準に正方な図形を表示]</COL>ボックスをチェックしますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes Then
					chkNormal.Checked = True
				End If
			End If
		End If
	End Sub
	
	Private Sub MenuSizePercent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSizePercent.Click
        On Error Resume Next
        'エラーが発生すると表示が崩れるので
        DoSizePercent()
		' Runs even when DoSizePercent fails partway under On Error Resume Next, so the wait
		' cursor is always cleared.
		Me.UseWaitCursor = False
	End Sub
	
	''' <summary>
	''' Reads and writes the same "percent[,h[,v]]" text that the prompt describes. PicSizeAlign
	''' packs the horizontal choice in the ones digit and the vertical choice in the tens digit. For
	''' example, PicSizePercent=50 with PicSizeAlign=11 is shown as "50,1,1".
	''' </summary>
	Private Sub DoSizePercent()
        Dim p As Integer
        Dim sp As Single
        Dim s As String
		Dim ss As String
		Dim i As String
		' When the percent is 0 or less, only "0" is shown and any stored alignment is hidden.
		If PicSizePercent > 0 Then
			s = CStr(PicSizePercent)
			' An alignment of 0 (centre, centre) is left out of the default text, so it appears as
			' just "200".
			If PicSizeAlign > 0 Then
				s = s & "," & PicSizeAlign Mod 10 & "," & PicSizeAlign \ 10
			End If
		Else
			s = "0"
		End If
		
		ss = "元のサイズを100%として表示サイズを入力してください。<BR >表示サイズに続いて、カンマで区切って左右の位置合わせ<blue>（0-中央、1-左、2-右）</col>、上下の位置合わせ<blue>（0-中央、1-上、2-下）</col>を指定できます。<BR><BR>（例）<BR>200<LTEXT 10>元のサイズの2倍の大きさで中央に表示<BR>50,1,1<LTEXT 10>元のサイズの半分の大きさで左上に表示<BR><BR><red>※</col>この設定は<blue>[横幅を基準に正方な図形を表示]</col>及び<blue>[図形の縦配置]</col>の設定よりも優先されます。<BR><BR>設定を解除するときは0を入力してください｡ "
		i = Narrow(GInputBox(Nothing, ss, "", s, "", "", False))
		' An empty answer leaves every setting as it was.
		If Len(i) > 0 Then
			p = InStr(i, ",")
			' The part before the first comma is the percent and the rest is kept for the
			' alignment. For "50,1,1", sp becomes 50 and i becomes "1,1".
			If p > 0 Then
                sp = Eval(Microsoft.VisualBasic.Left(i, p - 1)).Real
				i = Trim(Mid(i, p + 1))
			Else
				sp = Eval(i).Real
				i = vbNullString
			End If
			' Negative values are ignored. An answer of 0 sets the percent to 0 and leaves
			' PicSizeAlign untouched.
			If Not (sp < 0) Then
				PicSizePercent = sp
				If PicSizePercent > 0 Then
					' A percent given with no alignment resets the alignment to centre, centre.
					If Len(i) = 0 Then
						PicSizeAlign = 0
					Else
						p = InStr(i, ",")
						' For "1,1" this gives 1 + 10*1 = 11. For a single value such as "2", only
						' the horizontal digit is set, which gives 2.
						If p > 0 Then
                            PicSizeAlign = CInt2(Eval(Microsoft.VisualBasic.Left(i, p - 1)).Real + 10 * Eval(Mid(i, p + 1)).Real)
						Else
                            PicSizeAlign = CInt2(Eval(i).Real)
						End If
					End If
				End If
			End If
		End If
	End Sub
	
    Private Sub MenuRestoreFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRestoreFile.Click
        On Error Resume Next
        'エラーの場合表示が崩れる
        Dim initname As String
        Dim fn As String
        Dim p As Integer
        p = InStrRev(PictureName, " ")
        initname = Trim(Microsoft.VisualBasic.Left(PictureName, p - 1))
        ' The extension of that file name chooses which filters the dialog offers.
        p = InStrRev(initname, ".")
        Dim dlg As New SaveFileDialog
        If p > 0 Then
            Dim exts As String
            exts = Mid(initname, p + 1)
            ' BMP and PNG pictures may be saved in either format, with the source format listed
            ' first. Any other extension is offered only as itself.
            Select Case UCase(exts)
                Case "BMP"
                    With dlg
                        .Filter = "自動(*.bmp)|*.bmp|PNG形式(*.png)|*.png"
                        .FilterIndex = 1
                        .DefaultExt = exts
                        .FileName = initname
                        If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If
                        fn = .FileName
                        ' A typed name with no dot gets the extension of the filter the user
                        ' picked. For example, "pic" with the PNG filter selected becomes
                        ' "pic.png".
                        If InStr(fn, ".") = 0 Then
                            Select Case .FilterIndex
                                Case 1
                                    fn = fn & ".bmp"
                                Case 2
                                    fn = fn & ".png"
                            End Select
                        End If
                    End With
                Case "PNG"
                    With dlg
                        .Filter = "自動(*.png)|*.png|ﾋﾞｯﾄﾏｯﾌﾟ(*.bmp)|*.bmp"
                        .FilterIndex = 1
                        .DefaultExt = exts
                        .FileName = initname
                        If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If
                        fn = .FileName
                        If InStr(fn, ".") = 0 Then
                            Select Case .FilterIndex
                                Case 1
                                    fn = fn & ".png"
                                Case 2
                                    fn = fn & ".bmp"
                            End Select
                        End If
                    End With
                Case Else
                    With dlg
                        .Filter = "自動(*." & exts & ")|*." & exts
                        .FilterIndex = 1
                        .DefaultExt = exts
                        .FileName = initname
                        If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                            Exit Sub
                        End If
                        fn = .FileName
                        If InStr(fn, ".") = 0 Then
                            fn = fn & "." & exts
                        End If
                    End With
            End Select
        Else
            ' A name with no extension gets an all-files filter and is saved with the name exactly
            ' as entered.
            With dlg
                .FileName = initname
                .Filter = "すべて(*.*)|*.*"
                If .ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                fn = .FileName
            End With
        End If
        ' Lets pending window messages run after the dialog closes and before the save starts.
        Application.DoEvents()
        If Len(fn) > 0 Then
            ' The direction setting is passed along, so the saved file follows the same
            ' PicDirection value the form keeps.
            Call CType(MfPicCollection.Item(PictureName), MfPicture).SaveFile(fn, PicDirection)
        End If
    End Sub

	''' <summary>
	''' Wraps the text returned by PasteToString2 in a PASTEX tag. The tag replaces the selection
	''' that was saved when the popup opened. An empty result inserts nothing.
	''' </summary>
	Private Sub PopupMenuTag_Paste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuTag_Paste.Click
		Dim newhtml As String
		newhtml = frmMain.PasteToString2()
		If Len(newhtml) > 0 Then
			HTMLStr = "<PASTEX " & newhtml & ">"
            Dim p As Integer
            With modMain.txtPopupTarget
                ' NewPasteName keeps only the part before the first comma, trimmed. The whole text
                ' still goes into the tag.
                p = InStr(newhtml, ",")
                If p > 0 Then newhtml = Trim(Microsoft.VisualBasic.Left(newhtml, p - 1))
                NewPasteName = newhtml
                ' The selection is restored before Paste, because focus moved to the menu and the
                ' box's own selection may have changed.
                .SelectionStart = nSelectionStart
                .SelectionLength = nSelectionLength
                .Paste(HTMLStr)
                .Focus()
            End With
			hs = "captiontag#taghelp"
		End If
	End Sub
	
	Private Sub PopupMenuTag_PasteX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuTag_PasteX.Click
        GMsgBox("PASTEXタグを使うには、貼り付けたい図形オブジェクトをあらかじめコピーした後、<BLUE>[編集]</COL>メニューの<BLUE>[文字列中の図形]</COL>を利用して、この基本図形オブジェクトに貼り付けてください。<BR>そうすると、このメニューの中に貼り付け可能な図形のオブジェクト名が表示されるようになります。", MsgBoxStyle.OkOnly, "", Nothing, 0)
	End Sub
	
	''' <summary>
	''' Looks for the dropdown item named "MenuPasteX" followed by nIndex in PopupMenuTag_Figure.
	''' When it is missing, the item is created only if bCanAdd is True; otherwise Nothing is
	''' returned.
	''' </summary>
	Public Function MenuPasteX(ByVal nIndex As Integer, Optional ByVal bCanAdd As Boolean = False) As System.Windows.Forms.ToolStripItem
		Dim Item As System.Windows.Forms.ToolStripItem
		Dim FoundItem As System.Windows.Forms.ToolStripItem
		Dim Found As Boolean
		FoundItem = Nothing
		Found = False
        For Each Item In PopupMenuTag_Figure.DropDownItems
            If Item.Name = "MenuPasteX" & nIndex Then
                FoundItem = Item
                Found = True
                Exit For
            End If
        Next Item
        If Found = False Then
            If bCanAdd Then
                'メニュー項目が存在していないので作成
                Item = PopupMenuTag_Figure.DropDownItems.Add("P" & nIndex, Nothing, New EventHandler(AddressOf MenuPasteX1_Click))
                Item.Name = "MenuPasteX" & nIndex
                FoundItem = Item
            Else
                FoundItem = Nothing
            End If
        End If
        Return FoundItem
	End Function
	
	''' <summary>
	''' The clicked item's Text is inserted as it is, so each item's caption must be the exact text
	''' to paste.
	''' </summary>
	Private Sub MenuPasteX1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPasteX1.Click
		'保存しておいた選択範囲に貼り付け
        HTMLStr = CType(sender, System.Windows.Forms.ToolStripMenuItem).Text
        With modMain.txtPopupTarget
            .SelectionStart = nSelectionStart
            .SelectionLength = nSelectionLength
            .Paste(HTMLStr)
            .Focus()
        End With
		hs = "captiontag#taghelp"
    End Sub

    ''' <summary>
    ''' The default button is No while filling is off and Yes once it is on, so pressing Enter keeps
    ''' the current state.
    ''' </summary>
    Private Sub MenuPictureFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPictureFill.Click
        Dim s As Microsoft.VisualBasic.MsgBoxStyle
        If PicSizeClip = 0 Then s = MsgBoxStyle.DefaultButton2
        Select Case GMsgBox("基本図形の内部を現在のピクチャーで塗りつぶしますか。", MsgBoxStyle.YesNoCancel Or s, "", Nothing, 0)
            ' Filling forces a 100 % size with PicSizeAlign 11, which DoSizePercent shows as
            ' "100,1,1".
            Case MsgBoxResult.Yes
                PicSizeClip = 1
                PicSizePercent = 100
                PicSizeAlign = 11
            ' Cancel leaves every value unchanged. No turns filling off but keeps the size and
            ' alignment.
            Case MsgBoxResult.No
                PicSizeClip = 0
        End Select
    End Sub

    Private Sub cmdUnicode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUnicode.Click
		Dim cs As String 'Unicode文字列
		Dim ucs As String 'Unicode文字列
		Dim nc As Integer 'Unicodeコード
		Dim v As Collection
		
		If Len(sLastUnicodeStart) = 0 Then sLastUnicodeStart = "0391"
		' The blank entries followed by the sample start codes are handed to frmInput only for
		' this one prompt. InputCollection is cleared right after the prompt closes.
		v = New Collection
		v.Add("")
		v.Add("")
		v.Add("0391")
		v.Add("0100")
		v.Add("2013")
		v.Add("2190")
		v.Add("2713")
		frmInput.InputCollection = v
		cs = GInputBox(Nothing, "Unicodeの表示開始文字を16進数で入力してください。<BR><BR>＜例＞<TAB>0391: <times><0u0391></font>, greek capital letter alpha<BR><TAB>0100: <times><0u0100></font>, latin capital letter with macron<BR><TAB>2013: <times><0u2013></font>, en dash and dagger<BR><TAB>2190: <times><0u2190></font>, arrow and mathematical operation<BR><TAB>2713: <times><0u2713></font>, check marks", "", sLastUnicodeStart, "", "", False)
		frmInput.InputCollection = Nothing
		' An empty answer turns off Unicode display, hides the page buttons and repaints the code
		' panel.
		If Len(cs) = 0 Then
			cmdCodeNext.Visible = False
			cmdCodePrev.Visible = False
			bUnicode = False
			pnlCode.Refresh()
			Exit Sub
		End If
		ucs = cs
		' Accepts VB-style hex such as "&H2190&" as well as plain "2190", by stripping the prefix
		' and the trailing type character before parsing.
		If Microsoft.VisualBasic.Left(ucs, 2) = "&H" Then ucs = Mid(ucs, 3)
		If Microsoft.VisualBasic.Right(ucs, 1) = "&" Then ucs = Microsoft.VisualBasic.Left(ucs, Len(ucs) - 1)
		nc = CInt2(Val("&H" & ucs & "%"))
		' Codes below 256 are rejected. This keeps nUnicode at 256 or more, which
		' cmdCodePrev_Click relies on.
		If nc < 256 Then
			GMsgBox("Unicodeの指定が無効です。", MsgBoxStyle.OkOnly, "", Nothing, 0)
			cmdCodeNext.Visible = False
			cmdCodePrev.Visible = False
			bUnicode = False
			pnlCode.Refresh()
			Exit Sub
		End If
		
		cmdCodeNext.Visible = True
		cmdCodePrev.Visible = True
		
		' sLastUnicodeStart keeps the text as the user typed it, so it becomes the default the
		' next time the prompt opens.
		sLastUnicodeStart = cs
		nUnicode = nc
		bUnicode = True
		pnlCode.Refresh()
	End Sub
	
	''' <summary>
	''' Calls frmMain.AlphaHide only while no picture is loaded in the form.
	''' </summary>
	Private Sub lblPicInfo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPicInfo.DoubleClick
		'Windowテスト用
		If Len(PictureName) = 0 Then
			frmMain.AlphaHide()
		End If
	End Sub
	
	Private Sub cmdCodeNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCodeNext.Click
		' Moves the shown range forward by one 256-code page and repaints the panel.
		nUnicode = nUnicode + &H100s
		bUnicode = True
		pnlCode.Refresh()
	End Sub
	
	Private Sub cmdCodePrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCodePrev.Click
        ' Steps back only when at least 256 would remain. For example, starting at &H391 (913):
        ' 913 becomes 657, then 401, and then stops because 401 is not above 511.
        If nUnicode > 511 Then
			nUnicode = nUnicode - &H100s
			bUnicode = True
			pnlCode.Refresh()
		End If
	End Sub
	
	''' <summary>
	''' Applies the spin value right away only when immediate mode is shown and checked. Otherwise
	''' the value stays in the box to be applied some other way. Errors from bad values are ignored,
	''' so typing never raises an error.
	''' </summary>
	Private Sub txtEscapement_SpinTextChanged() Handles txtEscapement.SpinTextChanged
	  If chkImmediate.Visible Then 'visibleの時始めて設定
	  If chkImmediate.Checked Then
	    Try
	      MfActive.FontEscapement = LimitAngle(txtEscapement.Value)
	      frmMain.Redraw(False) '画面は更新
	    Catch ex As Exception
	    
	    End Try
	  End If
	  End If
	End Sub
	
	Private Sub txtBaseline_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEscapement.GotFocus, txtBaseline.GotFocus, txtExtra.GotFocus
        hs = "caption"
	End Sub
	
	''' <summary>
	''' Works the same way as the escapement handler, but the value is stored unchanged, without
	''' LimitAngle.
	''' </summary>
	Private Sub txtBaseline_SpinTextChanged() Handles txtBaseline.SpinTextChanged
        If chkImmediate.Visible Then 'visibleの時始めて設定
            If chkImmediate.Checked Then
                Try
                    MfActive.FontBaseline = txtBaseline.Value
                    frmMain.Redraw(False) '画面は更新
                Catch ex As Exception

                End Try
            End If
        End If
	End Sub
	
	''' <summary>
	''' The spacing value is converted to an integer with CInt2 before it is stored.
	''' </summary>
	Private Sub txtExtra_SpinTextChanged() Handles txtExtra.SpinTextChanged
        If chkImmediate.Visible Then 'visibleの時始めて設定
            If chkImmediate.Checked Then
                Try
                    MfActive.TextCharacterExtra = CInt2(txtExtra.Value)
                    frmMain.Redraw(False) '画面は更新
                Catch ex As Exception

                End Try
            End If
        End If
	End Sub
	
	''' <summary>
	''' Shared by the three wrap option handlers. The mode is set only in immediate mode, and errors
	''' are swallowed.
	''' </summary>
	Private Sub DoWrap(ByVal iWrapMode As MfMake.WrapModeConstants)
        If chkImmediate.Visible Then 'visibleの時始めて設定
            If chkImmediate.Checked Then
                Try
                    MfActive.WrapMode = iWrapMode
                    frmMain.Redraw(False) '画面は更新
                Catch ex As Exception

                End Try
            End If
        End If
	End Sub
	
    Private Sub optTHAlignBoth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTHAlignBoth.Click
        Call DoTHAlign(TextAlignConstants.TA_BOTH)
    End Sub

    ''' <summary>
    ''' Checks immediate mode again and redraws after DoWrap. DoWrap itself repeats the same checks
    ''' before setting WrapMode.
    ''' </summary>
    Private Sub optWrap_NoFold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optWrap_NoFold.Click
        If chkImmediate.Visible Then 'visibleの時始めて設定
            If chkImmediate.Checked Then
                Call DoWrap(MfMake.WrapModeConstants.WRAP_NOFOLD)
                frmMain.Redraw(False) '画面は更新
            End If
        End If
    End Sub

    Private Sub optWrap_Fold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optWrap_Fold.Click
        If chkImmediate.Visible Then 'visibleの時始めて設定
            If chkImmediate.Checked Then
                Call DoWrap(MfMake.WrapModeConstants.WRAP_FOLD)
                frmMain.Redraw(False) '画面は更新
            End If
        End If
    End Sub

    Private Sub optWrap_AutoSize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optWrap_AutoSize.CheckedChanged
        If chkImmediate.Visible Then 'visibleの時始めて設定
            If chkImmediate.Checked Then
                Call DoWrap(MfMake.WrapModeConstants.WRAP_AUTOSIZE)
                frmMain.Redraw(False) '画面は更新
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bit 1 of WrapOption holds this checkbox. Setting the bit uses Or 1. Clearing it uses Or 1
    ''' then Xor 1, which leaves the other bits alone: 3 becomes 2 and 2 stays 2.
    ''' </summary>
    Private Sub chkParNextLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkParNextLine.CheckedChanged
        If chkImmediate.Visible Then 'visibleの時始めて設定
            If chkImmediate.Checked Then
                Try
                    If chkParNextLine.Checked Then
                        MfActive.WrapOption = MfActive.WrapOption Or 1
                    Else
                        MfActive.WrapOption = (MfActive.WrapOption Or 1) Xor 1
                    End If
                    frmMain.Redraw(False) '画面は更新
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Private Sub cmbBreakHeight_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBreakHeight.GotFocus
        hs = "caption"
    End Sub

    ''' <summary>
    ''' Text that evaluates to 0 or less, or that cannot be evaluated, is ignored. Each keystroke
    ''' that forms a positive value is applied at once.
    ''' </summary>
    Private Sub cmbBreakHeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBreakHeight.TextChanged
        If chkImmediate.Visible Then 'visibleの時始めて設定
            If chkImmediate.Checked Then
                Try
                    Dim t As Single
                    t = Eval(cmbBreakHeight.Text).Real
                    If t > 0 Then
                        MfActive.BreakHeight = t
                        frmMain.Redraw(False) '画面は更新
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' hs is changed only when a picture is loaded. Otherwise it keeps its previous value.
    ''' </summary>
    Private Sub cmdPicture_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPicture.GotFocus
        If Len(PictureName) > 0 Then hs = "drawpicture"
    End Sub

    ''' <summary>
    ''' Every alignment option button sends its check changes to HandleCheckButton, with the clicked
    ''' button as the argument.
    ''' </summary>
    Private Sub optChekButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optGVAlignTop.CheckedChanged, optGVAlignBottom.CheckedChanged, optGVAlignMiddle.CheckedChanged, optTHAlignRight.CheckedChanged, optTHAlignLeft.CheckedChanged, optTHAlignCenter.CheckedChanged, optTHAlignBoth.CheckedChanged, optTVAlignTop.CheckedChanged, optTVAlignCenter.CheckedChanged, optTVAlignBottom.CheckedChanged
        HandleCheckButton(sender)
    End Sub

    Private Sub chkInvisible_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkInvisible.GotFocus
        hs = "nooutput"
    End Sub

    Private Sub chkNormal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNormal.GotFocus
        hs = "isometric"
    End Sub

    Private Sub chkParNextLine_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkParNextLine.GotFocus
        hs = "caption"
    End Sub

    Private Sub chkSWBorder_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSWBorder.GotFocus
        hs = "borderline"
    End Sub

    Private Sub cmdCode_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCode.GotFocus
        hs = "captiontag#codehelp"
    End Sub

    Private Sub cmdFont_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFont.GotFocus, cmdLong.GotFocus, cmdOpenWindow.GotFocus, cmdCalc.GotFocus
        hs = "caption"
    End Sub

    Private Sub optWrap_NoFold_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles optWrap_NoFold.GotFocus, optWrap_AutoSize.GotFocus, optWrap_Fold.GotFocus
        hs = "caption"
    End Sub

    Private Sub txtRoundRadius_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRoundRadius.GotFocus
        hs = "figure"
    End Sub

    ''' <summary>
    ''' Each alignment button paints its own resource image through DrawButtonImage, with red passed
    ''' as the colour.
    ''' </summary>
    Private Sub optTHAlignRight_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optTHAlignRight.Paint
        DrawButtonImage(e, My.Resources.TA_RIGHT, System.Drawing.Color.Red, optTHAlignRight)
    End Sub

    Private Sub optTHAlignLeft_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optTHAlignLeft.Paint
        DrawButtonImage(e, My.Resources.TA_LEFT, System.Drawing.Color.Red, optTHAlignLeft)
    End Sub

    Private Sub optTVAlignCenter_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optTVAlignCenter.Paint
        DrawButtonImage(e, My.Resources.TA_MIDDLE, System.Drawing.Color.Red, optTVAlignCenter)
    End Sub

    Private Sub optTHAlignBoth_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optTHAlignBoth.Paint
        DrawButtonImage(e, My.Resources.TA_BOTH, System.Drawing.Color.Red, optTHAlignBoth)
    End Sub

    Private Sub optTVAlignTop_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optTVAlignTop.Paint
        DrawButtonImage(e, My.Resources.TA_TOP, System.Drawing.Color.Red, optTVAlignTop)
    End Sub

    Private Sub optTHAlignCenter_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optTHAlignCenter.Paint
        DrawButtonImage(e, My.Resources.TA_CENTER, System.Drawing.Color.Red, optTHAlignCenter)
    End Sub

    Private Sub optTVAlignBottom_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optTVAlignBottom.Paint
        DrawButtonImage(e, My.Resources.TA_BOTTOM, System.Drawing.Color.Red, optTVAlignBottom)
    End Sub

    Private Sub optGVAlignTop_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optGVAlignTop.Paint
        DrawButtonImage(e, My.Resources.GA_TOP, System.Drawing.Color.Red, optGVAlignTop)
    End Sub

    Private Sub PopupMenuCode_User_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuCode_User.Click
        DoMenuCode("User", 0)
    End Sub

    Private Sub optGVAlignMiddle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optGVAlignMiddle.Paint
        DrawButtonImage(e, My.Resources.GA_MIDDLE, System.Drawing.Color.Red, optGVAlignMiddle)
    End Sub

    Private Sub optGVAlignBottom_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles optGVAlignBottom.Paint
        DrawButtonImage(e, My.Resources.GA_BOTTOM, System.Drawing.Color.Red, optGVAlignBottom)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        GMsgBox(cmdOK.BackColor.ToString, MsgBoxStyle.OkOnly, "", Nothing, 0)
    End Sub

    ''' <summary>
    ''' The picture alignment buttons also call HandleCheckButton when they are enabled or disabled,
    ''' not only when they are checked.
    ''' </summary>
    Private Sub optCheckButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optGVAlignTop.EnabledChanged, optGVAlignMiddle.EnabledChanged, optGVAlignBottom.EnabledChanged
        HandleCheckButton(sender)
    End Sub

End Class
