''' <summary>
''' A dialog for choosing the replacement names used for EPS fonts: four styles each of Times, Arial
''' and Courier, plus Symbol, held in thirteen text boxes that every handler reads or writes.
''' Loading the form and pressing Cancel both refill the boxes from stored settings in section
''' "EpsFont", falling back to standard PostScript names. OK rejects any empty box, trims the others
''' and then stores them before hiding the form. Two preset buttons fill in PostScript or Windows
''' names, and Open/Save exchange the same values with a text file that has a header line before
''' each font group.
''' </summary>
Friend Class frmFontSet
	Inherits DialogForm

	Public Centered As Boolean

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

		' Reloading the stored settings throws away unsaved edits, so the next time the hidden
		' form is shown it displays the last saved values.
		Call LoadRegistry()
		Me.Hide()

	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		' The checks run in on-screen order and stop at the first empty box, so focus lands on the
		' earliest missing name; boxes checked before it have already been trimmed.
		If Check(txtTimesRoman) Then Exit Sub
		If Check(txtTimesItalic) Then Exit Sub
		If Check(txtTimesBold) Then Exit Sub
		If Check(txtTimesBoldItalic) Then Exit Sub
		If Check(txtArial) Then Exit Sub
		If Check(txtArialItalic) Then Exit Sub
		If Check(txtArialBold) Then Exit Sub
		If Check(txtArialBoldItalic) Then Exit Sub
		If Check(txtCourier) Then Exit Sub
		If Check(txtCourierItalic) Then Exit Sub
		If Check(txtCourierBold) Then Exit Sub
		If Check(txtCourierBoldItalic) Then Exit Sub
		If Check(txtSymbol) Then Exit Sub

		' Settings are written only after all thirteen boxes pass, so a partly empty set is never
		' stored.
		Call SaveRegistry()
		Me.Hide()
	End Sub

	''' <summary>
	''' Returns True when the box is empty or holds only spaces, and False otherwise. As a side
	''' effect it trims a non-empty value, so " Courier " becomes "Courier". The message says a
	''' replacement name for the EPS font must be given.
	''' </summary>
	Private Function Check(ByRef tb As System.Windows.Forms.TextBox) As Boolean

		If Len(Trim(tb.Text)) = 0 Then
			tb.Focus()
			GMsgBox("EPSフォントの置き換え名は必ず指定しなければなりません。")
			Check = True
		Else
			tb.Text = Trim(tb.Text)
		End If

	End Function
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		On Error GoTo ErrorHandler
		Dim FileName As String
		Dim fh As Integer
		Dim Buf As String

		With OpenFileDialog1
			.Filter = "*.*|*.*"
			.FileName = ""
			If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
			FileName = .FileName
		End With

		' FreeFile returns a file number not currently in use, which FileOpen and LineInput then
		' share.
		fh = FreeFile
		FileOpen(fh, FileName, OpenMode.Input)

		' Discards the "---Times---" header written by cmdSave_Click. Each later group also starts
		' with one header line that is read and dropped. Its text is never checked, so the file
		' must follow the 17-line layout exactly.
		Buf = LineInput(fh)

		Buf = LineInput(fh)
		txtTimesRoman.Text = Buf
		Buf = LineInput(fh)
		txtTimesItalic.Text = Buf
		Buf = LineInput(fh)
		txtTimesBold.Text = Buf
		Buf = LineInput(fh)
		txtTimesBoldItalic.Text = Buf

		' The first read skips the Arial group's header line, and the second read gets the first
		' Arial name.
		Buf = LineInput(fh)
		Buf = LineInput(fh)
		txtArial.Text = Buf
		Buf = LineInput(fh)
		txtArialItalic.Text = Buf
		Buf = LineInput(fh)
		txtArialBold.Text = Buf
		Buf = LineInput(fh)
		txtArialBoldItalic.Text = Buf

		Buf = LineInput(fh)
		Buf = LineInput(fh)
		txtCourier.Text = Buf
		Buf = LineInput(fh)
		txtCourierItalic.Text = Buf
		Buf = LineInput(fh)
		txtCourierBold.Text = Buf
		Buf = LineInput(fh)
		txtCourierBoldItalic.Text = Buf

		Buf = LineInput(fh)
		Buf = LineInput(fh)
		txtSymbol.Text = Buf

		FileClose(fh)
		Exit Sub

' If the file has fewer than 17 lines, reading fails and control lands here. Reset closes the file
' left open by the failure. Boxes filled before the error keep their new text.
ErrorHandler:
		Reset()
		GMsgBox(Err.Description, MsgBoxStyle.Exclamation)
		
	End Sub
	
	''' <summary>
	''' These are the same names LoadRegistry uses as defaults. Nothing is stored until OK is
	''' pressed.
	''' </summary>
	Private Sub cmdPostScript_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPostScript.Click
		
		txtTimesRoman.Text = "Times-Roman"
		txtTimesItalic.Text = "Times-Italic"
		txtTimesBold.Text = "Times-Bold"
		txtTimesBoldItalic.Text = "Times-BoldItalic"
		txtArial.Text = "Helvetica"
		txtArialItalic.Text = "Helvetica-Oblique"
		txtArialBold.Text = "Helvetica-Bold"
		txtArialBoldItalic.Text = "Helvetica-BoldOblique"
		txtCourier.Text = "Courier"
		txtCourierItalic.Text = "Courier-Oblique"
		txtCourierBold.Text = "Courier-Bold"
		txtCourierBoldItalic.Text = "Courier-BoldOblique"
		txtSymbol.Text = "Symbol"
		
	End Sub
	
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		On Error GoTo ErrorHandler
		Dim FileName As String
		Dim fh As Integer

		With SaveFileDialog1
			.Filter = "*.*|*.*"
			.FileName = ""
			If .ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
			FileName = .FileName
		End With

		fh = FreeFile
		FileOpen(fh, FileName, OpenMode.Output)

		' Writes the 17-line layout that cmdOpen_Click reads back: a group header, then regular,
		' italic, bold and bold-italic. Values are written as typed, without the trimming that
		' Check does.
		PrintLine(fh, "---Times---")
		PrintLine(fh, txtTimesRoman.Text)
		PrintLine(fh, txtTimesItalic.Text)
		PrintLine(fh, txtTimesBold.Text)
		PrintLine(fh, txtTimesBoldItalic.Text)
		PrintLine(fh, "---Arial---")
		PrintLine(fh, txtArial.Text)
		PrintLine(fh, txtArialItalic.Text)
		PrintLine(fh, txtArialBold.Text)
		PrintLine(fh, txtArialBoldItalic.Text)
		PrintLine(fh, "---Courier---")
		PrintLine(fh, txtCourier.Text)
		PrintLine(fh, txtCourierItalic.Text)
		PrintLine(fh, txtCourierBold.Text)
		PrintLine(fh, txtCourierBoldItalic.Text)
		PrintLine(fh, "---Symbol---")
		PrintLine(fh, txtSymbol.Text)

		FileClose(fh)
		Exit Sub

ErrorHandler:
		Reset()
		GMsgBox(Err.Description)
	End Sub
	
	Private Sub cmdWindows_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWindows.Click
		
		' The Windows preset uses TrueType PostScript names. Only Symbol is the same in both
		' presets.
		txtTimesRoman.Text = "TimesNewRomanPSMT"
		txtTimesItalic.Text = "TimesNewRomanPS-ItalicMT"
		txtTimesBold.Text = "TimesNewRomanPS-BoldMT"
		txtTimesBoldItalic.Text = "TimesNewRomanPS-BoldItalicMT"
		txtArial.Text = "ArialMT"
		txtArialItalic.Text = "Arial-ItalicMT"
		txtArialBold.Text = "Arial-BoldMT"
		txtArialBoldItalic.Text = "Arial-BoldItalicMT"
		txtCourier.Text = "CourierNewPSMT"
		txtCourierItalic.Text = "CourierNewPS-ItalicMT"
		txtCourierBold.Text = "CourierNewPS-BoldMT"
		txtCourierBoldItalic.Text = "CourierNewPS-BoldItalicMT"
		txtSymbol.Text = "Symbol"
		
	End Sub
	
	Private Sub frmFontSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Call LoadRegistry()
		
	End Sub
	
	Private Sub SaveRegistry()

		Dim Section As String


		Section = "EpsFont"
		' Each box is stored under its own short key. Keys must match the ones in LoadRegistry, or
		' a saved value would not be found.
		SaveSetting("メタファイル コンポーザ", Section, "tr", txtTimesRoman.Text)
		SaveSetting("メタファイル コンポーザ", Section, "ti", txtTimesItalic.Text)
		SaveSetting("メタファイル コンポーザ", Section, "tb", txtTimesBold.Text)
		SaveSetting("メタファイル コンポーザ", Section, "tbi", txtTimesBoldItalic.Text)
		SaveSetting("メタファイル コンポーザ", Section, "ar", txtArial.Text)
		SaveSetting("メタファイル コンポーザ", Section, "ai", txtArialItalic.Text)
		SaveSetting("メタファイル コンポーザ", Section, "ab", txtArialBold.Text)
		SaveSetting("メタファイル コンポーザ", Section, "abi", txtArialBoldItalic.Text)
		SaveSetting("メタファイル コンポーザ", Section, "cr", txtCourier.Text)
		SaveSetting("メタファイル コンポーザ", Section, "ci", txtCourierItalic.Text)
		SaveSetting("メタファイル コンポーザ", Section, "cb", txtCourierBold.Text)
		SaveSetting("メタファイル コンポーザ", Section, "cbi", txtCourierBoldItalic.Text)
		SaveSetting("メタファイル コンポーザ", Section, "sym", txtSymbol.Text)

	End Sub
	
	Private Sub LoadRegistry()

		Dim Section As String


		Section = "EpsFont"
		' GetSetting returns the given default when the key is missing, so on first use the
		' PostScript preset is shown.
		txtTimesRoman.Text = GetSetting("メタファイル コンポーザ", Section, "tr", "Times-Roman")
		txtTimesItalic.Text = GetSetting("メタファイル コンポーザ", Section, "ti", "Times-Italic")
		txtTimesBold.Text = GetSetting("メタファイル コンポーザ", Section, "tb", "Times-Bold")
		txtTimesBoldItalic.Text = GetSetting("メタファイル コンポーザ", Section, "tbi", "Times-BoldItalic")
		txtArial.Text = GetSetting("メタファイル コンポーザ", Section, "ar", "Helvetica")
		txtArialItalic.Text = GetSetting("メタファイル コンポーザ", Section, "ai", "Helvetica-Oblique")
		txtArialBold.Text = GetSetting("メタファイル コンポーザ", Section, "ab", "Helvetica-Bold")
		txtArialBoldItalic.Text = GetSetting("メタファイル コンポーザ", Section, "abi", "Helvetica-BoldOblique")
		txtCourier.Text = GetSetting("メタファイル コンポーザ", Section, "cr", "Courier")
		txtCourierItalic.Text = GetSetting("メタファイル コンポーザ", Section, "ci", "Courier-Oblique")
		txtCourierBold.Text = GetSetting("メタファイル コンポーザ", Section, "cb", "Courier-Bold")
		txtCourierBoldItalic.Text = GetSetting("メタファイル コンポーザ", Section, "cbi", "Courier-BoldOblique")
		txtSymbol.Text = GetSetting("メタファイル コンポーザ", Section, "sym", "Symbol")

	End Sub
End Class
