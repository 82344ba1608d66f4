' Implements the Paste command for the drawing form, trying paste kinds in a fixed order:
' clipboard text, bitmap or EMF when CheckLinkData is False, then copied pages, then the internal
' figure collection. For figure pastes it renames clipboard tables whose names clash with tables
' on the page. It records table-link relations in both directions and may handle the paste as a
' caption replacement, an axis-settings transfer or a style copy instead. Otherwise it computes
' one or more placement offsets, clones the clipboard chains onto the current page and rebuilds
' their prev, next, parent and children references by key. One SetUndo point precedes the cloning,
' and a cancel in the later link dialogs rolls the paste back through DoMenuUndo.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices


Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' nPastePos 1 places the paste at the guide point and 2 at ClipPasteX/ClipPasteY after
	''' AdjustToGrid; any other value uses automatic offsets. bPagePaste skips the copied-page
	''' prompt and the caption special case, and pastes as a page.
	''' </summary>
	Public Sub DoMenuPaste(Optional ByVal nPastePos As Integer = 0, Optional ByVal bPagePaste As Boolean = False)
		' With this setting, a runtime error in any statement below makes execution continue with
		' the next statement rather than leaving the method.
		On Error Resume Next
		
		Dim nSelCount As Integer
		Dim c As Integer
		Dim g As MfMake
		Dim h As MfMake
		Dim mf1 As MfMake
		Dim mf2 As MfMake
		Dim mf3 As MfMake
        Dim bBoxSize As Boolean
        Dim mx As Single
        Dim my As Single

        ' Does nothing while the current cursor is anything other than the default one.
        If Cursor.Current <> Cursors.Default Then Exit Sub

		' Text is checked before image, and image before EMF, and each successful branch ends the
		' method; empty text falls through to the image and EMF checks.
		If CheckLinkData = False Then
			Dim strBuff As String

			If Clipboard.ContainsText Then
				strBuff = Clipboard.GetText
				If Len(strBuff) > 0 Then
					PasteText(strBuff)
					Exit Sub
				End If
			End If
			
			If Clipboard.ContainsImage Then
				PasteBitmap()
				Exit Sub
			End If
			
			If DDEModule.ClipboardGetFormatEMF(Me) Then
				PasteMetafile()
				Exit Sub
			End If
		End If
		
		' Copied pages take precedence over single figures; each stored page is passed to
		' PagePaste with its index while a wait cursor is shown, and the previous cursor is
		' restored afterwards.
		If pubClipPageCount > 0 Then
			If bPagePaste = False Then
				Dim nResponse As Integer
				
				' Answering No cancels the whole paste rather than falling back to pasting
				' figures.
				nResponse = GMsgBox("現在クリップボードにはページのコピーが格納されています。<BR>ページを貼り付けますか。", MsgBoxStyle.YesNo, "", Nothing, 0)
				If nResponse = MsgBoxResult.No Then Exit Sub
			End If
			
			Dim prevPointer As System.Windows.Forms.Cursor
			prevPointer = Me.Cursor
			Me.Cursor = Cursors.WaitCursor
			
			For c = 0 To pubClipPageCount - 1
				PagePaste(ClipPageCollection(c), c)
			Next 
			
			Me.Cursor = prevPointer
			
			picHome.Focus()
			bEditFlag = True
			Redraw(False)
			
			Exit Sub
		End If
		
		' With an empty figure clipboard there is nothing left to paste.
		If ClipCollection.Count = 0 Then Exit Sub
		
		Dim mfClip As MfMake
		Dim strSourceName As String
		Dim blnSameNameExist As Boolean
		Dim SourceColl As Collection
		Dim strObjName As String
		Dim col As Collection
		
		' For each named clipboard table whose name matches a table on the current page
		' (case-insensitively), ModifyObjname gives the clipboard table a new name. Clipboard
		' lines whose LinkSource equals the old upper-cased name are then redirected with
		' LinkReplace, so they follow the renamed table.
		For	Each mfClip In ClipCollection
			If mfClip.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
				If mfClip.FundType = "table" Then
					strSourceName = mfClip.ObjectName
					If Len(strSourceName) > 0 Then
						blnSameNameExist = False
						For Each mf1 In MfCollection(MfPage)
							If mf1.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
								If mf1.FundType = "table" Then
                                    If UCase(strSourceName) = UCase(mf1.ObjectName) Then
                                        blnSameNameExist = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next mf1

                        If blnSameNameExist Then
                            mfClip.ObjectName = ModifyObjname(strSourceName, ClipCollection)
                            For Each mf1 In ClipCollection
                                If mf1.FigType = FigTypeConstants.FIG_LINE Then
                                    If mf1.LinkSource = UCase(strSourceName) Then mf1.LinkReplace(mfClip.ObjectName)
                                End If
                            Next mf1
                        End If
                    End If
                End If
            End If
        Next mfClip
		
		' SourceColl gets the upper-cased name of each clipboard table, after renaming, that at
		' least one object already on the page links to; the inner loop stops at the first match,
		' so each table adds its name once.
		SourceColl = New Collection
		For	Each mf2 In ClipCollection
			If mf2.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
				If mf2.FundType = "table" Then
					If Len(mf2.ObjectName) > 0 Then
						strObjName = UCase(mf2.ObjectName)
						For Each mf1 In MfCollection(MfPage)
							If mf1.LinkSource = strObjName Then
                                SourceColl.Add(strObjName)
                                Exit For
                            End If
                        Next mf1
                    End If
                End If
            End If
        Next mf2
		
		' col gets the upper-cased names of page tables that at least one clipboard object links
		' to, collected only when the current page differs from nCopyPage.
		col = New Collection
		If nCopyPage <> MfPage Then
			For	Each mf1 In MfCollection(MfPage)
				If mf1.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
					If mf1.FundType = "table" Then
						If Len(mf1.ObjectName) > 0 Then
							strObjName = UCase(mf1.ObjectName)
							For Each mf2 In ClipCollection
								If mf2.LinkSource = strObjName Then
                                    col.Add(strObjName)
                                    Exit For
                                End If
                            Next mf2
                        End If
                    End If
                End If
            Next mf1
        End If
		
		' The caption special case applies only to a non-guide, non-page paste of exactly one
		' non-table fundamental figure that has a caption and no children.
		If nPastePos <> 1 And bPagePaste = False Then
            If ClipCollection.Count = 1 Then
                mf1 = ClipCollection.Item(1)
                If mf1.FigType = FigTypeConstants.FIG_FUNDAMENTAL And mf1.FundType <> "table" Then
                    If Len(mf1.Caption) > 0 And mf1.ChildrenCount = 0 Then
                        Dim bCaptionSizing As Boolean
                        bCaptionSizing = True
                        ' Every selected top-level object must also be a non-table fundamental
                        ' figure with a caption and no children; one exception cancels the offer.
                        For Each mf2 In MfCollection(MfPage)
                            If mf2.NoParent And mf2.Selected Then
                                If mf2.FigType <> FigTypeConstants.FIG_FUNDAMENTAL Or mf2.FundType = "table" Then
                                    bCaptionSizing = False
                                    Exit For
                                End If
                                If Len(mf2.Caption) = 0 Or mf2.ChildrenCount > 0 Then
                                    bCaptionSizing = False
                                    Exit For
                                End If
                            End If
                        Next mf2
                        
                        ' The offer also needs at least one selected caption that differs from the
                        ' clipboard caption. With nothing selected, this second loop leaves the
                        ' flag False, so a normal paste follows.
                        If bCaptionSizing Then
                            bCaptionSizing = False
                            For Each mf2 In MfCollection(MfPage)
                                If mf2.NoParent And mf2.Selected Then
                                    If mf2.Caption <> mf1.Caption Then
                                        bCaptionSizing = True
                                        Exit For
                                    End If
                                End If
                            Next mf2
                        End If
                        
                        If bCaptionSizing Then
                            ' Result 0 replaces the caption text, 1 replaces the selected figures,
                            ' 2 falls through to a normal paste, and any other result ends the
                            ' method.
                            Select Case ChooseBox("貼り付け", "文字列の置換(&S)*|基本図形の文字列をクリップボードの内容で置換します。", "基本図形の置換(&R)|基本図形をクリップボードの基本図形と置換します。", "基本図形の貼り付け(&F)|基本図形の位置にクリップボードの基本図形を貼り付けます。", "キャンセル#")
                                Case 0
                                    SetUndo(CType(Nothing, MfMake))
                                    For Each mf2 In MfCollection(MfPage)
                                        If mf2.NoParent And mf2.Selected Then
                                            If mf2.Caption <> mf1.Caption Then
                                                With mf2
                                                    .Caption = mf1.Caption
                                                    ' For auto-sized figures, the anchor named by the
                                                    ' alignment (left, centre or right; top, centre or
                                                    ' bottom) is read before AutoCaptionSize, and the
                                                    ' figure is then shifted back by the change.
                                                    ' Example: left-aligned MinX 100 that becomes 95
                                                    ' gives mx = 100 - 95 = 5, and OffsetData(5, ...)
                                                    ' restores MinX to 100.
                                                    If .WrapMode = MfMake.WrapModeConstants.WRAP_AUTOSIZE Then
                                                        Select Case (.TextAlign And TextAlignConstants.TA_HORZ_MASK)
                                                            Case TextAlignConstants.TA_LEFT : mx = .MinX
                                                            Case TextAlignConstants.TA_HCENTER, TextAlignConstants.TA_BOTH : mx = .CenterX
                                                            Case TextAlignConstants.TA_RIGHT : mx = .MaxX
                                                        End Select
                                                        Select Case (.TextAlign And TextAlignConstants.TA_VERT_MASK)
                                                            Case TextAlignConstants.TA_TOP : my = .MinY
                                                            Case TextAlignConstants.TA_VCENTER : my = .CenterY
                                                            Case TextAlignConstants.TA_BOTTOM : my = .MaxY
                                                        End Select
                                                        
                                                        .AutoCaptionSize()
                                                        
                                                        Select Case (.TextAlign And TextAlignConstants.TA_HORZ_MASK)
                                                            Case TextAlignConstants.TA_LEFT : mx = mx - .MinX
                                                            Case TextAlignConstants.TA_HCENTER, TextAlignConstants.TA_BOTH : mx = mx - .CenterX
                                                            Case TextAlignConstants.TA_RIGHT : mx = mx - .MaxX
                                                        End Select
                                                        Select Case (.TextAlign And TextAlignConstants.TA_VERT_MASK)
                                                            Case TextAlignConstants.TA_TOP : my = my - .MinY
                                                            Case TextAlignConstants.TA_VCENTER : my = my - .CenterY
                                                            Case TextAlignConstants.TA_BOTTOM : my = my - .MaxY
                                                        End Select
                                                        
                                                        .Operated = False
                                                        .OffsetData(mx, my)
                                                    End If
                                                End With
                                            End If
                                        End If
                                    Next mf2
                                    bEditFlag = True
                                    Redraw(False)
                                    Exit Sub
                                Case 1
                                    SetUndo(CType(Nothing, MfMake))
                                    For Each mf2 In MfCollection(MfPage)
                                        If mf2.NoParent And mf2.Selected Then
                                            mx = mf2.MinX
                                            my = mf2.MinY
                                            ' Each selected figure is overwritten with the
                                            ' clipboard figure, then moved so its top-left matches
                                            ' its old top-left. Example: old corner (50, 80) and
                                            ' clipboard corner (10, 20) give an offset of (40,
                                            ' 60).
                                            mf1.CopyObject(mf2, False, False)
                                            mf2.Operated = False
                                            mf2.OffsetData(mx - mf1.MinX, my - mf1.MinY)
                                        End If
                                    Next mf2
                                    bEditFlag = True
                                    Redraw(False)
                                    Exit Sub
                                Case 2
                                    'to normal paste
                                Case Else
                                    Exit Sub
                            End Select
                        End If
                    End If
                End If
            End If
        End If

        ' Counts top-level clipboard objects; the axis case below needs exactly one.
        For Each mf1 In ClipCollection
            If mf1.NoParent Then nSelCount = nSelCount + 1
        Next mf1
		
		If nSelCount = 1 Then
			mf1 = ClipCollection.Last
			' A single axis group pasted while an axis group is active is compared on limits, log
			' flags and tick data. When they differ, ChooseBoxEx results 0 to 2 become
			' ConvertGraphAxis modes 1 to 3 (X, Y, both).
			If mf1.FigType = FigTypeConstants.FIG_GROUP AndAlso mf1.FundType = "axis" Then
                If MfActive IsNot Nothing Then
                    With MfActive
                        If .FigType = FigTypeConstants.FIG_GROUP AndAlso .FundType = "axis" Then
                            Dim bIsDifferent As Boolean
                            If .LimX1Str <> mf1.LimX1Str OrElse .LimX2Str <> mf1.LimX2Str Then bIsDifferent = True
                            If .LimY1Str <> mf1.LimY1Str OrElse .LimY2Str <> mf1.LimY2Str Then bIsDifferent = True
                            If .LogX <> mf1.LogX OrElse .LogY <> mf1.LogY Then bIsDifferent = True
                            If .GAXData <> mf1.GAXData OrElse .GAYData <> mf1.GAYData Then bIsDifferent = True
                            If bIsDifferent Then
                                Dim nAxis As Integer
                                nAxis = ChooseBoxEx(Nothing, "選択された座標軸に、クリップボードの座標軸の最小値、最大値、目盛り間隔を適用します。", "X軸に適用(&X)", "Y軸に適用(&Y)", "両軸に適用(&B)*", "キャンセル#")
                                If 0 <= nAxis And nAxis <= 2 Then
                                    SetUndo(CType(Nothing, MfMake))
                                    With mf1
                                        ConvertGraphAxis(1 + nAxis, .LimX1Str, .LimY1Str, .LimX2Str, .LimY2Str, .LogX, .LogY, .GAXData, .GAYData)
                                    End With
                                End If
                                ' When the settings differ, the method ends even after a cancel,
                                ' so the axis is not pasted as a copy; matching settings fall
                                ' through to a normal paste.
                                Exit Sub
                            End If
                        End If
                    End With
                End If
            End If
        End If

        mf1 = ClipCollection.Item(1)

        Dim legendXLabel As New MfPageObj
        Dim legendBarLine As New MfPageObj

        ' A style clipboard is marked by Caption and CommentStr both equal to "COPYSTYLE". Its
        ' items are read in triplets starting at item 2 (c = 1 gives items 2, 3, 4; c = 2 gives 5,
        ' 6, 7) while 3c + 1 does not exceed the count. With 7 items, c = 3 gives 10 > 7, so two
        ' triplets are used.
        If mf1.Caption = "COPYSTYLE" And mf1.CommentStr = "COPYSTYLE" Then
            For Each mf2 In MfCollection(MfPage)
                If mf2.NoParent And mf2.Selected Then
                    ' Selected top-level group lines are collected in legendXLabel, and other
                    ' selected objects with standard line graphs in legendBarLine; the method
                    ' exits afterwards in every case, so a style clipboard is never pasted as
                    ' objects.
                    If mf2.IsGroupLine Then
                        legendXLabel.Add(mf2, Nothing, Nothing, Nothing)
                    ElseIf mf2.NumStdLineGraphs > 0 Then
                        legendBarLine.Add(mf2, Nothing, Nothing, Nothing)
                    End If
                End If
            Next mf2
            
            If legendXLabel.Count > 0 Or legendBarLine.Count > 0 Then
                Dim nObjNum As Integer
                nObjNum = ClipCollection.Count
                If GMsgBox("クリップボードのスタイルを直線のグループに貼り付けますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.Yes Then
                    SetUndo(CType(Nothing, MfMake))

                    For Each mf2 In legendXLabel
                        c = 1
                        For Each mf3 In mf2.Children
                            If 3 * c + 1 > nObjNum Then Exit For
                            mf3.ApplyStyle(ClipCollection.Item(3 * c - 1), ClipCollection.Item(3 * c))
                            c = c + 1
                        Next mf3
                    Next mf2

                    For Each mf2 In legendBarLine
                        c = 1
                        ' Error-bar children take line colour, width and arrow length from the
                        ' third item of the current triplet without advancing c, so the next line
                        ' child uses the same triplet. Line children apply the first two items and
                        ' advance.
                        For Each mf3 In mf2.Children
                            If 3 * c + 1 > nObjNum Then Exit For
                            g = ClipCollection.Item(3 * c - 1)
                            h = ClipCollection.Item(3 * c)
                            mf1 = ClipCollection.Item(3 * c + 1)
                            If mf3.IsErrorBarGroup Then
                                mf3.GroupApply("LineColor", mf1.LineColor)
                                mf3.GroupApply("LineWidth", mf1.LineWidth)
                                mf3.GroupApply("ArrowLength", mf1.ArrowLength)
                            ElseIf mf3.FigType = FigTypeConstants.FIG_LINE Then
                                mf3.ApplyStyle(g, h)
                                c = c + 1
                            End If
                        Next mf3
                    Next mf2
                    
                    Redraw(False)
                End If
            End If
            Exit Sub
        End If

        ' When the clipboard has no page size (PageCanvasWidth 0), the user confirms first. When
        ' the width or the height matches the canvas, the paste goes straight to a page. A new
        ' page is inserted only if the current page already holds objects, and option 1 sets
        ' bBoxSize to group the result instead.
        If bPagePaste Then
            If ClipCollection.PageCanvasWidth = 0 Then
                If GMsgBox("クリップボードにコピーされているオブジェクトはページ情報を含んでいませんが、そのままページとして貼り付けますか。", MsgBoxStyle.YesNo, "", Nothing, 0) = MsgBoxResult.No Then
                    Exit Sub
                Else
                    If MfCollection(MfPage).Count > 0 Then PageInsert()
                End If
            Else
                If ClipCollection.PageCanvasWidth = CanvasWidth Or ClipCollection.PageCanvasHeight = CanvasHeight Then
                    If MfCollection(MfPage).Count > 0 Then PageInsert()
                Else
                    Select Case ChooseBoxEx(Nothing, "キャンバスのサイズと貼り付けるページのサイズが異なります。", "新しいページとして貼り付け(&P)*", "グループ化してガイド線の位置に貼り付け(&G)", "キャンセル#")
                        Case 0 : If MfCollection(MfPage).Count > 0 Then PageInsert()
                        Case 1 : bBoxSize = True
                        Case Else : Exit Sub
                    End Select
                End If
            End If
        End If

        ' Each entry of dx/dy produces one full copy of the clipboard; the arrays start with room
        ' for 10 offsets and grow in steps of 10.
        Dim dx(9) As Single
        Dim dy(9) As Single
        Dim nOffsetNum As Integer
        Dim clipx1 As Single
        Dim clipy1 As Single

        ' clipx1/clipy1 become the smallest MinX/MinY of the top-level clipboard objects, the
        ' clipboard's top-left corner; the huge start value is replaced by any real coordinate.
        nOffsetNum = 1
        clipx1 = 1.0E+33!
        clipy1 = 1.0E+33!
        For Each mf1 In ClipCollection
            mf1.Operated = False
            If mf1.MfParent Is Nothing Then
                If mf1.MinX < clipx1 Then clipx1 = mf1.MinX
                If mf1.MinY < clipy1 Then clipy1 = mf1.MinY
            End If
        Next mf1

        ' cp1 is the nudge step: 10, unless the grid size is not a multiple of 10. Example: grid 5
        ' gives 5 Mod 10 = 5, so cp1 = 5, while grid 20 leaves cp1 at 10.
        Dim cp1 As Single
        cp1 = 10
        If nGridSize Mod cp1 > 0 Then cp1 = nGridSize

        Dim nOffset As Integer
        Dim sw As Boolean
        Select Case nPastePos
            Case 1
                ' A guide paste needs a visible guide; the offset moves the clipboard's top-left
                ' onto the guide point.
                If pubGuideShow = False Then
                    MsgNoGuide("貼り付けの基準となる")
                    Exit Sub
                End If
                dx(0) = pubGuideX - clipx1
                dy(0) = pubGuideY - clipy1
            Case 2
                ' After AdjustToGrid is called on ClipPasteX/ClipPasteY, the offset moves the
                ' clipboard's top-left onto that point.
                AdjustToGrid(ClipPasteX, ClipPasteY)
                dx(0) = ClipPasteX - clipx1
                dy(0) = ClipPasteY - clipy1
            Case Else
                ' With no active object, data from outside (CopyFromNowhere) lying beyond the
                ' canvas is moved to the origin, with its corner first rounded down to a multiple
                ' of cp1. Example: clipx1 1234 with cp1 10 gives 1230, so dx = -1230 and the data
                ' ends 4 units from the left. Other pastes onto the copy page or the last paste
                ' page are nudged by cp1.
                If MfActive Is Nothing Then
                    If CopyFromNowhere Then
                        If clipx1 > CanvasWidth Or clipy1 > CanvasHeight Then
                            GMsgBox("貼り付けるオブジェクトがキャンバスの範囲外にあるので、左上隅に平行移動して貼り付けます。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                            clipx1 = cp1 * Int(clipx1 / cp1)
                            clipy1 = cp1 * Int(clipy1 / cp1)
                            dx(0) = -clipx1
                            dy(0) = -clipy1
                        End If
                    Else
                        If MfPage = nCopyPage Or MfPage = nPastePage Then
                            dx(0) = cp1
                            dy(0) = cp1
                        End If
                    End If
                Else
                    ' If MatchObject is False for any top-level clipboard object, one copy is made
                    ' for each distinct offset from the clipboard corner to a selected top-level
                    ' object's corner, and duplicate offsets are skipped. With nothing selected,
                    ' nOffsetNum stays 0 and no copy is added.
                    For Each mf1 In ClipCollection
                        If mf1.NoParent Then
                            If MatchObject(mf1) = False Then
                                sw = True
                                Exit For
                            End If
                        End If
                    Next mf1
                    If sw Then
                        nOffsetNum = 0
                        Dim nOffx As Single, nOffy As Single
                        For Each mf2 In MfCollection(MfPage)
                            If mf2.NoParent Then
                                If mf2.Selected Then
                                    nOffx = mf2.MinX - clipx1
                                    nOffy = mf2.MinY - clipy1
                                    For nOffset = 0 To nOffsetNum - 1
                                        If dx(nOffset) = nOffx AndAlso dy(nOffset) = nOffy Then Exit For
                                    Next
                                    If nOffset = nOffsetNum Then
                                        dx(nOffsetNum) = nOffx
                                        dy(nOffsetNum) = nOffy
                                        nOffsetNum = nOffsetNum + 1
                                        ' The arrays grow whenever the count reaches a multiple of
                                        ' 10. Example: after the tenth offset nOffsetNum is 10 and
                                        ' both arrays are resized to indexes 0 to 19.
                                        If (nOffsetNum Mod 10) = 0 Then
                                            ReDim Preserve dx(nOffsetNum + 9)
                                            ReDim Preserve dy(nOffsetNum + 9)
                                        End If
                                    End If
                                End If
                            End If
                        Next mf2
                    ElseIf MfPage = nCopyPage OrElse MfPage = nPastePage Then
                        dx(0) = cp1
                        dy(0) = cp1
                    End If
                End If
        End Select

        ' One undo point covers the whole paste, taken before the selection is cleared and clones
        ' are added; the DoMenuUndo calls in the link dialogs return to it.
        SetUndo(CType(Nothing, MfMake))

        ClearSelection()
        ' Marks this page as the last paste target, so the next automatic paste here is nudged by
        ' cp1.
        nPastePage = MfPage

        Dim collOld As New MfPageObj
        Dim collNew As New MfPageObj

        ' collOld captures the page's objects before cloning, so the first link dialog touches
        ' only pre-existing objects, while collNew receives only the clones.
        If SourceColl.Count > 0 Then
            For Each mf2 In MfCollection(MfPage)
                collOld.Add(mf2, Nothing, Nothing, Nothing)
            Next mf2
        End If

        Dim strFromID As String

        For nOffset = 0 To nOffsetNum - 1

            ' IDKey is cleared first, so keys from an earlier copy or paste cannot be reused. Each
            ' chain starting at a head is then walked through MfNext, every member is cloned onto
            ' the page and its new key is stored in the clipboard object's IDKey. Only top-level
            ' members keep their selection state.
            For Each mf1 In ClipCollection
                mf1.IDKey = ""
            Next mf1
            For Each mf1 In ClipCollection
                If mf1.IsHead Then
                    Do
                        mf3 = New MfMake
                        mf1.CopyObject(mf3, False, False)
                        If mf1.NoParent Then
                            mf3.Selected = mf1.Selected
                        Else
                            mf3.Selected = False
                        End If
                        If mf1.Activate Then SetMfActive(mf3, False)
                        AddMfItem(mf3)
                        collNew.Add(mf3, Nothing, Nothing, Nothing)
                        mf1.IDKey = mf3.Key
                        mf1 = mf1.MfNext
                    Loop Until mf1 Is Nothing
                End If
            Next mf1

            ' The clipboard's prev, next, parent and children references are mapped to the clones
            ' by looking up IDKey in the page collection, so the clones reproduce the structure
            ' among themselves.
            With MfCollection(MfPage)
                For Each mf1 In ClipCollection
                    strFromID = mf1.IDKey
                    If Len(strFromID) > 0 Then
                        If mf1.HasPrev Then
                            .Item(strFromID).MfPrev = .Item(mf1.MfPrev.IDKey)
                        End If
                        If mf1.HasNext Then
                            .Item(strFromID).MfNext = .Item(mf1.MfNext.IDKey)
                        End If
                        If mf1.HasParent Then
                            .Item(strFromID).MfParent = .Item(mf1.MfParent.IDKey)
                        End If
                        For Each mf2 In mf1.Children
                            .Item(strFromID).Children.Add(.Item(mf2.IDKey), Nothing, Nothing, Nothing)
                        Next mf2
                    End If
                Next mf1
            End With

            ' For a non-zero offset, PosLocked is cleared on every clone of this copy, and
            ' OffsetData is called only on clones whose clipboard object has NoPrev set.
            If dx(nOffset) <> 0 Or dy(nOffset) <> 0 Then
                For Each mf1 In ClipCollection
                    MfCollection(MfPage).Item(mf1.IDKey).PosLocked = False
                Next mf1
                For Each mf1 In ClipCollection
                    If mf1.NoPrev Then MfCollection(MfPage).Item(mf1.IDKey).OffsetData(dx(nOffset), dy(nOffset))
                Next mf1
            End If
        Next nOffset

        If bPagePaste Then
            ' bBoxSize, chosen when page sizes differ, groups the pasted objects with MakeGroup;
            ' otherwise the page takes the clipboard's background colours and gradation.
            If bBoxSize Then
                MakeGroup(0, 0, 0, 0, True)
            Else
                With MfCollection(MfPage)
                    .BackColor = ClipCollection.BackColor
                    .BackColor2 = ClipCollection.BackColor2
                    .Gradation = ClipCollection.Gradation
                End With
            End If
        End If

        ' The clipboard objects are shifted by the first offset too, so the next automatic paste
        ' starts from the moved corner and lands one more cp1 step away.
        If dx(0) <> 0 OrElse dy(0) <> 0 Then
            For Each mf1 In ClipCollection
                mf1.PosLocked = False
            Next mf1
            For Each mf1 In ClipCollection
                If mf1.NoPrev Then mf1.OffsetData(dx(0), dy(0))
            Next mf1
        End If

        ' These labels are shared by both link dialogs: keep the link and update the target
        ' objects, or remove their links.
        Dim strPasteKey As String = "リンクを維持して貼り付け先のオブジェクトを更新(&L)*"
        Dim strCancelKey As String = "貼り付け先のオブジェクトのリンクを解除(&R)"

        ' Choice 0 updates existing objects linked to a pasted table name with LinkUpdate, 1
        ' removes their links, and 2 blanks the name of the first new table with that name. A
        ' cancel undoes the whole paste.
        If SourceColl.Count > 0 Then
            Select Case ChooseBoxEx(Nothing, "貼り付けるテーブルとリンク情報が一致するオブジェクトが貼り付け先に存在します。", strPasteKey, strCancelKey, "貼り付けるテーブルのオブジェクト名を削除(&D)", "キャンセル#")
                Case 0
                    For Each strSourceName In SourceColl
                        For Each mf2 In collOld
                            If mf2.LinkSource = strSourceName Then
                                mf2.LinkUpdate(MfPage, Nothing, Nothing)
                            End If
                        Next mf2
                    Next strSourceName
                Case 1
                    For Each strSourceName In SourceColl
                        For Each mf2 In collOld
                            If mf2.LinkSource = strSourceName Then
                                mf2.LinkRemove()
                            End If
                        Next mf2
                    Next strSourceName
                Case 2
                    For Each strSourceName In SourceColl
                        For Each mf2 In collNew
                            If mf2.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                                If mf2.FundType = "table" Then
                                    If UCase(mf2.ObjectName) = strSourceName Then
                                        mf2.ObjectName = ""
                                        Exit For
                                    End If
                                End If
                            End If
                        Next mf2
                    Next strSourceName
                Case Else
                    DoMenuUndo()
                    Exit Sub
            End Select
        End If

        ' Offers the same update-or-remove choice for clones that link to tables already on the
        ' page; a cancel undoes the paste.
        If col.Count > 0 Then
            Select Case ChooseBoxEx(Nothing, "貼り付けるオブジェクトのリンク情報に一致するテーブルが貼り付け先に存在します。", strPasteKey, strCancelKey, "キャンセル#")
                Case 0
                    For Each strSourceName In col
                        For Each mf2 In collNew
                            If mf2.LinkSource = strSourceName Then
                                mf2.LinkUpdate(MfPage, Nothing, Nothing)
                            End If
                        Next mf2
                    Next strSourceName
                Case 1
                    For Each strSourceName In col
                        For Each mf2 In collNew
                            If mf2.LinkSource = strSourceName Then
                                mf2.LinkRemove()
                            End If
                        Next mf2
                    Next strSourceName
                Case Else
                    DoMenuUndo()
                    Exit Sub
            End Select
        End If

        ' Any clone whose LinkSource matches no ObjectName on the page (case-insensitively) loses
        ' its link; a match blanks strSourceName to mark it as found.
        For Each mf2 In collNew
            If Len(mf2.LinkSource) > 0 Then
                strSourceName = UCase(mf2.LinkSource)
                For Each mf1 In MfCollection(MfPage)
                    If UCase(mf1.ObjectName) = strSourceName Then
                        strSourceName = ""
                        Exit For
                    End If
                Next mf1
                If Len(strSourceName) > 0 Then mf2.LinkRemove()
            End If
        Next mf2
        
        
        ' Returns focus to the drawing surface, marks the document as edited and redraws.
        picHome.Focus()
        bEditFlag = True
        Redraw(False)
    End Sub
End Class
