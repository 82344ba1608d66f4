Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Indexed by the same j as MenuHeaderFooters when saving, so entry j is written only while
	''' menu item j has non-empty text.
	''' </summary>
	Private PrtHeader() As HeaderFooter
	
	' 印刷マージン（ウィンドウズ・インチ）
	Private prt_LeftMargin As String
	Private prt_TopMargin As String
	Private prt_RightMargin As String
	Private prt_BottomMargin As String
	Private prt_HorzMargin As String
	Private prt_VertMargin As String
	Private prt_EqMargin As Integer
	
	' 印刷用紙（ウィンドウズ・インチ）
	Private prt_Width As String
	Private prt_AutoWidth As Boolean
	Private prt_Height As String
	Private prt_AutoHeight As Boolean
	
	' 印刷書式
	Private prt_HAlign As Integer
	Private prt_VAlign As Integer
	Private prt_Division As Integer
	
	' 印刷罫線
	Private prt_DrawFrame As Integer
	Private prt_FrameStyle As Integer
	Private prt_FrameColor As Integer
	Private prt_FrameWidth As Single
	Private prt_FramePitch As Single
	
	' 配置用グリッドの大きさ
	
	Dim bFileSaving As Boolean 'ファイル書き込み中はイベントの実行を停止している
	
	''' <summary>
	''' Lets Save As go ahead even when IsNeedSave reports nothing to save.
	''' </summary>
	Private bForceSave As Boolean
	
	' 上書き禁止である旨のフラグ
	Private bPreventOverwrite As Boolean
	
	'ヘッダー・フッター編集メニューのバインディング
	Private MenuHeaderFooters() As System.Windows.Forms.ToolStripMenuItem
	
	'共有ファイル名で保存する
	Private Sub SaveCollection()
		' Static, so it persists across calls on this form; once the user answers Yes, axis checks
		' are skipped for every later save.
		Static bMsgFlag2 As Boolean
		
		' Refuses a second save while one is running; the flag is set before any dialog or
		' DoEvents call could start another save.
		If bFileSaving Then Exit Sub
		bFileSaving = True
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		Dim MFs As MfMake
		Dim i, j, n, PicCount, ChildCount As Integer
		Dim resn As VB.MsgBoxResult
		Dim PicName, PicName0 As String
		Dim w As System.IO.StreamWriter
		Dim File As System.IO.FileStream
		Dim Ar As System.IO.BinaryWriter
		Dim WorkMfx As String
		Dim WorkMfd As String
		Dim WorkID As String
		Dim s, FileName0, FileName00 As String
		Dim FileAttr As VB.FileAttribute
		Dim FileAttr0 As VB.FileAttribute
		Dim bMsgFlag As Boolean
		Dim bMfdSaved As Boolean
		
		
		' Checks every page's graph axes. A Cancel result asks whether to stop checking: Cancel
		' abandons the save, and Yes or No continues. A Yes result from CheckGraphAxis abandons
		' the save at once.
		If pubCheckGraphAxis AndAlso (Not bMsgFlag2) Then
			n = MfPage
			For j = 0 To MfPageMax
				Select Case CheckGraphAxis(j)
					Case MsgBoxResult.Cancel
						resn = GMsgBox("いったんメタファイルコンポーザを終了するまでグラフの軸のチェックを行わないようにしますか。", VB.MsgBoxStyle.YesNoCancel, "", Nothing, 0)
						If resn = MsgBoxResult.Cancel Then
							Me.Cursor = System.Windows.Forms.Cursors.Default
							GoTo SkipMsg
						ElseIf resn = MsgBoxResult.Yes Then
							bMsgFlag2 = True
						End If
						Exit For
						
					Case MsgBoxResult.Yes
						
						Me.Cursor = System.Windows.Forms.Cursors.Default
						Exit Sub
				End Select
			Next
			' Returns to the page that was current before the loop.
			PageTo(n, False)
			
		End If
		
		' Builds a "<br>"-separated list of picture names that objects reference but that are
		' missing or invalid; InStr keeps a name from being listed twice.
		PicName0 = ""
		'部品が参照しているピクチャーを抽出する
		For i = 0 To MfPageMax
			For Each MFs In MfCollection(i)
				PicName = MFs.PictureName
				If VB.Len(PicName) > 0 Then
					If MfPicCollection.Contains(PicName) Then
						
						If Not CType(MfPicCollection.Item(PicName), MfPicture).Valid() And VB.InStr(PicName0, PicName) = 0 Then
							PicName0 = PicName0 & PicName & "<br>"
						End If
					Else
						If VB.InStr(PicName0, PicName) = 0 Then
							PicName0 = PicName0 & PicName & "<br>"
						End If
					End If
					
				End If
			Next MFs
		Next
		
		'参照している読み込みに失敗した
		If VB.Len(PicName0) > 0 Then
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			resn = GMsgBox(PicName0 & "<BR>" & "これらのピクチャーは基本図形オブジェクトで参照されていますが正しく読み込めていません。<br>これらの参照を削除してmfxファイルとmfdファイルの不整合を修正しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
			If resn = MsgBoxResult.Cancel Then
				GoTo SkipMsg
			ElseIf resn = MsgBoxResult.Yes Then
				' On Yes, every bad reference is cleared and the object is relabelled so the
				' change shows on the canvas. On No, the references are saved unchanged.
				For i = 0 To MfPageMax
					For Each MFs In MfCollection(i)
						PicName = MFs.PictureName
						If VB.Len(PicName) > 0 Then
							If MfPicCollection.Contains(PicName) Then
								
								If Not CType(MfPicCollection.Item(PicName), MfPicture).Valid() Then
									MFs.PictureName = vbNullString
									MFs.Caption = ("ピクチャー削除")
									MFs.TextAlign = TextAlignConstants.TA_VCENTER
									MFs.TextColor = &HFF
								End If
							Else
								MFs.PictureName = vbNullString
								MFs.Caption = ("ピクチャー削除")
								MFs.TextAlign = TextAlignConstants.TA_VCENTER
								MFs.TextColor = &HFF
							End If
						End If
					Next MFs
				Next
			End If
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		End If
		
		' 整理しておく 1999.01.02
		RefreshTables(2)
		
		' 保存ファイルを決定する
		s = pubWorkDir
		If VB.Right(s, 1) <> "\" Then s = s & "\"
		' Timer is seconds since midnight, so saves made at different times get different
		' temporary names.
		Dim strDate As String = CInt2(VB.DateAndTime.Timer)
		WorkMfx = s & "mf_temp" & strDate & ".mfx"
		WorkMfd = s & "mf_temp" & strDate & ".mfd"
		
		' メモリ内にある情報を作成中のファイルに書き込む
		'Shift-JISエンコーディングで書き込む
		w = New System.IO.StreamWriter(WorkMfx, False, EncodingShiftJIS())
		' CreateNew throws if a file with this name already exists, so the picture data always
		' starts in an empty file.
		File = New System.IO.FileStream(WorkMfd, System.IO.FileMode.CreateNew, System.IO.FileAccess.Write) 'ピクチャーはすべて新規作成なのでOpenし直し
		Ar = New System.IO.BinaryWriter(File)
		StatusBarHelp("保存中...")
		
		w.WriteLine("""{0}""", "METAFILE COMPOSER VER " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor)
		w.WriteLine("""{0}"",{1}", "CANVASWIDTH", CanvasWidth)
		w.WriteLine("""{0}"",{1}", "CANVASHEIGHT", CanvasHeight)
		' These two values are placeholders patched in place later; the ten zeros must stay ten
		' characters to match the ten-digit offset written over them.
		w.WriteLine("""{0}"",""{1}""", "HASMFDFILE", "0")
		w.WriteLine("""{0}"",""{1}""", "PICOFFSET", "0000000000")
		
		' ヘッダー/フッターの保存
		For j = 1 To SM_CYVSCROLL
			If Len(MenuHeaderFooters(j).Text) > 0 Then
				With PrtHeader(j)
					If Not .m Is Nothing Then
						w.WriteLine("""{0}""", "PRINTHEADER")
						w.WriteLine("""{0}"",{1},{2},{3},{4}", "ALIGNMENT", .HAlign, .HLength, .VAlign, .VLength)
						.m.SaveObject(w, Ar, False)
					End If
				End With
			End If
		Next
		
		' 印刷用の書式情報
		w.WriteLine("""{0}""", "BEGIN PRINT")
		w.WriteLine("""{0}"",""{1}"",""{2}"",""{3}"",""{4}""", "PRINTMARGIN", prt_LeftMargin, prt_TopMargin, prt_RightMargin, prt_BottomMargin)
		w.WriteLine("""{0}"",""{1}"",""{2}""", "PRINTMARGINEX", prt_HorzMargin, prt_VertMargin)
		w.WriteLine("""{0}"",{1}", "PRINTEQMARGIN", prt_EqMargin)
		w.WriteLine("""{0}"",""{1}""", "PRINTWIDTH", prt_Width)
		w.WriteLine("""{0}"",{1}", "PRINTAUTOWIDTH", BoolStr(prt_AutoWidth))
		w.WriteLine("""{0}"",""{1}""", "PRINTHEIGHT", prt_Height)
		w.WriteLine("""{0}"",{1}", "PRINTAUTOHEIGHT", BoolStr(prt_AutoHeight))
		w.WriteLine("""{0}"",{1}", "PRINTHALIGN", prt_HAlign)
		w.WriteLine("""{0}"",{1}", "PRINTVALIGN", prt_VAlign)
		w.WriteLine("""{0}"",{1}", "PRINTDIVISION", prt_Division)
		w.WriteLine("""{0}"",{1}", "PRINTFRAME", prt_DrawFrame)
		
		' The four frame detail lines are written only when framing is on (prt_DrawFrame nonzero).
		If prt_DrawFrame Then
			w.WriteLine("""{0}"",{1}", "PRINTFRAMESTYLE", prt_FrameStyle)
			w.WriteLine("""{0}"",{1}", "PRINTFRAMEWIDTH", prt_FrameWidth)
			w.WriteLine("""{0}"",{1}", "PRINTFRAMEPITCH", prt_FramePitch)
			w.WriteLine("""{0}"",{1}", "PRINTFRAMECOLOR", prt_FrameColor)
		End If
		
		w.WriteLine("""{0}""", "END PRINT")
		
		w.WriteLine("""{0}"",{1}", "LASTEDITPAGE", MfPage)
		w.WriteLine("""{0}"",{1}", "GRIDSIZE", nGridSize)
		
		' 連絡ボタン関係
		w.WriteLine("""{0}""", "BEGIN TIMEKEEPER")
		w.WriteLine("""{0}"",{1}", "TIMEKEEPER", pubTimeKeeper)
		w.WriteLine("""{0}"",{1}", "TIMEKEEPERPOS", pubTimeKeeperPos)
		w.WriteLine("""{0}"",{1}", "TIMEKEEPERDIR", pubTimeKeeperDir)
		w.WriteLine("""{0}"",""{1}""", "TIMEKEEPERSTR", pubTimeKeeperStr)
		w.WriteLine("""{0}"",{1},{2},{3},{4}", "TIMEKEEPERCOLORS", pubTimeKeeperBkColor, pubTimeKeeperStrCol1, pubTimeKeeperStrCol2, pubTimeKeeperStrCol3)
		w.WriteLine("""{0}""", "END TIMEKEEPER")
		
		' 内部処理用のコレクションにあるそれぞれのオブジェクトすべてに対して書き込みを行う
		For i = 0 To MfPageMax
			StatusBarHelp("保存中... " & i + 1 & "ページ")
			' Lets the window repaint and the status text (a 1-based page number) appear during
			' long saves.
			System.Windows.Forms.Application.DoEvents()
			w.WriteLine("""{0}"",{1}", "PAGE", i)
			' ページのプロパティはオブジェクトが１つもなくても書く
			w.WriteLine("""{0}"",{1}", "BACKGROUNDCOLOR", MfCollection(i).BackColor)
			If MfCollection(i).Gradation <> 0 Then
				w.WriteLine("""{0}"",{1}", "BACKGROUNDCOLOR2", MfCollection(i).BackColor2)
				w.WriteLine("""{0}"",{1}", "GRADATION", MfCollection(i).Gradation)
			End If
			If MfCollection(i).FlipMode <> 0 Then
				'ページの反転モード
				w.WriteLine("""{0}"",{1}", "FLIPMODE", MfCollection(i).FlipMode)
			End If
			
			w.WriteLine("""{0}"",{1}", "PAGEPRINTABLE", BoolStr(MfCollection(i).Printable))
			If MfCollection(i).Master Then
				'ページがマスタであるかのフラグ情報
				w.WriteLine("""{0}"",{1}", "PAGEMASTER", BoolStr(MfCollection(i).Master))
			End If
			If MfCollection(i).SkipMaster Then
				'ページがマスタを無視するかのフラグ情報
				w.WriteLine("""{0}"",{1}", "PAGESKIPMASTER", BoolStr(MfCollection(i).SkipMaster))
			End If
			If VB.Len(MfCollection(i).PageName) > 0 Then
				'ページ名を保存する(3.00)
				w.WriteLine("""{0}"",""{1}""", "PAGENAME", MfCollection(i).PageName)
			End If
			
			For j = 1 To MfCollection(i).Count
				MFs = MfCollection(i).Item(j)
				' IDs are renumbered 1..Count in collection order just before saving; the RELATION
				' and GROUP records below refer to these numbers.
				MFs.ID = j
				MFs.SaveObject(w, Ar, False)
			Next
			
			'各オブジェクトの後、連結しているオブジェクトのIDと方向をテ
			'キスト形式で保存する。このIDはそれぞれのオブジェクトに付与されて
			'いるIDと同一でなくてはならない
			w.WriteLine("""{0}""", "RELATION")
			
			n = MfCollection(i).Count
			'キャッシュを積んでおく
			With MfCollection(i)
				' Cuts one-sided links. If A.MfNext is B but B.MfPrev is not A, A.MfNext is
				' cleared, and the backward link is checked the same way. The notice is shown at
				' most once per save through bMsgFlag.
				For j = 1 To n
					'ダングリングポインタにあたるものを切る
					If .Item(j).MfNext IsNot Nothing Then
						If .Item(j).MfNext.MfPrev IsNot .Item(j) Then
							If Not bMsgFlag Then
								bMsgFlag = True
								Call GMsgBox("保存時にオブジェクトの連結情報の不整合を修正しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
							End If
							.Item(j).MfNext = Nothing
						End If
					End If
					If .Item(j).MfPrev IsNot Nothing Then
						If .Item(j).MfPrev.MfNext IsNot .Item(j) Then
							If Not bMsgFlag Then
								bMsgFlag = True
								Call GMsgBox("保存時にオブジェクトの連結情報の不整合を修正しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
							End If
							.Item(j).MfPrev = Nothing
						End If
					End If
				Next j
				' Runs the same checks over all items again; bMsgFlag is still set, so no second
				' notice appears.
				For j = 1 To n
					'ダングリングポインタにあたるものを切る
					If .Item(j).MfNext IsNot Nothing Then
						If .Item(j).MfNext.MfPrev IsNot .Item(j) Then
							If Not bMsgFlag Then
								bMsgFlag = True
								Call GMsgBox("保存時にオブジェクトの連結情報の不整合を修正しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
							End If
							.Item(j).MfNext = Nothing
						End If
					End If
					If .Item(j).MfPrev IsNot Nothing Then
						If .Item(j).MfPrev.MfNext IsNot .Item(j) Then
							If Not bMsgFlag Then
								bMsgFlag = True
								Call GMsgBox("保存時にオブジェクトの連結情報の不整合を修正しました。", MsgBoxStyle.OkOnly, "", Nothing, 0)
							End If
							.Item(j).MfPrev = Nothing
						End If
					End If
				Next j
				For j = 1 To n
					MFs = .Item(j)
					' One line per object in ID order, holding the IDs of the previous and next
					' linked objects.
					w.WriteLine("{0},{1}", MFs.MfPrevID(), MFs.MfNextID())
				Next j
			End With
			'終了
			
			'Grouping and order of objects (V2.17)
			w.WriteLine("""{0}""", "GROUP")
			For j = 1 To MfCollection(i).Count
				MFs = MfCollection(i).Item(j)
				With MFs
					' Each object writes its parent ID and child count, then one line per child
					' ID; n is reused here as a scratch variable.
					n = .MfParentID()
					ChildCount = .ChildrenCount()
					w.WriteLine("{0},{1}", n, ChildCount)
					If ChildCount > 0 Then
						For n = 1 To ChildCount
							w.WriteLine("{0}", .Children.Item(n).ID)
						Next n
					End If
				End With
			Next j
		Next i
		
		' The text writer must be closed before the .mfx is reopened below to patch its header.
		w.Close()
		w.Dispose()
		
		FileName0 = ""
		' Records where picture data will begin: the .mfd length after object data, zero-padded to
		' ten digits. For example, 1234 bytes gives "0000001234". If no object data was written,
		' FileName0 stays empty and the placeholder stays all zeros.
		If Ar.BaseStream.Length > 0 Then
			FileName0 = VB.Right("0000000000" & Ar.BaseStream.Length, 10)
		End If
		
		' Clears every Used flag and then marks pictures that some object references. Only marked
		' pictures are appended, so unreferenced pictures are dropped from the saved file.
		' PicCount counts references, not distinct pictures.
		If MfPicCollection.Count > 0 Then
			Dim PicItem As MfPicture
			StatusBarHelp("ピクチャー保存中...")
			System.Windows.Forms.Application.DoEvents()
			For Each PicItem In MfPicCollection
				PicItem.Used = False
			Next PicItem
			
			For i = 0 To MfPageMax
				For Each MFs In MfCollection(i)
					If VB.Len(MFs.PictureName) > 0 Then
						If MfPicCollection.Contains(MFs.PictureName) Then
							CType(MfPicCollection.Item(MFs.PictureName), MfPicture).Used = True
							PicCount = PicCount + 1
						End If
					End If
				Next MFs
			Next
			
			If PicCount > 0 Then
				
				For Each PicItem In MfPicCollection
					If PicItem.Used Then
						Call PicItem.SaveObject(Ar)
					End If
				Next PicItem
			End If
			
		End If
		
		'.mfxファイルのヘッダーに適切なオフセットを書き込む
		WorkID = VB.Left(pubCommonFileName, VB.Len(pubCommonFileName) - 3) & "mfd"
		'mfdファイルの書かれた位置を更新
		If Ar.BaseStream.Length > 0 Then
			Ar.Close()
			Ar.Dispose()
			bMfdSaved = True
			Dim stWrite As New FileStream(WorkMfx, FileMode.Open, FileAccess.ReadWrite)
			Dim ReadSt As New BinaryReader(stWrite, EncodingShiftJIS())
			Dim WriteSt As New BinaryWriter(stWrite, EncodingShiftJIS())
			Dim Word200(200) As Char
			Word200 = ReadSt.ReadChars(200)
			j = InStr(New String(Word200), "HASMFDFILE")
			If j > 0 Then
				j = VB.InStr(j + 1, New String(Word200), "0")
				If j > 0 Then
					Word200(j - 1) = "1"c
				End If
			End If
			If Len(FileName0) > 0 Then
				j = InStr(New String(Word200), "PICOFFSET")
				If j > 0 Then
					j = VB.InStr(j + 1, New String(Word200), "0000000000")
					If j > 0 Then
						For n = 1 To Len(FileName0)
							Word200(j + n - 2) = Mid(FileName0, n, 1)
						Next
					End If
				End If
			End If
			WriteSt.Seek(0, SeekOrigin.Begin)
			WriteSt.Write(Word200)
			stWrite.Close()
			stWrite.Dispose()
		Else
			' An empty .mfd is deleted; bMfdSaved stays False, so no .mfd is renamed into place
			' later.
			Ar.Close()
			Ar.Dispose()
			KillFile(WorkMfd)
		End If
		StatusBarHelp("")
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		'ファイル保存終了
		If System.IO.File.Exists(pubCommonFileName) Then
			FileAttr0 = GetAttr(pubCommonFileName)
			
		End If
		If VB.Len(WorkID) > 0 Then
			If System.IO.File.Exists(WorkID) Then
				FileAttr = GetAttr(WorkID)
				
			End If
		End If
		
		FileName0 = "<BR 2>" & "ファイルは読み取り専用です。<BR>読み取り専用属性を解除して保存しますか。"
		FileName00 = "<BR 2>" & "このファイルの読み取り専用属性は解除できません。<BR>メディアが読み取り専用である可能性があります。<BR 2>名前を変えて保存しなおしてください。"
		
		' For a read-only target, the user is asked first. ReadOnly is cleared with Xor, which
		' flips only that bit because it is known to be set, and the attributes are re-read. If
		' the bit is still set, the temporary files are deleted and the user is told to save under
		' another name.
		If (FileAttr0 And VB.FileAttribute.ReadOnly) > 0 Then
			If GMsgBox(pubCommonFileName & FileName0, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
				GoTo DelTemp
			End If
			AttrChange(pubCommonFileName, FileAttr0 Xor FileAttribute.ReadOnly)
			FileAttr0 = GetAttr(pubCommonFileName)
			
			If (FileAttr And FileAttribute.ReadOnly) > 0 Then
				AttrChange(WorkID, FileAttr Xor FileAttribute.ReadOnly)
				FileAttr = GetAttr(WorkID)
			End If
			
			If (FileAttr0 And VB.FileAttribute.ReadOnly) > 0 Then
				' Reset closes any files opened with the VB file functions before the temporary
				' files are deleted.
				Reset()
				KillFile(WorkMfx)
				KillFile(WorkMfd)
				Call GMsgBox(pubCommonFileName & FileName00, MsgBoxStyle.Information, "", Nothing, 0)
				Exit Sub
			ElseIf (FileAttr And VB.FileAttribute.ReadOnly) > 0 Then
				Reset()
				KillFile(WorkMfx)
				KillFile(WorkMfd)
				Call GMsgBox(WorkID & "<BR 2>" & FileName00, MsgBoxStyle.Information, "", Nothing, 0)
				Exit Sub
			End If
		ElseIf (FileAttr And VB.FileAttribute.ReadOnly) > 0 Then
			If GMsgBox(WorkID & FileName0, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
				GoTo DelTemp
			End If
			AttrChange(WorkID, FileAttr Xor FileAttribute.ReadOnly)
			FileAttr = GetAttr(WorkID)
			If (FileAttr And VB.FileAttribute.ReadOnly) > 0 Then
				Reset()
				KillFile(WorkMfx)
				KillFile(WorkMfd)
				Call GMsgBox(WorkID & "<BR 2>" & FileName00, MsgBoxStyle.Information, "", Nothing, 0)
				Exit Sub
			End If
		End If
		
		' Deletes the old target and renames the temporary file into place. The old .mfd is
		' removed even when no new one was written, so a stale .mfd is not left beside the new
		' .mfx.
		If System.IO.File.Exists(WorkMfx) Then
			KillFile(pubCommonFileName)
			Rename(WorkMfx, pubCommonFileName)
			If VB.Len(WorkID) > 0 Then
				KillFile(WorkID)
				If bMfdSaved Then Rename(WorkMfd, WorkID)
			End If
		End If
		
		' The file now matches memory, so the edit flag is cleared, the title is rebuilt and the
		' name is passed to AddFileList.
		bEditFlag = False
		Text = GetTitle(pubCommonFileName) & " - " & My.Application.Info.Title
		AddFileList(pubCommonFileName)
		Exit Sub
		
' Reached when the user declines to clear a read-only attribute; the temporary files are removed
' and nothing is replaced.
DelTemp:
		StatusBarHelp("")
		Me.Cursor = System.Windows.Forms.Cursors.Default
		FileSystem.Reset()
		KillFile(WorkMfx)
		KillFile(WorkMfd)
		Call GMsgBox("ファイルは更新されませんでした。<BR 2>名前を変えて保存しなおしてください。", MsgBoxStyle.Information, "", Nothing, 0)
' Target for leaving without saving; every jump here has already restored the cursor.
SkipMsg:
	End Sub
	
	'ファイルが存在するならばこれを抹殺する
	Private Sub KillFile(ByVal f As String)
		' Empty names and missing files are ignored, so callers may pass paths that were never
		' created.
		If VB.Len(f) > 0 Then
			If System.IO.File.Exists(f) Then
				System.IO.File.Delete(f)
			End If
		End If
	End Sub
	
	'ファイル属性を変更するならばその変更を行う
	Private Sub AttrChange(ByVal f As String, ByVal a As FileAttribute)
		' Errors from SetAttr are ignored; callers re-read the attributes to find out whether the
		' change took effect.
		On Error Resume Next
		SetAttr(f, a)
	End Sub
	
	Private Sub MenuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSave.Click
		On Error Resume Next
		
		' Files opened for reference cannot be overwritten; the user must use a different name.
		If bPreventOverwrite Then
			Call GMsgBox("このファイルは参照のために上書き禁止で開かれています。<BR>保存するときはファイル名を変えてください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
			Exit Sub
		End If
		pubDialogTitle = "ファイルの保存"
		
		'現在のファイルを上書きする
		Call DoButtonSave(False)
		Call EndMenu()
	End Sub
	
	Private Sub MenuSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuSaveAs.Click
		On Error Resume Next
		' Save As proceeds only when there are unsaved changes or bForceSave is set.
		If Not (IsNeedSave() Or bForceSave) Then Exit Sub
		
		pubDialogTitle = "ファイルの上書き保存"
		
		Call DoMenuSaveAs()
		Call EndMenu()
	End Sub
	
	Private Sub MenuOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuOptions.Click
		pubDialogTitle = GetMenuName(eventSender)
		' Any exception from the options dialog is swallowed, so EndMenu still runs.
		Try
			Call DoMenuComposerOption()
		Catch ex As Exception
			
		End Try
		
		Call EndMenu()
	End Sub
	
End Class
