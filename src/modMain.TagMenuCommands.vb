' Turns a clicked tag menu item into markup text. Every public handler reads the tag from the
' start of the item's caption through GetTag and rewrites the ByRef HTMLStr: it comes in holding
' the text to wrap, or empty, and leaves as the text to insert. Simple tags wrap that text in an
' opening tag and a matching closing tag, or stand alone when it is empty. Control tags first show
' a help dialog or a choice list, and cancelling leaves HTMLStr as it came in. The color entry can
' open a color dialog and build a hexadecimal color tag.
Option Explicit On

Partial Module modMain

	''' <summary>
	''' Wraps non-empty HTMLStr in the menu tag plus a closing tag built from the tag's name,
	''' dropping any attributes; with empty HTMLStr it returns the opening tag alone.
	''' </summary>
	Public Sub MenuTagTask(ByVal mn As System.Windows.Forms.ToolStripMenuItem, ByRef HTMLStr As String)

		Dim Tag, tag2 As String
		Dim Idx As Integer

		Tag = GetTag(mn)

		If Len(HTMLStr) Then
			' Mid drops the leading "<" and keeps the trailing ">", so "<B>" gives "B>" and the
			' close becomes "</B>" with no further work.
			tag2 = Mid(Tag, 2)
			Idx = InStr(tag2, " ")
			' When attributes follow the name, the cut is made at the first space, e.g. "<FONT
			' size=2>" gives "FONT size=2>", Idx 5, and the close "</FONT>".
			If Idx > 0 Then tag2 = Left(tag2, Idx - 1) & ">"
			HTMLStr = Tag & HTMLStr & "</" & tag2
		Else
			HTMLStr = Tag
		End If

	End Sub

	''' <summary>
	''' Inserts a control tag with placeholder arguments, chosen by the menu tag. A dialog first
	''' shows the tag's syntax, and a cancel there returns with HTMLStr unchanged. Menu tags
	''' matching no case also leave HTMLStr as it was.
	''' </summary>
	Public Sub MenuTag2Task(ByVal mn As System.Windows.Forms.ToolStripMenuItem, ByRef HTMLStr As String)

		Dim tag2 As String
		Dim cr As String
		Dim Tag As String
		Const Title As String = "タグの挿入"

		' Shared tail appended to the help text of the alignment-dependent tags (RTAB, CTAB,
		' LTEXT, CTEXT, RTEXT, INDENT, NUMBER, BULLET), each of which puts its own tag name in
		' front of it.
		cr = "を正しく表示するには、文字の位置合わせを[左揃え]または" & _
				"[両端揃え]に設定してください。"

		Tag = GetTag(mn)

		Select Case Tag

			Case "<TAB>"
				' The help key is set on the dialog before it opens, so its Help button points at
				' this tag's section.
				frmMsgBox.SetHtmlHelp("controltag#tagtab")
				' The message text is itself tag markup: <LT> and <GT> print the angle brackets of
				' the syntax, while raw tags such as <BR 2> lay out the message.
				If GMsgBox("<LT>TAB<GT><BR>" & _
						   "<LT>TAB n<GT><BR 2>" & _
						   "文字列の表示開始位置をn桁の倍数の位置に進めます。" & _
						   "nを省略したときは8桁になります。", MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<TAB n>"

			Case "<RTAB>"
				frmMsgBox.SetHtmlHelp("controltag#tagrtab")
				If GMsgBox("<LT>RTAB<GT>[s]<BR>" & _
						   "<LT>RTAB n<GT>[s]<BR 2>" & _
						   "文字列の表示開始位置をn桁の倍数の位置に進めて、[ ]内の" & _
						   "文字列sを右揃えで表示します。" & _
						   "nを省略したときは8桁になります。<BR><LT>RTAB<GT>" & cr, MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				' A non-empty HTMLStr becomes the bracketed argument s; otherwise a placeholder
				' fills the brackets.
				If Len(HTMLStr) Then
					HTMLStr = "<RTAB n>[" & HTMLStr & "]"
				Else
					HTMLStr = "<RTAB n>[表示文字列]"
				End If

			Case "<CTAB>"
				frmMsgBox.SetHtmlHelp("controltag#tagctab")
				If GMsgBox("<LT>CTAB<GT>[s]<BR>" & _
						   "<LT>CTAB n<GT>[s]<BR 2>" & _
						   "文字列の表示開始位置をn桁の倍数の位置に進めて、[ ]内の" & _
						   "文字列sを中央揃えで表示します。nを省略したときは" & _
						   "8桁になります。<BR><LT>CTAB<GT>" & cr, MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				If Len(HTMLStr) Then
					HTMLStr = "<CTAB n>[" & HTMLStr & "]"
				Else
					HTMLStr = "<CTAB n>[表示文字列]"
				End If

			Case "<BR>"
				frmMsgBox.SetHtmlHelp("controltag#linebreak")
				If GMsgBox("<LT>BR n<GT><BR 2>" & _
						   "文字の高さをもとに、n行だけ改行します。0行改行するには<LT>BR 0<GT>、" & _
						   "ちょうど文字の高さだけ改行するには<LT>BR " & _
						   Format(pubLogPixelsY / 72#, "##.##") & _
						   "<GT>を設定してください。<BR>" & _
						   "BRとnの間には半角のスペースが1つ必要です。", MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<BR 2>"

			Case "<POS>"
				frmMsgBox.SetHtmlHelp("controltag#tagpos")
				If GMsgBox("<LT>POS+n<GT><BR>" & _
						   "<LT>POS-n<GT><BR 2>" & _
						   "文字の高さを100%として文字の表示位置を上下にn%だけ" & _
						   "調整します。", MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<POS+50>"

			Case "<CUR>"
				frmMsgBox.SetHtmlHelp("controltag#charadjust")
				If GMsgBox("<LT>CUR+n<GT><BR>" & _
						   "<LT>CUR-n<GT><BR 2>" & _
						   "文字の高さを100%として文字の表示位置を左右にn%だけ" & _
						   "調整します。", MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<CUR+50>"

			Case "<OVWRT>"
				frmMsgBox.SetHtmlHelp("controltag#charadjust")
				If GMsgBox("<LT>OVWRT s1<GT>s2<BR 2>" & _
						   "文字列s1に文字列s2を上書きします。<BR 2>" & _
						   "例1. <LT>OVWRT ○<GT>×<TAB 10><OVWRT ○>×<BR>" & _
						   "例2. <LT>OVWRT ＝<GT>／<TAB 10><OVWRT ＝>／<BR 2>" & _
						   "OVWRTとs1の間には半角のスペースが１文字" & _
						   "必要です。", MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<OVWRT ○>×"

			Case "<PUSH>"
				frmMsgBox.SetHtmlHelp("controltag#charposition")
				If GMsgBox("<LT>PUSH<GT><BR 2>" & _
						   "現在位置をスタックに退避します。", MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<PUSH>"

			Case "<POP>"
				frmChoose.SetHtmlHelp("controltag#charposition")
				' ChooseBox's result is matched as an index into the listed options, counting from
				' 0. Any other value, including the S_CANCEL entry, matches no case and leaves
				' HTMLStr unchanged.
				Select Case ChooseBox(Title, _
					"<POP> スタックから位置を回復*", _
					"<POPX> スタックからX座標のみを回復", _
					"<POPY> スタックからY座標のみを回復", _
					S_CANCEL)
					Case 0 : HTMLStr = "<POP>"
					Case 1 : HTMLStr = "<POPX>"
					Case 2 : HTMLStr = "<POPY>"
				End Select

			Case "<GET>"
				frmChoose.SetHtmlHelp("controltag#tagget")
				Select Case ChooseBox(Title, _
					"<GET> スタックから位置を取得*", _
					"<GETX> スタックからX座標のみを取得", _
					"<GETY> スタックからY座標のみを取得", _
					S_CANCEL)
					Case 0 : HTMLStr = "<GET>"
					Case 1 : HTMLStr = "<GETX>"
					Case 2 : HTMLStr = "<GETY>"
				End Select

			Case "<LINE>"
				frmChoose.SetHtmlHelp("controltag#tagline")
				Select Case ChooseBox(Title, _
					"<LINE> 直線*", _
					"<LINE 0,-150> 下線", _
					"<LINE 0,-150,1,double> 下線（二重線）", _
					"<LINE 0,-150,1,wave> 下線（波線）", _
					S_CANCEL)
					Case 0 : HTMLStr = "<LINE>"
					Case 1 : HTMLStr = "<LINE 0,-150>"
					Case 2 : HTMLStr = "<LINE 0,-150,1,double>"
					Case 3 : HTMLStr = "<LINE 0,-150,1,wave>"
				End Select

			Case "<LTEXT>"
				frmMsgBox.SetHtmlHelp("controltag#tagtext")
				If GMsgBox("<LT>LTEXT n<GT><BR 2>" & _
						   "文字列の表示開始位置をn桁に設定します。<BR>" & _
						   "<LT>LTEXT<GT>" & cr, MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<LTEXT n>"

			Case "<CTEXT>"
				frmMsgBox.SetHtmlHelp("controltag#tagctext")
				If GMsgBox("<LT>CTEXT n<GT>[s]<BR 2>" & _
						   "文字列の表示開始位置をn桁に設定し、[ ]内の文字列sを" & _
						   "中央揃えで表示します。<BR><LT>CTEXT<GT>" & cr, MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				If Len(HTMLStr) Then
					HTMLStr = "<CTEXT n>[" & HTMLStr & "]"
				Else
					HTMLStr = "<CTEXT n>[表示文字列]"
				End If

			Case "<RTEXT>"
				frmMsgBox.SetHtmlHelp("controltag#tagrtext")
				If GMsgBox("<LT>RTEXT n<GT>[s]<BR 2>" & _
						   "文字列の表示開始位置をn桁に設定し、[ ]内の文字列sを" & _
						   "右揃えで表示します。<BR><LT>RTEXT<GT>" & cr, MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				If Len(HTMLStr) Then
					HTMLStr = "<RTEXT n>[" & HTMLStr & "]"
				Else
					HTMLStr = "<RTEXT n>[表示文字列]"
				End If

			Case "<MOV>"
				frmMsgBox.SetHtmlHelp("controltag#tagmov")
				If GMsgBox("<LT>MOV gx,gy<GT><BR 2>" & _
						   "100%表示時の画面の1ピクセルを単位として、X方向、Y方向の" & _
						   "表示位置を調整します。gx＞0のとき右方向、" & _
						   "gy＞0のとき下方向に調整します。", MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<MOV 10,10>"

			Case "<INDENT>"
				frmChoose.SetHtmlHelp("controltag#indent")
				' ChooseBoxEx takes an explanatory message before the options, and its message
				' uses "\n" for a line break rather than <BR>.
				Select Case ChooseBoxEx(Title, _
					"nで指定した桁数だけ字下げを行います。\n字下げ" & cr, _
					"<INDENT 字下げ桁数> 字下げの開始*", _
					"</INDENT> 字下げの終了", _
					S_CANCEL)
					Case 0 : HTMLStr = "<INDENT 字下げ桁数>"
					Case 1 : HTMLStr = "</INDENT>"
				End Select

			Case "<NUMBER>"
				frmChoose.SetHtmlHelp("controltag#number")
				Select Case ChooseBoxEx(Title, _
					"行頭番号を挿入します。\n行頭番号" & cr, _
					"<NUMBER x,n,f> 書式を指定して行頭番号の自動挿入を開始*", _
					"<NUMBER> 行頭番号の自動挿入を開始", _
					"</NUMBER> 行頭番号の自動挿入の終了", _
					S_CANCEL)
					Case 0 : HTMLStr = "<NUMBER 開始番号,表示桁,書式>"
					Case 1 : HTMLStr = "<NUMBER>"
					Case 2 : HTMLStr = "</NUMBER>"
				End Select

			Case "<BULLET>"
				frmChoose.SetHtmlHelp("controltag#bullet")
				Select Case ChooseBoxEx(Title, _
					"行頭文字を挿入します。\n行頭文字" & cr, _
					"<BULLET n,c> 書式を指定して行頭文字を挿入*", _
					"<BULLET> 行頭文字を挿入", _
					"<BULLET n,c,ON> 書式を指定して行頭文字の自動挿入を開始", _
					"<BULLET ON> 行頭文字の自動挿入を開始", _
					"</BULLET> 行頭文字の自動挿入の終了", _
					S_CANCEL)
					Case 0 : HTMLStr = "<BULLET 表示桁,行頭文字>"
					Case 1 : HTMLStr = "<BULLET>"
					Case 2 : HTMLStr = "<BULLET 表示桁,行頭文字,ON>"
					Case 3 : HTMLStr = "<BULLET ON>"
					Case 4 : HTMLStr = "</BULLET>"
				End Select

			Case "<FRAC>"
				frmMsgBox.SetHtmlHelp("controltag#frac")
				If GMsgBox("<LT>FRAC<GT>[分子][分母]で分数を描きます。<BR 2>" & _
						   "例. <LT>FRAC<GT>[1][2] + <LT>FRAC<GT>[1][3] = " & _
						   "<LT>FRAC<GT>[5][6]<BR 3>" & _
						   "<FRAC>[1][2] + <FRAC>[1][3] = <FRAC>[5][6]", _
						   MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<FRAC>[分子][分母]"

			Case "<PAR>"
				frmChoose.SetHtmlHelp("controltag#par")
				Select Case ChooseBox(Title, _
					"<PAR> 小括弧*", _
					"<PAR{}> 中括弧", _
					"<PAR[]> 大括弧", _
					"|<PAR||> 絶対値", _
					"<PAR{> 左組括弧", _
					"<PAR.}> 右組括弧", _
					S_CANCEL)
					Case 0 : tag2 = "<PAR>"
					Case 1 : tag2 = "<PAR{}>"
					Case 2 : tag2 = "<PAR[]>"
					Case 3 : tag2 = "<PAR||>"
					Case 4 : tag2 = "<PAR{>"
					Case 5 : tag2 = "<PAR.}>"
					' Cancel must return here, because the code below would otherwise wrap HTMLStr
					' in an empty tag2.
					Case Else : Exit Sub
				End Select
				If Len(HTMLStr) = 0 Then
					' With nothing to wrap, the placeholder shows three rows separated by <BH>,
					' starting with <BH-1>.
					HTMLStr = tag2 & "[<BH-1>1行目<BH>2行目<BH>3行目]"
				Else
					HTMLStr = tag2 & "[" & HTMLStr & "]"
				End If

			Case "<DEF>"
				frmMsgBox.SetHtmlHelp("controltag#user")
				If GMsgBox("<LT>DEF tagname definition<GT>でタグを定義します。<BR>" & _
						   "DEFとtagname、tagnameとdefinitionの間には半角のスペースが1文字必要です。<BR 2>" & _
						   "例1. <LT>DEF INV <LT>SUP<GT>-1<LT>/SUP<GT><GT>10<LT>INV<GT>" & _
						   "<TAB 20><DEF INV <SUP>-1</SUP>>10<INV><BR>" & _
						   "例2. <LT>DEF %2 <LT>SUB<GT>2<LT>/SUB<GT><GT>H<LT>%2<GT>O<LT>%2<GT>" & _
						   "<TAB 20><DEF %2 <SUB>2</SUB>>H<%2>O<%2><BR> ", _
						   MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxHelp) = MsgBoxResult.Cancel Then Exit Sub
				HTMLStr = "<DEF INV <SUP>-1</SUP>>"

			Case "<CALC>"
				frmChoose.SetHtmlHelp("controltag#calc")
				Select Case ChooseBox(Title, _
					"<CALC>[式] 式の値を計算*", _
					"<CALC #.##>[式] 書式を指定して式の値を計算", _
					S_CANCEL)
					Case 0 : HTMLStr = "<CALC>[式]"
					Case 1 : HTMLStr = "<CALC #.##>[式]"
				End Select

			Case "<FORMAT>"
				' The only case that inserts its tag without showing any dialog.
				HTMLStr = "<FORMAT #.##>[値]"
		End Select
	End Sub

	''' <summary>
	''' Wraps non-empty HTMLStr in the font tag from the menu. The closing tag is always
	''' "&lt;/Font&gt;", whatever attributes the opening tag carries.
	''' </summary>
	Public Sub MenuFontsTask(ByRef mn As System.Windows.Forms.ToolStripMenuItem, ByRef HTMLStr As String)

		If Len(HTMLStr) > 0 Then
			HTMLStr = GetTag(mn) & HTMLStr & "</Font>"
		Else
			HTMLStr = GetTag(mn)
		End If

	End Sub

	Public Sub MenuColorsTask(ByVal mn As System.Windows.Forms.ToolStripMenuItem, ByRef HTMLStr As String, ByVal btn As System.Windows.Forms.Button)

		Dim Tag As String
		Dim c, l As Integer
		Dim r As Boolean

		Tag = GetTag(mn)

		' The match ignores case, so captions such as "</Col>" and "<Col0x>" reach the first two
		' cases.
		Select Case UCase(Tag)

			Case "</COL>"
				HTMLStr = Tag

			Case "<COL0X>"
				' The transparent-color button is disabled only while this dialog is open and is
				' re-enabled afterwards, whatever the result. DoEvents lets the disabled state
				' take effect before ShowNoPos runs.
				With frmColor
					.btnTransparentColor.Enabled = False
					System.Windows.Forms.Application.DoEvents()
					r = .ShowNoPos(c, l, "色の設定")
					.btnTransparentColor.Enabled = True
				End With
				' A False result leaves HTMLStr unchanged. On True, Hex gives c without padding,
				' so c = 255 produces "<Col0xFF>".
				If r Then
					If Len(HTMLStr) Then
						HTMLStr = "<Col0x" & Hex(c) & ">" & HTMLStr & "</Col>"
					Else
						HTMLStr = "<Col0x" & Hex(c) & ">"
					End If
				End If

			' Any other color tag is used as written in the caption and closed with "</Col>".
			Case Else
				If Len(HTMLStr) > 0 Then
					HTMLStr = Tag & HTMLStr & "</Col>"
				Else
					HTMLStr = Tag
				End If

		End Select
	End Sub

	''' <summary>
	''' Replaces HTMLStr with the bare tag, discarding whatever text it held.
	''' </summary>
	Public Sub MenuOthersTask(ByRef mn As System.Windows.Forms.ToolStripMenuItem, ByRef HTMLStr As String)
		HTMLStr = GetTag(mn)
	End Sub

	''' <summary>
	''' Returns the caption up to and including the first "&gt;", e.g. "&lt;B&gt; Bold" gives
	''' "&lt;B&gt;". A caption with no "&gt;" gives "", because InStr returns 0.
	''' </summary>
	Private Function GetTag(ByRef mn As System.Windows.Forms.ToolStripMenuItem) As String

		Dim t As String

		t = mn.Text
		GetTag = Left(t, InStr(t, ">"))

	End Function

	''' <summary>
	''' Drops the last character, e.g. "abc" gives "ab". A null or empty input returns "" instead of
	''' calling Substring with length -1.
	''' </summary>
	Private Function RDel1(ByVal s As String) As String
		If String.IsNullOrEmpty(s) Then
			RDel1 = ""
		Else
			RDel1 = s.Substring(0, s.Length - 1)
		End If

	End Function
End Module
