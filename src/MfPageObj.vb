' Holds the ordered MfMake objects of one page along with page-level settings such as colours,
' gradation, canvas size, master flags, name, index and flip mode. Add, Remove, Item and Exists
' wrap a VB Collection and accept a 1-based position, a string key or the object itself. Most
' failures are swallowed, so callers get Nothing, False or a silent no-op instead of an exception.
' Thumbnail draws the top-level objects into an offscreen GDI bitmap and returns a scaled Bitmap.
' While it runs it changes the shared rendering globals outPPT, pubCopying, pubRenderMetafile and
' pubRenderScaling, and it restores only outPPT and pubCopying.
Option Strict Off
Option Explicit On

Friend Class MfPageObj
	Implements System.Collections.IEnumerable
	''' <summary>
	''' Backing store for the page objects, indexed from 1 and optionally keyed by string; the
	''' enumerator, Thumbnail and the terminate methods all walk it directly.
	''' </summary>
	Private c As New Collection
    Public BackColor As Integer
    Public BackColor2 As Integer
    Public Gradation As Integer
    Public Printable As Boolean
    Public ActiveObjectKey As String
	Public PageCanvasWidth As Integer
    Public PageCanvasHeight As Integer
    Public Master As Boolean
    Public SkipMaster As Boolean
    Public PageName As String
    Public PageIndex As Integer
    Public FlipMode As Integer
    Private Declare Function RestoreDC Lib "gdi32" (ByVal hdc As Integer, ByVal nSavedDC As Integer) As Integer
    Private Declare Function SaveDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    Private Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function ReleaseDC Lib "user32" (ByVal hwnd As Integer, ByVal hdc As Integer) As Integer

    Public Sub Add(ByRef Item As MfMake, Optional ByVal Key As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        Dim n As Integer
        Dim i As Integer
        If Item Is Nothing Then Exit Sub
        Try
            n = c.Count
            ' With 1 to 99 items, and a key that is absent, unset or already mapped to this same
            ' object, any earlier copy of the object is removed first so it moves instead of being
            ' duplicated; e.g. A,B,C then Add(B) gives A,C,B.
            If 0 < n AndAlso n < 100 AndAlso (Key Is Nothing OrElse Not c.Contains(CStr(Key)) OrElse c.Item(CStr(Key)) Is Item) Then
                ' Scans from the end and removes only the last occurrence found.
                For i = n To 1 Step -1
                    If c.Item(i) Is Item Then c.Remove(i) : Exit For
                Next i
            End If
            c.Add(Item, CStr(Key), Before, After)
        Catch ex As Exception
            ' Retries as a plain append, ignoring Before and After, when the positioned add
            ' throws.
            c.Add(Item, CStr(Key))
        End Try
    End Sub

    Public Function Count() As Integer
        Try
            If c Is Nothing = False Then Count = c.Count Else Count = 0
        Catch
        End Try
    End Function
    Default Public ReadOnly Property Item(ByVal Index As Object) As MfMake
        Get
            Try
                ' Numeric values, including numeric strings such as "3", are read as positions, so
                ' a key that looks like a number cannot be reached here; any failure returns
                ' Nothing.
                If IsNumeric(Index) Then Item = CType(c.Item(CInt2(Index)), MfMake) Else Item = CType(c.Item(Index), MfMake)
                Exit Property
            Catch
            End Try
        End Get
    End Property

    Public ReadOnly Property Exists(ByVal Index As Object) As Boolean
        Get
            Dim mfObj As MfMake
            Dim i As Integer
            Try
                If TypeOf Index Is MfMake Then
                    mfObj = Index
                    ' An MfMake argument is checked by its Key, not by identity, so it reports
                    ' whether that key is present.
                    Exists = c.Contains(mfObj.Key)
                Else
                    If IsNumeric(Index) Then
                        i = CInt2(Index)
                        ' Positions count as existing only within 1..Count.
                        Exists = 0 < i AndAlso i <= c.Count
                    Else
                        Exists = c.Contains(CStr(Index))
                    End If
                End If
                Exit Property

            Catch
            End Try

            Exists = False
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = c.GetEnumerator
    End Function

    Public Sub Remove(ByVal Index As Object)
        Dim n As Integer
        Dim i As Integer
        Dim j As Integer = -1
        Try
            If TypeOf Index Is MfMake Then
                n = c.Count
                i = 1
                ' Matches by object identity and removes the first occurrence.
                Do While i <= n
                    If c.Item(i) Is Index Then j = i : Exit Do
                    i = i + 1
                Loop

                If j > 0 Then c.Remove(j)
            ElseIf IsNumeric(Index) Then
                i = CInt2(Index)
                If 0 < i AndAlso i <= c.Count Then
                    c.Remove(i)
                End If
            Else
                If c.Contains(CStr(Index)) Then
                    c.Remove(Index)
                End If
            End If
        Catch
        End Try
    End Sub
    Private Sub Class_Initialize_Renamed()
        ' Defaults give a white background and a printable page.
        BackColor = &HFFFFFF
        Printable = True
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        c = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
    Public Sub Clear()
		' Replaces the collection without calling Terminate on the dropped objects; call
		' TerminateObjects first if they need it.
		c = New Collection
	End Sub
	Public Sub TerminateObjects()
		Dim mfObj As MfMake
		' Skipped when pubMemoryControl is 2 or more, whereas ForceTerminateObjects always runs.
		If pubMemoryControl >= 2 Then Exit Sub
		
		Try
			For	Each mfObj In c
				mfObj.Terminate()
			Next mfObj
		Catch
		End Try
	End Sub
	Public Sub ForceTerminateObjects()
		Dim mfObj As MfMake
		
		Try
			For	Each mfObj In c
				mfObj.Terminate()
			Next mfObj
		Catch
		End Try
	End Sub
	Public ReadOnly Property Last() As MfMake
		Get
			Dim n As Integer
			
			Try
				n = c.Count
				If n > 0 Then Last = CType(c.Item(n), MfMake) : Exit Property
			Catch
			End Try
			
			Last = Nothing
		End Get
	End Property
	Public ReadOnly Property First() As MfMake
		Get
			Try
				If c.Count > 0 Then First = CType(c.Item(1), MfMake) : Exit Property
			Catch
			End Try

		    First = Nothing
		End Get
    End Property

    Public ReadOnly Property Thumbnail(ByVal tw As Integer, ByVal th As Integer, ByVal bShowFineThumbnail As Boolean) As System.Drawing.Bitmap
        Get
            'サムネイル(ビットマップ)作成
            Dim mfObj As MfMake
            ' Saved so it can be restored on every exit path, including the failure return below.
            Dim orig_outPPT As Integer = outPPT
            outPPT = 0
            pubCopying = Not pubForceVisible
            pubRenderMetafile = False

            Dim h As Integer
            Dim w As Integer
            Dim hbm As Integer = 0
            ' Bitmap size falls back step by step: twice the canvas, then the canvas size, then
            ' the thumbnail size itself; e.g. an 800x600 canvas gives 1600x1200, then 800x600,
            ' then tw x th with scaling tw/800.
            If bShowFineThumbnail = True Then
                pubRenderScaling = 2.0F
                w = CInt2(pubRenderScaling * CanvasWidth)
                h = CInt2(pubRenderScaling * CanvasHeight)
                hbm = CreateBitmap24(w, h)
            End If
            If hbm = 0 Then
                pubRenderScaling = 1
                w = CanvasWidth
                h = CanvasHeight
                hbm = CreateBitmap24(w, h)
            End If
            If hbm = 0 Then
                w = tw
                h = th
                pubRenderScaling = CSng(tw / CanvasWidth)
                hbm = CreateBitmap24(tw, th)
            End If
            ' All three allocations failed, so the globals are restored and Nothing is returned.
            If hbm = 0 Then
                pubCopying = False
                outPPT = orig_outPPT
                thumbnail = Nothing
                Return thumbnail
            End If

            ' The screen DC is needed only to create a compatible memory DC, so it is released at
            ' once.
            Dim HDC As Integer = GetDC(0)
            Dim mDC As Integer = CreateCompatibleDC(HDC)
            ReleaseDC(0, HDC)
            ' The original bitmap is kept so it can be selected back before the DC is deleted.
            Dim oldBitmap As Integer = SelectObject(mDC, hbm)

            BackgroundPaint(mDC, Me, 0, 0, w, h)

            ' SaveDC/RestoreDC(-1) undo any DC state changes the objects make while rendering.
            SaveDC(mDC)
            For Each mfObj In c
                With mfObj
                    ' Only objects without a parent are drawn here; invisible page areas are
                    ' skipped while copying.
                    If .NoParent = True Then
                        Select Case .FundType
                            Case "pagearea"
                                If (.Invisible And pubCopying) = False Then
                                    DrawPageImageBm(mDC, mfObj, 0, 0)
                                End If

                            Case Else
                                ' A render error stops drawing the remaining objects, but the
                                ' thumbnail is still built from what was drawn.
                                If mfObj.Render(mDC, Nothing, Nothing, Nothing, False) = ErrorOccurred.ERROR_OCCURRED Then
                                    Exit For
                                End If
                        End Select
                    End If
                End With
            Next
            RestoreDC(mDC, -1)

            ' When the drawing width already equals tw, the bitmap is used without stretching.
            If w = tw Then
                SelectObject(mDC, oldBitmap)
                DeleteDC(mDC)
                thumbnail = System.Drawing.Image.FromHbitmap(CType(hbm, IntPtr))
                DeleteObject(hbm)
            Else
                Dim hbmThumbnail As Integer = CreateBitmap24(tw, th)
                Dim mDC2 As Integer = CreateCompatibleDC(mDC)
                Dim oldBitmap2 As Integer = SelectObject(mDC2, hbmThumbnail)
                ' HALFTONE averages source pixels, which gives a smoother reduction from the
                ' larger bitmap.
                SetStretchBltMode(mDC2, HALFTONE)
                ' Shrinks the whole w x h drawing into tw x th.
                StretchBlt(mDC2, 0, 0, tw, th, mDC, 0, 0, w, h, SRCCOPY)
                SelectObject(mDC, oldBitmap)
                DeleteDC(mDC)
                SelectObject(mDC2, oldBitmap2)
                DeleteDC(mDC2)
                ' FromHbitmap copies the pixels into a managed Bitmap, so both GDI bitmaps can
                ' then be deleted.
                thumbnail = System.Drawing.Image.FromHbitmap(CType(hbmThumbnail, IntPtr))
                DeleteObject(hbm)
                DeleteObject(hbmThumbnail)
            End If

            pubCopying = False
            outPPT = orig_outPPT
        End Get
    End Property
End Class
