' Helpers shared by the main module: GDI routines that draw a grayed copy of an image, and a
' parser that evaluates loop specifications of the form "{before} name = min:step:max {body}"
' through Eval. Also here are window transparency and clipboard calls, page lookup and hit
' testing, and rendering of another page's objects into a bitmap DC or a metafile. Rendering
' borrows each live object's cached bitmap handle into a copy of the page and returns it
' afterwards. It changes the global render scaling flags for the duration of the call and restores
' the scaling afterwards. The edited file name is published as a global atom on the main window so
' other instances can detect it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Text
Partial Module modMain

    ''' <summary>
    ''' Fills the destination rectangle with ButtonColor, then builds a monochrome mask from the
    ''' source and uses it to paint a grayed image over that fill; every GDI object it creates is
    ''' released before returning.
    ''' </summary>
    Public Sub GrayBlt(ByVal DstDC As Integer, ByVal DstX As Integer, ByVal DstY As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal SrcDC As Integer, ByVal SrcX As Integer, ByVal SrcY As Integer, ByVal ButtonColor As Integer)
        Dim maskDC As Integer
        Dim MaskBmp As Integer
        Dim oldMaskBmp As Integer
        Dim hBr As Integer
        Dim hOldSrcTextColor, hOldDstTextColor, hOldSrcBkColor, hOldDstBkColor As Integer
        Dim r(3) As Integer
        ' The mask is a 1-bit bitmap the size of the copied area, selected into a DC compatible
        ' with the source so that BitBlt can convert colors to mask bits.
        maskDC = CreateCompatibleDC(SrcDC)
        MaskBmp = CreateBitmap(nWidth, nHeight, 1, 1, 0)
        oldMaskBmp = SelectObject(maskDC, MaskBmp)
        hBr = CreateSolidBrush(ButtonColor)
        ' r is laid out as left, top, right, bottom and is handed to FillRect through its first
        ' element.
        r(0) = DstX
        r(1) = DstY
        r(2) = DstX + nWidth
        r(3) = DstY + nHeight
        Call FillRect(DstDC, r(0), hBr)
        DeleteObject(hBr)
        ' Color-to-monochrome and monochrome-to-color blits depend on the DCs' text and background
        ' colors, so these are set here and the previous values are kept for the restore at the
        ' end.
        hOldSrcTextColor = SetTextColor(SrcDC, System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black))
        hOldDstTextColor = SetTextColor(DstDC, System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black))
        hOldSrcBkColor = SetBkColor(SrcDC, &H0)
        ' In a color-to-monochrome blit, pixels equal to the source background color become 1;
        ' because each pass uses SrcPaint (OR), the mask ends up set wherever the source matches
        ' any of the six background colors set in turn.
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &HFF)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &H80)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &HFFFF&)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &H8080)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &H800000)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        ' When the mask is blitted into the color destination, 1 bits take the destination
        ' background color and 0 bits take its text color. The first pass therefore whitens the
        ' masked pixels, and the second pass combines them with the gray set as the background.
        hOldDstBkColor = SetBkColor(DstDC, &HFFFFFF)
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, maskDC, 0, 0, RasterOpConstants.SrcPaint)
        SetBkColor(DstDC, &H808080)
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, maskDC, 0, 0, &H220326)
        ' Restoring the saved colors leaves both caller DCs as they were passed in.
        SetTextColor(SrcDC, hOldSrcTextColor)
        SetTextColor(DstDC, hOldDstTextColor)
        SetBkColor(SrcDC, hOldSrcBkColor)
        SetBkColor(DstDC, hOldDstBkColor)
        ' The mask bitmap is deselected before it is deleted, and the DC is deleted last.
        SelectObject(maskDC, oldMaskBmp)
        DeleteObject(MaskBmp)
        DeleteDC(maskDC)
    End Sub

    ''' <summary>
    ''' Does the same mask and gray passes as GrayBlt but skips the background fill, so destination
    ''' pixels outside the masked areas keep whatever was already drawn there.
    ''' </summary>
    Public Sub GrayBltT(ByVal DstDC As Integer, ByVal DstX As Integer, ByVal DstY As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal SrcDC As Integer, ByVal SrcX As Integer, ByVal SrcY As Integer, ByVal ButtonColor As Integer)
        '透明なグレイブリット
        Dim maskDC As Integer
        Dim MaskBmp As Integer
        Dim oldMaskBmp As Integer
        Dim hOldSrcTextColor, hOldDstTextColor, hOldSrcBkColor, hOldDstBkColor As Integer
        maskDC = CreateCompatibleDC(SrcDC)
        MaskBmp = CreateBitmap(nWidth, nHeight, 1, 1, 0)
        oldMaskBmp = SelectObject(maskDC, MaskBmp)
        hOldSrcTextColor = SetTextColor(SrcDC, System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black))
        hOldDstTextColor = SetTextColor(DstDC, System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black))
        hOldSrcBkColor = SetBkColor(SrcDC, &H0)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &HFF)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &H80)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &HFFFF&)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &H8080)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        SetBkColor(SrcDC, &H800000)
        BitBlt(maskDC, 0, 0, nWidth, nHeight, SrcDC, SrcX, SrcY, RasterOpConstants.SrcPaint)
        hOldDstBkColor = SetBkColor(DstDC, &HFFFFFF)
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, maskDC, 0, 0, RasterOpConstants.SrcPaint)
        SetBkColor(DstDC, &H808080)
        BitBlt(DstDC, DstX, DstY, nWidth, nHeight, maskDC, 0, 0, &H220326)
        SetTextColor(SrcDC, hOldSrcTextColor)
        SetTextColor(DstDC, hOldDstTextColor)
        SetBkColor(SrcDC, hOldSrcBkColor)
        SetBkColor(DstDC, hOldDstBkColor)
        SelectObject(maskDC, oldMaskBmp)
        DeleteObject(MaskBmp)
        DeleteDC(maskDC)
    End Sub

    Public Sub HandleFlatButton(ByVal f As Object)
    End Sub

    ''' <summary>
    ''' Returns True when the text parses and evaluates. It returns False (via Return Nothing on a
    ''' Boolean) after showing a message, or after the error handler reports an exception. The loop
    ''' variable is set only to its initial value and the body is evaluated once; stepping to the
    ''' final value is left to the caller, which uses bLooped to know a loop was named.
    ''' </summary>
    Public Function CheckLoop(ByVal t As String, Optional ByRef bLooped As Boolean = False) As Boolean

        'bLoopedがNothing→ループしない
        On Error GoTo ErrorHandler

        Dim pos As Integer
        Dim BeforeLoop As String = ""
        Dim InLoop As String = ""

        t = Trim(t)
        ' An optional leading "{...}" block is evaluated once, before the loop spec is read. The
        ' first "}" closes it, so the block itself cannot contain "}".
        If Left(t, 1) = "{" Then
            pos = InStr(t, "}")
            If pos = 0 Then
                GMsgBox("ループ前処理の { に対応する } がありません。", MsgBoxStyle.Exclamation)
                Return Nothing
            End If
            ' Example: "{a=0} i=1:9 {a=a+i}" gives pos 6, BeforeLoop "a=0" and t " i=1:9 {a=a+i}".
            BeforeLoop = Mid(t, 2, pos - 2)
            t = Mid(t, pos + 1)
            Call Eval(BeforeLoop)
            If EvalError() <> 0 Then
                If GetEvalErrorMode() = EvalErrorMode.EEM_NoShow Then
                    GMsgBox("ループ前処理を評価できません。", MsgBoxStyle.Exclamation)
                End If
                Return Nothing
            End If
        End If
        ' The first "{" left in t starts the body. Text before it is the loop spec, and the body
        ' runs up to the next "}".
        pos = InStr(t, "{")
        If pos > 0 Then
            InLoop = Mid(t, pos + 1)
            t = Left(t, pos - 1)
            pos = InStr(InLoop, "}")
            If pos = 0 Then
                GMsgBox("ループ内処理の { に対応する } がありません。", MsgBoxStyle.Exclamation)
                Return Nothing
            End If
            InLoop = Left(InLoop, pos - 1)
        End If

        ' With only a leading block and no spec, the call succeeds without touching any loop
        ' variable, and bLooped is left unchanged.
        If Len(Trim(t)) = 0 Then Return True

        Dim LoopName As String = ""
        Dim LoopMin, LoopStep, LoopMax As Double
        If GetLoop(t, LoopName, LoopMin, LoopStep, LoopMax) = False Then
            If GetEvalErrorMode() <> 0 Then
                GMsgBox("ループ処理を評価できません。<BR 2>ループ処理は、<BR 2>ループ変数名 = 初期値:増分:最終値<BR 2>のように記述してください。", MsgBoxStyle.Exclamation)
            End If
            Return Nothing
        End If

        ' The loop variable is set to its initial value before the body is evaluated, so the body
        ' sees that value.
        NumSet(LoopName, LoopMin)
        Call Eval(InLoop)

        If EvalError() <> 0 Then
            If GetEvalErrorMode() = EvalErrorMode.EEM_NoShow Then
                GMsgBox("ループ内処理を評価できません。", MsgBoxStyle.Exclamation)
            End If
            Return Nothing
        End If
        CheckLoop = True
        If IsNothing(bLooped) Then Exit Function
        ' bLooped becomes True when GetLoop produced a variable name.
        bLooped = Len(LoopName) > 0

        Exit Function

' Errors not caught earlier are shown with their description, and the function then returns False.
ErrorHandler:
        GMsgBox(Err.Description)
        Exit Function

    End Function

    ''' <summary>
    ''' Parses "name = min:step:max" or "name = min:max" into its parts. Each number is evaluated
    ''' with Eval, and only the real part of the result is kept. Returns True only when every part
    ''' is present, evaluates without error and passes the direction checks. Syntax problems are
    ''' reported here, while Eval failures exit silently and are left to the caller's error
    ''' handling.
    ''' </summary>
    Public Function GetLoop(ByVal temp As String, ByRef LoopName As String, ByRef LoopMin As Double, ByRef LoopStep As Double, ByRef LoopMax As Double) As Boolean
        Dim pos As Short
        Dim s As String
        Dim p As Complex

        ' These defaults are what the ByRef outputs hold when parsing stops early.
        LoopMin = 1 : LoopMax = 1 : LoopStep = 1
        pos = InStr(temp, "=")
        If pos = 0 Then
            Call GMsgBox("ループ変数名がありません。", MsgBoxStyle.Exclamation) : Exit Function
        End If
        LoopName = Trim(Left(temp, pos - 1))
        If Len(LoopName) = 0 Then
            Call GMsgBox("ループ変数名がありません。", MsgBoxStyle.Exclamation) : Exit Function
        End If
        temp = Mid(temp, pos + 1)
        pos = InStr(temp, ":")
        If pos = 0 Then
            Call GMsgBox("ループ処理は<BR 2>変数名=初期値:増分:最終値<BR 2>で記述する必要があります。<BR 2>定数を設定するときは、定数を{ }で囲む必要があります。", MsgBoxStyle.Information) : Exit Function
        End If
        s = Trim(Left(temp, pos - 1)) : temp = Mid(temp, pos + 1)
        If Len(s) = 0 Then
            Call GMsgBox("ループ処理の初期値がありません。", MsgBoxStyle.Exclamation) : Exit Function
        End If
        p = Eval(s)
        If EvalError() Then Exit Function
        LoopMin = p.Real
        pos = InStr(temp, ":")
        ' Two-part form: the step is inferred from the direction. "i=10:1" gives min 10, max 1,
        ' step -1, and equal bounds also give -1.
        If pos = 0 Then
            '増分がない場合
            s = Trim(temp)
            If Len(s) = 0 Then
                Call GMsgBox("ループ処理の最終値がありません。", MsgBoxStyle.Exclamation) : Exit Function
            End If
            p = Eval(s)
            If EvalError() Then Exit Function
            LoopMax = p.Real
            If LoopMax > LoopMin Then LoopStep = 1 Else LoopStep = -1
        Else
            ' Three-part form, e.g. "i = 0 : 0.5 : 2" gives min 0, step 0.5, max 2.
            s = Trim(Left(temp, pos - 1)) : temp = Trim(Mid(temp, pos + 1))
            If Len(s) = 0 Then
                Call GMsgBox("ループ処理の増分がありません。", MsgBoxStyle.Exclamation) : Exit Function
            End If
            p = Eval(s)
            If EvalError() Then Exit Function
            LoopStep = p.Real
            If Len(temp) = 0 Then
                Call GMsgBox("ループ処理の最終値がありません。", MsgBoxStyle.Exclamation) : Exit Function
            End If
            p = Eval(temp)
            If EvalError() Then Exit Function
            LoopMax = p.Real
        End If
        ' A zero step is rejected, and the step's sign must point from min toward max. When min
        ' equals max, any nonzero step passes.
        If LoopStep = 0 Then
            Call GMsgBox("ループ処理の増分に0は指定できません。", MsgBoxStyle.Exclamation) : Exit Function
        ElseIf LoopMax > LoopMin And LoopStep < 0 Then
            Call GMsgBox("ループ処理の最終値が初期値よりも大きいときは、増分は正の値でなければなりません。", MsgBoxStyle.Exclamation) : Exit Function
        ElseIf LoopMax < LoopMin And LoopStep > 0 Then
            Call GMsgBox("ループ処理の最終値が初期値よりも小さいときは、増分は負の値でなければなりません。", MsgBoxStyle.Exclamation) : Exit Function
        End If
        GetLoop = True

    End Function

    ''' <summary>
    ''' When n is nonzero, shows u followed by the evaluator's error text, resets the error display
    ''' mode to the default and returns n. When n is zero it does nothing and returns 0.
    ''' </summary>
    Public Function ShowError(ByVal n As Integer, ByVal u As String) As Integer
        If n Then
            GMsgBox(u & ":<BR 2>" & EvalErrorText(), MsgBoxStyle.Exclamation)
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
            ShowError = n
        End If
    End Function

    Public Function LCaseNoSpace(ByVal t As String) As String
        '大文字を小文字に変換し、半角スペースを除く
        LCaseNoSpace = Replace(LCase(t), " ", "")
    End Function

    ''' <summary>
    ''' Returns True and shows "&lt;s&gt; is not entered" when the control's text is empty or only
    ''' whitespace. The evaluator's error display mode is reset first.
    ''' </summary>
    Public Function CheckBlank(ByRef t As XText, ByVal s As String) As Boolean
        If t.Text.Trim.Length = 0 Then
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
            GMsgBox(s & "が入力されていません。") : CheckBlank = True
        End If
    End Function

    ''' <summary>
    ''' Same check as the XText overload, for a combo box.
    ''' </summary>
    Public Function CheckBlank(ByRef t As XCombo, ByVal s As String) As Boolean
        If t.Text.Trim.Length = 0 Then
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
            GMsgBox(s & "が入力されていません。") : CheckBlank = True
        End If
    End Function

    ''' <summary>
    ''' Creates a one-pixel pen in Color with a user-defined dash pattern and returns its handle;
    ''' the caller must release it with DeleteObject.
    ''' </summary>
    Public Function CreateDashPen(ByVal Color As Integer) As Integer
        Dim lb(3) As Integer
        Dim pStyle(2) As Integer
        Dim pBrush As Integer

        ' lb is passed by its first element as the brush description (style, color, hatch). The
        ' two entries of pStyle, each 1, are the alternating dash and gap lengths counted by the 2
        ' passed to ExtCreatePen.
        lb(0) = 0
        lb(1) = Color
        pStyle(0) = 1
        pStyle(1) = 1
        pBrush = ExtCreatePen(7, 1, lb(0), 2, pStyle(0))
        CreateDashPen = pBrush
    End Function

    ''' <summary>
    ''' Returns True when any selected top-level object on the current page has the same figure
    ''' type, fund type, line color and style, fill color and style, and caption as mMatch.
    ''' </summary>
    Public Function MatchObject(ByVal mMatch As MfMake) As Boolean
        Dim m As MfMake, mchk As MfMake
        mchk = mMatch
        For Each m In MfCollection(MfPage)
            If m.NoParent Then
                If m.SelectedAnyPart Then
                    If m.FigType = mchk.FigType And m.FundType = mchk.FundType Then
                        If m.LineColor = mchk.LineColor And m.LineStyle = mchk.LineStyle Then
                            If m.FillColor = mchk.FillColor And m.FillStyle = mchk.FillStyle Then
                                If m.Caption = mchk.Caption Then
                                    MatchObject = True : Exit Function
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next m
        mchk = Nothing
    End Function

    ''' <summary>
    ''' With bInvisible True, the window gains the layered style with alpha 0, so it is fully
    ''' transparent but still exists. With False, the layered style is removed. Errors are ignored.
    ''' </summary>
    Public Sub AlphaHide(ByVal hWnd As Integer, ByVal bInvisible As Boolean)
        Dim nState As Integer
        On Error Resume Next
        If bInvisible = True Then
            nState = GetWindowLongA(hWnd, GWL_EXSTYLE)
            SetWindowLongA(hWnd, GWL_EXSTYLE, nState Or WS_EX_LAYERED)
            SetLayeredWindowAttributes(hWnd, 0, 0, LWA_ALPHA)
        Else
            ' Setting the bit with Or before toggling it with Xor clears the layered style whether
            ' or not it was set.
            nState = GetWindowLongA(hWnd, GWL_EXSTYLE) Or WS_EX_LAYERED
            nState = nState Xor WS_EX_LAYERED
            SetWindowLongA(hWnd, GWL_EXSTYLE, nState)
        End If
    End Sub

    ''' <summary>
    ''' An alpha of 255 removes the layered style instead of setting full opacity on a layered
    ''' window. Any other value makes the window layered with that alpha, where 0 is fully
    ''' transparent.
    ''' </summary>
    Public Sub AlphaSetValue(ByVal hWnd As Integer, ByVal Alpha As Integer)
        Dim nState As Integer
        If Alpha = 255 Then
            nState = GetWindowLongA(hWnd, GWL_EXSTYLE) Or WS_EX_LAYERED
            nState = nState Xor WS_EX_LAYERED
            SetWindowLongA(hWnd, GWL_EXSTYLE, nState)
        Else
            nState = GetWindowLongA(hWnd, GWL_EXSTYLE)
            SetWindowLongA(hWnd, GWL_EXSTYLE, nState Or WS_EX_LAYERED)
            SetLayeredWindowAttributes(hWnd, 0, Alpha, LWA_ALPHA)
        End If
    End Sub

    ''' <summary>
    ''' Draws an etched horizontal line across the client width at Y: a shadow line, then a
    ''' highlight line one pixel below. It draws outside the Paint event, so a later repaint of the
    ''' form erases it.
    ''' </summary>
    Public Sub DrawSeparator(ByRef f As Form, ByVal Y As Integer)
        Dim cl As Integer
        Dim g As System.Drawing.Graphics

        cl = f.ClientRectangle.Width
        g = f.CreateGraphics()
        g.DrawLine(System.Drawing.SystemPens.ButtonShadow, 0, Y, cl, Y)
        g.DrawLine(System.Drawing.SystemPens.ButtonHighlight, 0, Y + 1, cl, Y + 1)
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the index 0..MfPageMax of the first page whose name matches case-insensitively, or
    ''' -1.
    ''' </summary>
    Public Function FindPage(ByVal sPageName As String) As Integer

        Dim i As Integer
        Dim p As String
        ' Appending "" turns a Nothing argument into an empty string, so Nothing and blank names
        ' both return -1. Only the argument is trimmed, not the stored page names.
        p = (sPageName & "").Trim.ToUpper
        If Len(p) = 0 Then FindPage = -1 : Exit Function
        For i = 0 To MfPageMax
            If UCase(MfCollection(i).PageName) = p Then FindPage = i : Exit Function
        Next i
        FindPage = -1

    End Function

    ''' <summary>
    ''' Tests whether a point on a page-reference object falls on a top-level object of the page it
    ''' shows. The point is converted into that page's coordinates by removing the reference's
    ''' origin and render offset and scaling by CanvasWidth / SizeX.
    ''' </summary>
    Public Function PageHit(ByVal mPage As MfMake, ByVal X As Single, ByVal Y As Single) As Boolean
        Dim lIndex As Long
        Dim ModRate As Single

        lIndex = FindPage(mPage.PageName)
        If lIndex < 0 Then Return False
        ' Example: SizeX 200 and CanvasWidth 1000 give ModRate 5, so X = 30 with MinX 10 and no
        ' offset maps to 100.
        ModRate = CanvasWidth / mPage.SizeX()
        X = ModRate * (X - mPage.MinX - mPage.RenderOffsetX)
        Y = ModRate * (Y - mPage.MinY - mPage.RenderOffsetY)
        For Each m As MfMake In MfCollection(lIndex)
            If m.NoParent Then
                ' The comparisons are strict, so a point exactly on an object's edge is not a hit.
                If m.MinX < X And X < m.MaxX And _
                    m.MinY < Y And Y < m.MaxY Then Return True
            End If
        Next m
        Return False
    End Function

    ''' <summary>
    ''' Moves the cached bitmaps that the copy still holds, of objects not drawn or not reached,
    ''' back to the live page objects.
    ''' </summary>
    Private Sub ReturnPageBitmaps(ByVal OldPage As MfPageObj, ByVal mPage As MfPageObj)
        Dim OldObject As MfMake
        Dim mn As MfMake

        For Each OldObject In OldPage
            ' Only copies still holding a handle need to give it back, matched by IDKey against
            ' Key.
            If OldObject.hBitmap Then
                For Each mn In mPage
                    If mn.IDKey = OldObject.Key Then
                        ' Any bitmap the live object gained in the meantime is deleted so the
                        ' returned handle replaces it without leaking.
                        If mn.hBitmap Then DeleteObject(mn.hBitmap)
                        mn.hBitmap = OldObject.hBitmap
                        ' Zeroing the copy's handle leaves the live object as its only owner.
                        OldObject.hBitmap = 0
                        Exit For
                    End If
                Next mn
            End If
        Next OldObject
    End Sub

    ''' <summary>
    ''' Draws the page named by the reference object m into the DC phdc, scaled to m's box and
    ''' shifted by -ilx, -ily. It renders a copy of the page rather than the live objects. Cached
    ''' bitmaps are moved into the copy first and back afterwards, and the global render scaling is
    ''' restored at the end.
    ''' </summary>
    Public Sub DrawPageImageBm(ByVal phdc As Integer, ByRef m As MfMake, Optional ByVal ilx As Integer = 0, Optional ByVal ily As Integer = 0)
        'ビットマップへのページイメージの描画

        Dim iIndex As Integer
        Dim OldObject As MfMake
        Dim mn As MfMake
        Dim mPage As MfPageObj
        Dim OldPage As MfPageObj
        Dim fsx As Single
        Dim hr As Single
        Dim hx, hy As Single
        Dim v As Single
        Dim Temp As String
        Dim i As Integer
        Dim a(,) As Single, b() As Byte, c As Integer
        Dim bStop As Boolean

        iIndex = FindPage(m.PageName)
        If iIndex < 0 Then Exit Sub

        With m

            '表示位置の設定(Metacomposer)
            fsx = pubRenderScaling
            '表示倍率の調整
            hr = .SizeX() / CanvasWidth
            ' hr is the reference box width relative to the canvas. Example: SizeX 250 and
            ' CanvasWidth 1000 give hr 0.25, so objects render at a quarter of the current scale.
            pubRenderScaling = fsx * hr
            ' Dividing the origin by hr gives the offset in the page's own coordinates that places
            ' its objects at m's position once scaled.
            hx = (.MinX - ilx) / hr
            hy = (.MinY - ily) / hr
            '描画太さの設定
            Temp = .MinStr
            i = InStr(Temp, "|")
            If i > 0 Then
                v = fsx * hr + (fsx - fsx * hr) * Val(Left(Temp, i - 1)) / 100
                pubPageLineScaling = v
                v = 1 + (1 / hr - 1) * Val(Mid(Temp, i + 1)) / 100
                pubPageMarkerScaling = v
            Else
                v = fsx * hr + (fsx - fsx * hr) * Val(Temp) / 100
                pubPageLineScaling = v
                pubPageMarkerScaling = 1
            End If
        End With

        pubPageDrawing = True

        mPage = MfCollection(iIndex)
        ' Rendering works on a copy of the page, so the live objects are not changed by the render
        ' offset or by Render itself.
        OldPage = CopyMfCollection(mPage)
        Try
            'ビットマップハンドル受け渡し
            For Each mn In mPage
                With mn
                    ' A live object's cached bitmap is handed to its copy (matched IDKey to Key)
                    ' so Render can reuse it; the live object keeps 0 until the handle comes back.
                    If .hBitmap Then
                        For Each OldObject In OldPage
                            If .IDKey = OldObject.Key Then
                                OldObject.hBitmap = .hBitmap
                                .hBitmap = 0
                                Exit For
                            End If
                        Next OldObject
                    End If
                End With
            Next mn

            'ページオブジェクトの描画
            For Each OldObject In OldPage
                With OldObject
                    ' Only visible, unhidden top-level objects are drawn, and FUND_RECTAREA
                    ' objects are skipped.
                    If .NoParent And .HideCount = 0 And .FundType <> FUND_RECTAREA And Not .Invisible Then
                        ' The offset is applied only for this Render call and reset to 0 straight
                        ' after.
                        .SetRenderOffset(hx, hy)
                        bStop = .Render(phdc, a, b, c, False)
                        .SetRenderOffset(0, 0)
                        ' Render returning True ends drawing of the remaining objects.
                        If bStop Then Exit For
                        ' A bitmap the copy holds after rendering goes back to the live object at
                        ' once, replacing and deleting any bitmap the live object has.
                        If .hBitmap Then
                            For Each mn In mPage
                                If mn.IDKey = .Key Then
                                    If mn.hBitmap Then DeleteObject(mn.hBitmap)
                                    mn.hBitmap = .hBitmap
                                    .hBitmap = 0
                                    Exit For
                                End If
                            Next mn
                        End If
                    End If
                End With
            Next OldObject
        Catch ex As Exception
        End Try
        ' Runs after the Try even when an exception was swallowed or drawing stopped early, so
        ' handles of objects that were skipped or never reached still return to the live page.
        ReturnPageBitmaps(OldPage, mPage)
        '元に戻す
        pubPageDrawing = False
        ' Line and marker scaling stay at the values set above; only the render scaling is
        ' restored.
        pubRenderScaling = fsx

    End Sub

    ''' <summary>
    ''' Same page rendering as DrawPageImageBm, but into the metafile's DC, with pubRenderMetafile
    ''' forced on and no extra origin shift. When nobj is positive it reports progress in the status
    ''' bar and lets Esc abort the export.
    ''' </summary>
    Public Sub DrawPageImageMf(ByRef mf As MFDraw, ByRef m As MfMake, Optional ByVal iobj As Integer = 0, Optional ByVal nobj As Integer = 0)
        'メタファイルへのページイメージの描画

        Dim iIndex As Integer
        Dim OldObject As MfMake
        Dim mn As MfMake
        Dim mPage As MfPageObj
        Dim OldPage As MfPageObj
        Dim fsx As Single
        Dim hr As Single
        Dim hx, hy As Single
        Dim v As Single
        Dim Temp As String
        Dim fss As Single
        Dim i As Integer
        Dim a(,) As Single, b() As Byte, c As Integer
        Dim s As Integer, d As Integer
        Dim bMeta As Boolean
        Dim bStop As Boolean

        ' The scale and metafile flag are saved so they can be put back on every exit path,
        ' including the page-not-found exit.
        fss = pubRenderScaling
        bMeta = pubRenderMetafile
        'ページオブジェクトをメタファイルに書き込む設定
        pubRenderMetafile = True

        iIndex = FindPage(m.PageName)
        If iIndex < 0 Then pubRenderMetafile = bMeta : Exit Sub

        With m

            '表示位置の設定(Metacomposer)
            fsx = pubRenderScaling
            '表示倍率の調整
            hr = .SizeX() / CanvasWidth
            pubRenderScaling = fsx * hr
            ' FineScaling follows the scaled render value while drawing.
            FineScaling = pubRenderScaling
            hx = .MinX / hr
            hy = .MinY / hr
            '描画太さの設定
            Temp = .MinStr
            i = InStr(Temp, "|")
            If i > 0 Then
                v = fsx * hr + (fsx - fsx * hr) * Val(Left(Temp, i - 1)) / 100
                pubPageLineScaling = v
                v = 1 + (1 / hr - 1) * Val(Mid(Temp, i + 1)) / 100
                pubPageMarkerScaling = v
            Else
                v = fsx * hr + (fsx - fsx * hr) * Val(Temp) / 100
                pubPageLineScaling = v
                pubPageMarkerScaling = 1
            End If

        End With

        pubPageDrawing = True

        mPage = MfCollection(iIndex)
        OldPage = CopyMfCollection(mPage)
        Try
            'ビットマップハンドル受け渡し
            For Each mn In mPage
                With mn
                    If .hBitmap Then
                        For Each OldObject In OldPage
                            If .IDKey = OldObject.Key Then
                                OldObject.hBitmap = .hBitmap
                                .hBitmap = 0
                                Exit For
                            End If
                        Next OldObject
                    End If
                End With
            Next mn

            'ページオブジェクトの描画
            d = OldPage.Count
            For Each OldObject In OldPage
                ' s counts every object visited, drawn or skipped, and d is the total, giving
                ' "s/d" in the progress text.
                s = s + 1
                With OldObject
                    If .NoParent And .HideCount = 0 And .FundType <> FUND_RECTAREA And Not .Invisible Then
                        .SetRenderOffset(hx, hy)
                        bStop = .Render(mf.hdc, a, b, c, False)
                        .SetRenderOffset(0, 0)
                        If bStop Then Exit For
                        If .hBitmap Then
                            For Each mn In mPage
                                If mn.IDKey = .Key Then
                                    If mn.hBitmap Then DeleteObject(mn.hBitmap)
                                    mn.hBitmap = .hBitmap
                                    .hBitmap = 0
                                    Exit For
                                End If
                            Next mn
                        End If
                    End If
                End With
                ' iobj/nobj are the caller's overall export counters. Esc ends this page's
                ' drawing, and the bitmaps are still returned.
                If nobj > 0 Then
                    frmMain.StatusBarHelp("エクスポート中... " & iobj & "/" & nobj & "(" & s & "/" & d & ")")
                    If EscKeyDown() Then Exit For
                End If
            Next OldObject
        Catch ex As Exception
        End Try
        ReturnPageBitmaps(OldPage, mPage)
        '元に戻す
        pubPageDrawing = False
        pubRenderMetafile = bMeta
        pubRenderScaling = fss
        ' FineScaling is set to the render scaling captured on entry, not to the value FineScaling
        ' had before the call.
        FineScaling = fsx

    End Sub

    ''' <summary>
    ''' Setting the file name also keeps a global atom with the full path and attaches it to the
    ''' main window as the "EditFile" property, so another instance can read it (see CheckInstance).
    ''' The previous atom is deleted first, and an empty name removes the property.
    ''' </summary>
    Public Property pubCommonFileName() As String
        Get
            pubCommonFileName = sCommonFileName
        End Get
        Set(ByVal Value As String)
            sCommonFileName = Value
            If nEditFileAtom Then GlobalDeleteAtom(nEditFileAtom)
            If Len(Value) Then
                nEditFileAtom = GlobalAddAtomA(Value)
                SetPropA(frmMain.Handle.ToInt32, "EditFile", nEditFileAtom)
            Else
                nEditFileAtom = 0
                RemovePropA(frmMain.Handle.ToInt32, "EditFile")
            End If
        End Set
    End Property

    Public Function CheckInstance() As Integer
        On Error Resume Next

        Dim vt As String
        Dim hp As Integer, vp As New StringBuilder(WM_USER)
        Dim fx As Integer, fy As Boolean

        If Len(pubCommonFileName) = 0 Then Exit Function
        vt = GetTitle(pubCommonFileName)
        Do
            ' Passing the last handle found as the child-after argument continues the search from
            ' it; an empty result ends the function with 0.
            hp = FindWindowExA(0, hp, 0, vt & " - " & My.Application.Info.Title)
            If hp = 0 Then Exit Function
            If hp <> frmMain.Handle.ToInt32 Then
                If IsWindowVisible(hp) Then Exit Do
                ' A matching window that is not visible is destroyed and the search continues.
                DestroyWindow(hp)
            End If
        Loop

        ' The other window's "EditFile" atom yields its full path. fy is True only when that path
        ' differs from ours, i.e. the same title in another directory. With no atom, the file is
        ' treated as the same one.
        fx = GetPropA(hp, "EditFile")
        If fx Then
            GlobalGetAtomNameA(fx, vp, WM_USER)
            fy = (vp.ToString() <> pubCommonFileName)
        End If
        If fy Then
            ' Choice 0 activates the other instance, 1 continues opening normally, and any other
            ' result (cancel) returns 2.
            Select Case ChooseBoxEx(Nothing, "開くファイル: " & vbTab & pubCommonFileName & vbCrLf & _
                                "編集中ファイル: " & vbTab & vp.ToString() & vbCrLf & vbCrLf & _
                                "すでに違うディレクトリにある同名のファイルが編集中です。", _
                                "すでに編集中のファイルを参照(&E)*|すでに開いているメタファイルコンポーザをアクティブにします。", _
                                "新しく同名のファイルを開く(&O)|新しくファイルを開きます。", _
                                S_CANCEL)
                Case 0
                    SetForegroundWindow(hp)
                    If IsIconic(hp) Then ShowWindow(hp, SW_SHOWNORMAL)
                    CheckInstance = 1
                Case 1
                    'そのまま続行
                    CheckInstance = 0
                Case Else
                    CheckInstance = 2
            End Select
        Else
            ' Same file: choice 0 activates the other instance, 1 opens the file for reference
            ' only (returns 3), and any other result returns 2.
            Select Case ChooseBoxEx(Nothing, pubCommonFileName & vbCrLf & vbCrLf & _
                            "このファイルは編集中です。", _
                            "すでに編集中のファイルを参照(&E)*|すでに開いているメタファイルコンポーザをアクティブにします。", _
                            "同じファイルを上書き禁止で開く(&Z)|参照のために同じファイルを開きます。", _
                            S_CANCEL)

                Case 0
                    SetForegroundWindow(hp)
                    If IsIconic(hp) Then ShowWindow(hp, SW_SHOWNORMAL)
                    CheckInstance = 1
                Case 1
                    'その他
                    CheckInstance = 3
                Case Else
                    CheckInstance = 2
            End Select

        End If
    End Function

    ''' <summary>
    ''' Sends EM_COPY so the edit control copies its current selection to the clipboard.
    ''' </summary>
    Public Sub ApiTextCopy(ByVal hWnd As Integer)
        Const EM_COPY = &H301
        SendMessageA(hWnd, EM_COPY, 0, 0)
    End Sub

End Module
